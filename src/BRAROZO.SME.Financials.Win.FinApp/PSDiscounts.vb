' Lets the user view and edit discount codes in a grid and save the changes. The host must assign
' setAppEngine before the form loads, because that assignment supplies the connection string used
' to load the discount list. The list is bound to the grid and the columns are configured
' afterwards. Save writes the list back, then reloads the engine's shared discount lookup from the
' same connection.
Imports BRAROZO.SME
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Financials.BusinessLogic
Imports Infragistics.Win.UltraWinGrid

Public Class PSDiscounts
    Inherits System.Windows.Forms.Form
#Region "Declarations"
    Public Shared WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events
#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region "Properties"
    Private appBookKeeping As appEngine
    Private connectionString As String
    ''' <summary>
    ''' The setter caches ConnectionBroker only for a non-Nothing engine, so assigning Nothing keeps
    ''' the previous connection string; cmdSave_Click still dereferences the engine itself.
    ''' </summary>
    Public Property setAppEngine() As appEngine
        Get
            Return appBookKeeping
        End Get
        Set(ByVal Value As appEngine)
            appBookKeeping = Value

            If Not appBookKeeping Is Nothing Then
                connectionString = appBookKeeping.ConnectionBroker
            End If
        End Set
    End Property
#End Region

#Region "Privates"
    ''' <summary>
    ''' These keys must match the column keys of the bound list and also serve as the header
    ''' captions.
    ''' </summary>
    Private Const KEY_PSCode As String = "Code"
    Private Const KEY_PSDays As String = "Days"
    Private Const KEY_Percent As String = "Percentage"

    Private psDiscList As New cDiscountList

    Private Sub PSDiscounts_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'set the help system
        HelpProvider1.HelpNamespace = System.Windows.Forms.Application.StartupPath() & "\bkhelp.chm"

        ' Only direct child controls of the form get the help topic, not controls nested inside
        ' containers.
        For Each ctrl As Control In Me.Controls
            HelpProvider1.SetHelpKeyword(ctrl, "ps_discounts.htm")
            HelpProvider1.SetHelpNavigator(ctrl, System.Windows.Forms.HelpNavigator.Topic)
        Next

        psDiscList.Populate(connectionString)
        ' ConfigureGrid runs after binding because the band's columns come from the data source.
        grdPSDisc.DataSource = psDiscList

        ConfigureGrid()
    End Sub

    Private Sub ConfigureGrid()

        'remove the specified coulumn borders
        grdPSDisc.DisplayLayout.Override.CellAppearance.BorderColor = SystemColors.ControlLight
        grdPSDisc.DisplayLayout.Override.RowAppearance.BorderColor = SystemColors.ControlLight
        grdPSDisc.DisplayLayout.Appearance.BackColor = SystemColors.Window

        grdPSDisc.DisplayLayout.AutoFitColumns = True
        Dim band As Infragistics.Win.UltraWinGrid.UltraGridBand = grdPSDisc.DisplayLayout.Bands(0)
        Dim i As Integer
        Dim key As String
        ' Every bound column other than Code, Days and Percentage is hidden.
        For i = 0 To band.Columns.Count - 1
            key = band.Columns(i).Key
            Select Case key
                Case KEY_PSCode, _
                    KEY_PSDays, _
                    KEY_Percent
                    band.Columns(i).Hidden = False
                Case Else
                    band.Columns(i).Hidden = True
            End Select
        Next i

        band.Columns.Item(KEY_PSCode).Header.Caption = KEY_PSCode
        ' Code cells are disabled, so existing codes can be viewed but not edited in the grid.
        band.Columns.Item(KEY_PSCode).CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled

        band.Columns.Item(KEY_PSDays).Header.Caption = KEY_PSDays
        band.Columns.Item(KEY_Percent).Header.Caption = KEY_Percent

        band.Columns.Item(KEY_PSDays).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
        band.Columns.Item(KEY_PSDays).Format = "#0"
        ' The mask accepts up to three digits, and MinValue/MaxValue narrow the range to 0–365, so
        ' a value such as 400 fits the mask but falls outside the range.
        band.Columns.Item(KEY_PSDays).MaskInput = "999"
        band.Columns.Item(KEY_PSDays).MinValue = 0
        band.Columns.Item(KEY_PSDays).MaxValue = 365

        band.Columns.Item(KEY_Percent).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
        band.Columns.Item(KEY_Percent).Format = "#0.00"
        ' Percentage has a mask but no MinValue or MaxValue here, unlike Days.
        band.Columns.Item(KEY_Percent).MaskInput = "999.99"

        ' New rows start with Days set to 0.
        band.Columns.Item(KEY_PSDays).DefaultCellValue = 0
        band.Columns.Item(KEY_PSDays).MinValue = 0

        band.Columns.Item(KEY_PSCode).Header.VisiblePosition = 0
        band.Columns.Item(KEY_PSDays).Header.VisiblePosition = 1
        band.Columns.Item(KEY_Percent).Header.VisiblePosition = 2

        band.Columns.Item(KEY_PSCode).Width = 60
        band.Columns.Item(KEY_PSDays).Width = 60
        band.Columns.Item(KEY_Percent).Width = 60

        band = Nothing
    End Sub

    Private Sub grdPSDisc_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdPSDisc.InitializeRow
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        ' The list is written first, then the engine's DiscountCodes lookup is cleared and
        ' repopulated so that it reflects the saved rows.
        psDiscList.Update()

        appBookKeeping.LookupCodes.DiscountCodes.Clear()
        appBookKeeping.LookupCodes.DiscountCodes.Populate(connectionString)
        Me.Close()
    End Sub

    Private Sub grdPSDisc_Error(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ErrorEventArgs) Handles grdPSDisc.Error
        ' For data errors, the grid's default handling is cancelled, the cell's original value is
        ' restored, and the cell is redrawn.
        If e.ErrorType = ErrorType.Data Then
            e.Cancel = True
            e.DataErrorInfo.Cell.Value = e.DataErrorInfo.Cell.OriginalValue
            e.DataErrorInfo.Cell.Refresh()
        End If
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' MyBase.OnLoad raises Load, so the grid style is applied after PSDiscounts_Load has bound
        ' and configured the grid.
        MyBase.OnLoad(e)

        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(grdPSDisc)
    End Sub
#End Region

End Class
