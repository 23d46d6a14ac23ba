#!/bin/bash
# Starts the program (BRAROZO.SME.Financials.Win.FinApp) under Mono: builds it if it is not built, writes the settings files the
# program reads and does not create to /usr/share/BRAROZO (Mono's CommonApplicationData; needs write
# access there), as an installer would, and runs it, under Xvfb when there is no display.
set -e
cd "$(dirname "$0")"
B=src/BRAROZO.SME.Financials.Win.FinApp/bin/Debug
S=src/BRAROZO.SME.Financials.Win.FinApp/Settings
D=/usr/share/BRAROZO
[ -f $B/BRAROZO.SME.Financials.Win.FinApp.exe ] || dotnet build src/BRAROZO.SME.Financials.Win.FinApp/BRAROZO.SME.Financials.Win.FinApp.vbproj
mkdir -p $D
cp -n $S/Common.XML $S/Defaults.XML $S/FinancialsSettings.xml $S/bktemp.dat $D/
export LANG=en_GB.UTF-8 MONO_IOMAP=all MONO_HELP_VIEWER=xchm
# The nominal charts the new-company wizard offers, made from the chart files by the program's data layer.
[ -f $D/Charts.mdb ] || MONO_PATH=$B csharp -r:$B/BRAROZO.Core.DataAccess.dll -e "BRAROZO.Core.DataAccess.dataLayer.CreateNewDatabase(\"$D/Charts.mdb\", \"\", \"$S/Charts.xsd\", \"$S/Charts.xml\", \"$S/Charts_qry.xml\");"
# The update feed the update check at start reads (AutoUpdateRSSUrl in FinancialsSettings.xml), served on
# this machine while the program runs.
python3 -m http.server 8431 --bind 127.0.0.1 --directory $S >/dev/null & feed=$!
trap 'kill $feed $app 2>/dev/null' EXIT
if [ -n "$DISPLAY" ]; then
  mono $B/BRAROZO.SME.Financials.Win.FinApp.exe & app=$!
else
  # A window manager in the display, as on a desktop: without one Mono never sets Form.ActiveForm.
  xvfb-run -a -s "-screen 0 1400x1050x24" bash -c "openbox >/dev/null 2>&1 & exec mono $B/BRAROZO.SME.Financials.Win.FinApp.exe" & app=$!
fi
wait $app
