Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports ADODB
Imports Infragistics.Win.UltraWinTabbedMdi
Imports Infragistics.Win.UltraWinListBar
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinGrid.ExcelExport
Imports Infragistics.Win.UltraWinSchedule
Imports Infragistics.Win.UltraWinChart
Imports System.Drawing.Drawing2D
Imports Infragistics.Win.Misc
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.Win.Tools
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB
Imports BRAROZO.SME
Imports BRAROZO.SME.Financials.CustomExceptions
Imports BRAROZO.Torlator.ExceptionHandler
Imports Brarozo.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Controls.Extended
Imports Diagnostics = System.Diagnostics

Partial Public Class FinApp
    Inherits System.Windows.Forms.Form

#Region " Instance Variables"


    'Nominal Options


    'Stock Options


#End Region

End Class
