// Stand-in for Infragistics.Win.Misc (Infragistics WinForms controls): the button and label as plain Windows Forms ones.
using System.Windows.Forms;

namespace Infragistics.Win.Misc
{
    public class UltraButton : Button
    {
        public bool HotTracking { get; set; }
        public Appearance Appearance { get; set; } = new Appearance();
    }

    public class UltraLabel : Label
    {
        public Appearance Appearance { get; set; } = new Appearance();
    }
}
