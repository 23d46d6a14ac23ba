' Lets the user view and edit the VAT code list in a grid, then saves it and refreshes the app
' engine's copy. setAppEngine must be assigned before the form loads. It supplies connectionString
' for loading and saving, and ConfigureGrid reads appBookKeeping. On load, vatList is filled and
' bound to the grid, and ConfigureGrid then hides extra columns and sets which cells can be
' edited. InitializeRow locks the protected codes row by row, and the Error and AfterCellUpdate
' handlers restore a cell's original value after a bad edit. Saving writes vatList and reloads the
' engine's VatCodes, fires the shared update event, and closes the form.
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB

'=============================================================
' Name:				    VATCodeTable
' Description:	        This class allows the user to add to and edit 
'                       the VAT Code table.
'===============================================================
Public Class VATCodeTable

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#Region " Member Variable Definitions "

    'Constants
    Private Const KEY_VatCode As String = "Code"
    Private Const KEY_VatDesc As String = "Description"
    Private Const KEY_VatRate As String = "Rate"

    'Application Object variables.
    Private appBookKeeping As BRAROZO.SME.Financials.BusinessLogic.appEngine
    Private connectionString As String
    Private vatList As New SME.Codes.cVatCodeList

#End Region

#Region " Form Events Handling "

    ''' <summary>
    ''' Runs from MyBase.OnLoad inside the OnLoad override, so binding and grid setup happen before
    ''' the grid style is applied.
    ''' </summary>
    Private Sub VATCodeTable_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' 14/11/03 F0088703 set up help provider
        HelpProvider1.HelpNamespace = System.Windows.Forms.Application.StartupPath & "\bkhelp.chm"

        Dim ctl As System.Windows.Forms.Control

        ' Every top-level control gets the same help topic from bkhelp.chm in the startup folder.
        For Each ctl In Me.Controls
            HelpProvider1.SetHelpKeyword(ctl, "company_codes_vat.htm")
            HelpProvider1.SetHelpNavigator(ctl, System.Windows.Forms.HelpNavigator.Topic)
        Next

        ' Rows cannot be deleted from the grid, only edited.
        grdVATCodes.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False

        ' Uses the connection string taken from the app engine in setAppEngine.
        vatList.Populate(True, connectionString)
        grdVATCodes.DataSource = vatList

        ConfigureGrid()

    End Sub 'VATCodeTable_Load

#End Region

#Region " Grid Formatting "

    ''' <summary>
    ''' Column keys must match the cVatCodeList item properties Code, Description and Rate, because
    ''' the lookups below index the band's columns by these keys.
    ''' </summary>
    Private Sub ConfigureGrid()
        'Configures the VATCodes grid layout.

        With grdVATCodes

            'Set Border styles and colours.
            .DisplayLayout.Override.CellAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
            .DisplayLayout.Override.RowAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
            .DisplayLayout.Appearance.BackColor = System.Drawing.SystemColors.Window

            'Set the column sizing to automatic.

            .DisplayLayout.AutoFitColumns = True

            Dim indexCounter As Integer
            Dim keyName As String
            With .DisplayLayout.Bands(0)

                'Configure captions and column widths.
                For indexCounter = 0 To .Columns.Count - 1
                    keyName = .Columns(indexCounter).Key
                    ' Any bound column other than the three keys is hidden.
                    Select Case keyName
                        Case KEY_VatCode, KEY_VatDesc, KEY_VatRate
                            .Columns(indexCounter).Hidden = False
                        Case Else
                            .Columns(indexCounter).Hidden = True
                    End Select
                Next

                'Vat Code
                .Columns(KEY_VatCode).Header.Caption = KEY_VatCode
                ' The code column is never editable. Description and rate stay editable unless the
                ' business is not VAT registered.
                .Columns(KEY_VatCode).CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit

                'Vat Description
                .Columns(KEY_VatDesc).Header.Caption = KEY_VatDesc

                'Vat Rate
                .Columns(KEY_VatRate).Header.Caption = KEY_VatRate

                ' For a non-VAT-registered business, rate and description also become read-only,
                ' which leaves every cell locked.
                If appBookKeeping.NonVatRegistered Then
                    .Columns(KEY_VatRate).CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
                    .Columns(KEY_VatDesc).CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
                End If

                .Columns(KEY_VatRate).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                ' Rates display with two decimals, so 17.5 shows as 17.50 and 0 as 0.00.
                .Columns(KEY_VatRate).Format = "#0.00"
                ' These limits are what the Error handler's "between 0 and 100" message refers to.
                .Columns(KEY_VatRate).MaxValue = 100.0
                .Columns(KEY_VatRate).MinValue = 0.0

                'Modify column widths for preferred display.
                .Columns(KEY_VatCode).Header.VisiblePosition = 0
                ' The visible order is Code, Description, Rate, whatever the order of the bound
                ' properties.
                .Columns(KEY_VatDesc).Header.VisiblePosition = 1
                .Columns(KEY_VatRate).Header.VisiblePosition = 2

                .Columns(KEY_VatCode).Width = 60
                .Columns(KEY_VatDesc).Width = 200
                .Columns(KEY_VatRate).Width = 60
            End With
        End With

    End Sub 'configureGrid

    Private Sub grdVATCodes_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdVATCodes.InitializeRow

        'Disable the rows that we want to protect from editing.
        Dim VATCodeStr As String = CType(CType(grdVATCodes.DataSource, BRAROZO.SME.Codes.cVatCodeList).Item(e.Row.Index), BRAROZO.SME.Codes.cVATCode).Code

        ' The row's code string is matched against the EXEMPT, NONVAT and OUTSCOPE enum values. A
        ' matching row is disabled entirely, and every other row is left as the grid set it.
        Select Case VATCodeStr
            Case CInt(BRAROZO.SME.Codes.cVATCode.enumVATCode.EXEMPT), CInt(BRAROZO.SME.Codes.cVATCode.enumVATCode.NONVAT)
                e.Row.Activation = Infragistics.Win.UltraWinGrid.Activation.Disabled

            Case CInt(BRAROZO.SME.Codes.cVATCode.enumVATCode.OUTSCOPE)
                e.Row.Activation = Infragistics.Win.UltraWinGrid.Activation.Disabled

            Case Else
                Return

        End Select

    End Sub 'grdVATCodes_InitializeRow

