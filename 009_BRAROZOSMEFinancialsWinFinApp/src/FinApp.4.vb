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
    Private WithEvents btNominalOption4 As ButtonTool
    ''' <summary>
    ''' These fields stay Nothing until assigned, so no Handles clause on them fires before
    ''' that.
    ''' </summary>
    Private WithEvents btNominalOption3 As ButtonTool
    Private WithEvents btNominalOption2 As ButtonTool
    Private WithEvents btNominalOption1 As ButtonTool


    'Stock Options
    Private WithEvents btStockOption4 As ButtonTool
    ''' <summary>
    ''' Keep these WithEvents so Handles clauses can bind click handlers to them; assigning a
    ''' new ButtonTool to a field moves those handlers to the new instance.
    ''' </summary>
    Private WithEvents btStockOption3 As ButtonTool
    Private WithEvents btStockOption2 As ButtonTool


#End Region

End Class