#End Region

#Region " Button Handling "

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        'Close the form.
        Me.Close()
        ' Clears any validation message left on the status bar.
        Ev.FireUpdateStatusBar("", StatusBarPanels.Status)
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click

        'Update entries to the database.

        vatList.Update()

        'refresh the application engine's local list.
        appBookKeeping.LookupCodes.VatCodes.Clear()
        ' The engine's list is cleared before repopulating so that it holds only the saved codes.
        appBookKeeping.LookupCodes.VatCodes.Populate(False, connectionString)

        ' m_Events is Shared, so handlers attached to it hear the update from any instance of this
        ' form. Ev is per instance and only drives the status bar.
        m_Events.FireUpdateVATCodes()
        Ev.FireUpdateStatusBar("", StatusBarPanels.Status)

        'Close the form.
        Me.Close()
    End Sub

#End Region

#Region " Data Validation "

    ''' <summary>
    ''' Cancelling stops the grid's own error handling. A bad rate or description is then reverted
    ''' to its original value, and the reason is shown on the status bar.
    ''' </summary>
    Private Sub grdVATCodes_Error(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ErrorEventArgs) Handles grdVATCodes.Error
        'Validate entries in the grid.
        e.Cancel = True

        If e.DataErrorInfo.Cell.Column.Key = KEY_VatRate Then
            e.DataErrorInfo.Cell.Value = e.DataErrorInfo.Cell.OriginalValue
            e.DataErrorInfo.Cell.Refresh()
            Ev.FireUpdateStatusBar("VAT Rates must be between 0 and 100", StatusBarPanels.Status)
        End If

        If e.DataErrorInfo.Cell.Column.Key = KEY_VatDesc Then
            e.DataErrorInfo.Cell.Value = e.DataErrorInfo.Cell.OriginalValue
            e.DataErrorInfo.Cell.Refresh()
            Ev.FireUpdateStatusBar("VAT Codes must have a description", StatusBarPanels.Status)
        End If
    End Sub 'grdVATCodes_Error

    Private Sub grdVATCodes_AfterCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdVATCodes.AfterCellUpdate

        If e.Cell.Column.Key = KEY_VatDesc Then
            ' An emptied description is rejected with a message box and the cell's original text
            ' is restored.
            If e.Cell.Value = "" Then
                MsgBox("VAT Codes must have a description", MsgBoxStyle.OKOnly, "Invalid VAT Code")
                e.Cell.Value = e.Cell.OriginalValue
                e.Cell.Refresh()
            End If
        End If

    End Sub 'grdVATCodes_AfterCellUpdate

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Assigning Nothing clears the engine but leaves connectionString at its previous value.
    ''' </summary>
    Public Property setAppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine
        Get
            setAppEngine = appBookKeeping
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
            appBookKeeping = Value
            If appBookKeeping Is Nothing Then Exit Property
            connectionString = appBookKeeping.ConnectionBroker
        End Set
    End Property
#End Region

#Region " Events object "
    ''' <summary>
    ''' Shared across all instances of the form, so subscribers need to attach only once.
    ''' </summary>
    Public Shared WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events
#End Region


#Region "Event Definitions"
    ' Ereignisprozess deklarieren
    Dim Ev As New BRAROZO.SME.Financials.Win.Events.Events

#End Region ' Base Event Management


#Region "Handle events from BaseCtl "

    ''' <summary>
    ''' The style is applied after MyBase.OnLoad has raised Load, so it covers the grid as already
    ''' bound and configured.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        Visualstyles.Colors.SetGridStyle(grdVATCodes)
    End Sub

#End Region

End Class 'VATCodeTable
