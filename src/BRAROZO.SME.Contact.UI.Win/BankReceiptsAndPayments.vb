' A Windows Forms user control for entering bank receipts (Sales ledger) or bank payments (any
' other ledger) as lines in an UltraGrid bound to a cJournalList, then posting them against a
' chosen bank nominal account. The constructor subscribes to shared application events: account
' and VAT selections, save and clear commands, window activation and docking. The Disposed handler
' removes those subscriptions. Load seeds the list with one default line and binds it;
' InitializeLayout adds unbound columns, InitializeRow fills them from each item, and
' AfterCellUpdate routes edits back into the item and recomputes the footer totals. Saving
' validates the lines, allocates a batch number when none is held, posts through the app engine
' and clears the grid, so AppEngine must be set before Load runs.
Imports Infragistics.Win.UltraWinGrid
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.Ledger.UI.Win
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB
Imports BRAROZO.SME.Financials.Win.Tools
Imports BRAROZO.SME.Codes
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports BRAROZO.SME.Reports
Imports System.Math
Public Class BankReceiptsAndPayments
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Instance used only to raise refresh events after a successful post; the handlers in this
    ''' class subscribe to the shared events on the Events type, not to this object.
    ''' </summary>
    Private WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events
    ''' <summary>
    ''' Shared by every instance: any instance's Load sets it True, and any instance's disposal sets
    ''' it False.
    ''' </summary>
    Private Shared m_AlreadyLoaded As Boolean
    Private Shared m_lastInstanceOfMe As BRAROZO.SME.Financials.Win.WinManager.GenericForm
    Private m_oForms As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
    Private bLocalToolbarCreated As Boolean
    ''' <summary>
    ''' The grid's data source. Each row's ListIndex is the position of its cJournalItem here, and
    ''' the edit handlers read and write items by that index.
    ''' </summary>
    Private m_TransList As cJournalList
    Private m_ConnectionString As String
    Private m_AppIFin As BRAROZO.SME.Financials.BusinessLogic.appEngine
    Private m_LedgerType As enumLedgerType
    Private m_Toolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar
    Private m_ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    ''' <summary>
    ''' Copied from BankAccountDropDown1 whenever the bank-selected event fires; SaveTransactions
    ''' refuses to post while m_nBankNomID is not above zero.
    ''' </summary>
    Private m_sBankNomCode As String
    Private m_nBankNomID As Integer

    ''' <summary>
    ''' Both drop-downs are created in Load, because they need m_AppIFin. InitializeLayout then
    ''' attaches them as the value lists of the nominal and VAT columns.
    ''' </summary>
    Private NomCodeDropDown1 As NomCodeDropDown
    Private m_SelectedNomAcc As Codes.cNominalAccount
    Private VATCodeDropDown1 As VATCodeDropDown
    Private m_SelectedVATCode As Codes.cVATCode
    ''' <summary>
    ''' Zero means no batch is held. The first save allocates one from BankCount, and nothing in
    ''' this class sets it back to zero.
    ''' </summary>
    Private m_nBatchNo As Integer

    Private m_ControlLoaded As Boolean


    ''' <summary>
    ''' Column keys in upper case. Most handlers upper-case the grid column's key before comparing
    ''' it with these.
    ''' </summary>
    Private Const KEY_Date As String = "TRANSDATE"
    Private Const KEY_NomCode As String = "NOMINALCODE"
    Private Const KEY_NomDesc As String = "NOMINALDESCRIPTION"
    Private Const KEY_Reference As String = "USERREFERENCE"
    Private Const KEY_Total As String = "BASEAMOUNT"
    Private Const KEY_VatCode As String = "TAXCODE"
    Private Const KEY_BaseVATAmount As String = "BASEVATAMOUNT"
    Private Const KEY_Net As String = "NETAMOUNT"
    Private Const KEY_Narrative As String = "TRANSNARRATIVE"

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' The connection string passed in reaches only the bank drop-down. The ConnectString property,
    ''' used for new lines and for the lookups after saving, is assigned only through its own
    ''' setter.
    ''' </summary>
    Public Sub New(ByVal ConnectString As String, ByVal eLedger As enumLedgerType)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call

        BankAccountDropDown1.ConnectionString = (ConnectString)

        ' These are shared events, so every open instance receives each one. That is why the
        ' handlers check the active row, the parent's active control or the activated form before
        ' acting. Each subscription is removed again in BankReceiptsAndPayments_Disposed.
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNomAccountSelectedEvent, AddressOf NomAccountSelectedHandler
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnVATCodeSelectedEvent, AddressOf VATCodeSelectedHandler
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnBankAccountSelected, AddressOf BankAccountSelectedFromDropDown
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndCloseReceiptEvent, AddressOf SaveAndCloseReceipt
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndNewReceiptEvent, AddressOf SaveAndNewReceipt
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnClearReceiptEvent, AddressOf ClearReceipt
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf SetAsActiveWindow
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnUndockDockEvent, AddressOf UndockDockEventHandler

    End Sub

#End Region
    ''' <summary>
    ''' Loops over the direct children of the control only, giving each one the receipts or payments
    ''' help topic according to Ledger.
    ''' </summary>
    Private Sub BankReceiptsAndPayments_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider1.HelpNamespace = (Application.StartupPath & "\" & "bkhelp.chm")
        Dim reccontrol As Control
        If Ledger = enumLedgerType.Sales Then
            For Each reccontrol In Me.Controls
                Me.HelpProvider1.SetHelpKeyword(reccontrol, "bank_receipts.htm")
                Me.HelpProvider1.SetHelpNavigator(reccontrol, HelpNavigator.Topic)
            Next
        Else
            For Each reccontrol In Me.Controls
                Me.HelpProvider1.SetHelpKeyword(reccontrol, "bank_payments.htm")
                Me.HelpProvider1.SetHelpNavigator(reccontrol, HelpNavigator.Topic)
            Next
        End If

        ' Turns off the grid event with id 4 while the list is created and bound; the matching
        ' call at the end of Load turns it back on.
        Me.grdReceipts.EventManager.SetEnabled(CType(4, Infragistics.Win.UltraWinGrid.GridEventIds), False)
        m_TransList = New cJournalList

        txtTotal.BackColor = SystemColors.Window
        txtNet.BackColor = SystemColors.Window
        txtVAT.BackColor = SystemColors.Window


        ' These must exist before the grid is bound, since InitializeLayout reads their value
        ' lists.
        Me.NomCodeDropDown1 = New NomCodeDropDown(Me.m_AppIFin.ConnectionBroker, NomCodeDropDown.NominalListSelection.None)
        Me.VATCodeDropDown1 = New VATCodeDropDown(Me.m_AppIFin.ConnectionBroker)

        ' Seeds one line so the grid opens with an editable row.
        AddDefaultReceiptLine()
        ' m_isDockEvent is set by UndockDockEventHandler and is not cleared anywhere in this
        ' class. Once it is set, a later Load skips binding and reloading the grid.
        If Not m_isDockEvent Then
            Me.grdReceipts.DataSource = m_TransList
            Me.grdReceipts.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.ReloadData)
        End If
        Me.grdReceipts.EventManager.SetEnabled(CType(4, Infragistics.Win.UltraWinGrid.GridEventIds), True)

        m_AlreadyLoaded = True
    End Sub

    ''' <summary>
    ''' Appends a new line dated with the engine's run date and given the VAT code that GetVatCode
    ''' returns for "9". Callers refresh the grid themselves afterwards: Load binds it, and
    ''' ClearDetails and the Tab/Enter handler reload it.
    ''' </summary>
    Private Sub AddDefaultReceiptLine()
        Dim oTransaction As cJournalItem
        oTransaction = New cJournalItem(ConnectString)
        oTransaction.TransDate = m_AppIFin.RunDate
        oTransaction.VATCode = m_AppIFin.GetVatCode("9")
        m_TransList.Add(oTransaction)
    End Sub
    ''' <summary>
    ''' Resolves the typed analysis code to a nominal account on the row's item. If the cell was
    ''' cleared to Nothing, the cell gets its original value back and the item keeps its previous
    ''' account.
    ''' </summary>
    Private Sub UpdateNomCodeColumn(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)
        Dim oTransaction As cJournalItem = New cJournalItem
        oTransaction = m_TransList(e.Cell.Row.ListIndex)
        If Not e.Cell.Value Is Nothing Then
            oTransaction.NominalAccount = m_AppIFin.GetNominalAccount(e.Cell.Value)
        Else
            e.Cell.Value = e.Cell.OriginalValue
        End If

        m_TransList(e.Cell.Row.ListIndex) = oTransaction
    End Sub
    ''' <summary>
    ''' Of the columns already in band 0, shows only the nine keyed ones and hides every other
    ''' property of the bound items. It runs before InitializeLayout adds the unbound columns, so
    ''' the loop never touches those.
    ''' </summary>
    Private Sub ConfigureGrid()
        Dim ColumnIndex As Integer
        Dim ColumnKey As String

        With Me.grdReceipts.DisplayLayout.Bands(0)
            For ColumnIndex = 0 To .Columns.Count - 1
                ColumnKey = .Columns(ColumnIndex).Key.ToUpper
                Select Case ColumnKey
                    Case KEY_Date, KEY_Reference, KEY_Total, KEY_NomCode, KEY_NomDesc, KEY_VatCode, KEY_BaseVATAmount, KEY_Net, KEY_Narrative
                        .Columns(ColumnIndex).Hidden = False
                    Case Else
                        .Columns(ColumnIndex).Hidden = True
                End Select
            Next
        End With

    End Sub
    ''' <summary>
    ''' Date, Reference, Total and BaseVATAmount are used by key without being added here, so they
    ''' must already exist as bound properties of the list items. Indexing a missing key would
    ''' throw.
    ''' </summary>
    Private Sub grdReceipts_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdReceipts.InitializeLayout
        ConfigureGrid()
        With e.Layout.Bands(0)
            .Columns.Add(KEY_NomCode, "Nominal Code")
            .Columns(KEY_NomCode).DataType = GetType(String)

            .Columns.Add(KEY_NomDesc, "Nominal Description")
            .Columns(KEY_NomDesc).DataType = GetType(String)
            ' The description follows from the chosen nominal code, so the user cannot edit it.
            .Columns(KEY_NomDesc).CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled

            .Columns.Add(KEY_Net, "Net")
            .Columns(KEY_Net).DataType = GetType(Double)

            .Columns.Add(KEY_VatCode, "V/c")
            .Columns(KEY_VatCode).DataType = GetType(String)

            .Columns.Add(KEY_Narrative, "Narrative")
            .Columns(KEY_Narrative).DataType = GetType(String)

            .Columns(KEY_Date).Header.VisiblePosition = 0
            .Columns(KEY_NomCode).Header.VisiblePosition = 1
            .Columns(KEY_NomDesc).Header.VisiblePosition = 2
            .Columns(KEY_Reference).Header.VisiblePosition = 3
            .Columns(KEY_Narrative).Header.VisiblePosition = 4
            .Columns(KEY_Total).Header.VisiblePosition = 5
            .Columns(KEY_VatCode).Header.VisiblePosition = 6
            .Columns(KEY_BaseVATAmount).Header.VisiblePosition = 7
            .Columns(KEY_Net).Header.VisiblePosition = 8

            .Columns(KEY_Date).Header.Caption = "Date"
            .Columns(KEY_NomCode).Header.Caption = "Nom Code"
            .Columns(KEY_NomDesc).Header.Caption = "Nom Desc"
            .Columns(KEY_Reference).Header.Caption = "Reference"
            .Columns(KEY_Narrative).Header.Caption = "Narrative"
            .Columns(KEY_Total).Header.Caption = "Total"
            .Columns(KEY_VatCode).Header.Caption = "V/c"
            .Columns(KEY_BaseVATAmount).Header.Caption = "VAT"
            .Columns(KEY_Net).Header.Caption = "NET"
            .Columns(KEY_Date).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Center
            .Columns(KEY_NomCode).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Columns(KEY_NomDesc).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Columns(KEY_Reference).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Columns(KEY_Narrative).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Columns(KEY_Total).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Columns(KEY_VatCode).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Center
            .Columns(KEY_BaseVATAmount).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Columns(KEY_Net).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Columns(KEY_Date).Width = 60
            .Columns(KEY_NomCode).Width = 60
            .Columns(KEY_NomDesc).Width = 90
            .Columns(KEY_Reference).Width = 150
            .Columns(KEY_Narrative).Width = 150
            .Columns(KEY_Total).Width = 60
            .Columns(KEY_VatCode).Width = 60
            .Columns(KEY_BaseVATAmount).Width = 60
            .Columns(KEY_Net).Width = 60
            .Columns(KEY_Total).Format = "N"
            .Columns(KEY_BaseVATAmount).Format = "N"
            .Columns(KEY_Net).Format = "N"
            .Columns(KEY_VatCode).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Center
            .Columns(KEY_Total).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Columns(KEY_BaseVATAmount).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Columns(KEY_Net).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            ' Net is always derived as Total minus VAT, so its cells accept no typing.
            .Columns(KEY_Net).CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit


            ' Each ValueList points at the grid inside its drop-down control, so choosing from the
            ' list raises that control's selection event, which NomAccountSelectedHandler or
            ' VATCodeSelectedHandler handles.
            .Columns(KEY_NomCode).Style = CType(7, Infragistics.Win.UltraWinGrid.ColumnStyle)
            .Columns(KEY_NomCode).ValueList = Me.NomCodeDropDown1.ultraDropNom

            .Columns(KEY_VatCode).Style = CType(7, Infragistics.Win.UltraWinGrid.ColumnStyle)
            .Columns(KEY_VatCode).ValueList = Me.VATCodeDropDown1.ultraDropVAT
            ' Narratives longer than 255 characters cannot be typed into the cell.
            .Columns(KEY_Narrative).FieldLen = 255


        End With
        e.Layout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
        e.Layout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None
        e.Layout.Override.CellAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
        e.Layout.Override.RowAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
        e.Layout.AutoFitColumns = True
    End Sub

    ''' <summary>
    ''' Fills the unbound cells from the item at the row's ListIndex: the nominal analysis code and
    ''' description, the VAT code, the first narrative note, and Net. For example, Total 120.00 with
    ''' VAT 20.00 gives Net "100.00". NominalAccount and VATCode must not be Nothing on any item.
    ''' </summary>
    Private Sub grdReceipts_InitializeRow(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdReceipts.InitializeRow
        Dim oTransaction As New cJournalItem(m_AppIFin.ConnectionBroker)
        Dim grid As UltraGrid
        Dim oNote As New cNote
        Dim oNarrative = New cNarrative
        grid = sender
        oTransaction = CType(grid.DataSource, cJournalList)(e.Row.ListIndex)

        e.Row.Cells(KEY_NomCode).Value = oTransaction.NominalAccount.AnalysisCode
        e.Row.Cells(KEY_NomDesc).Value = oTransaction.NominalAccount.Description
        e.Row.Cells(KEY_VatCode).Value = oTransaction.VATCode.Code

        ' Narratives are fetched again each time a row is initialized, so the cell shows whatever
        ' the item holds at that moment.
        oTransaction.getNarratives()
        oNarrative = oTransaction.Narrative

        If oNarrative.Count > 0 Then
            oNote = oNarrative.Item(0)
            e.Row.Cells(KEY_Narrative).Value = oNote.Narrative
        End If

        Dim BaseVATAmount As Double = oTransaction.BaseVATAmount
        Dim BaseAmount As Double = oTransaction.BaseAmount
        e.Row.Cells(KEY_Net).Value = (BaseAmount - BaseVATAmount).ToString("N")

    End Sub

    ''' <summary>
    ''' Replaces the line's VAT code and, when the code text is not blank, stores it as VatCodeID.
    ''' Integer.Parse needs that text to be digits and throws otherwise. BaseVATAmount is then
    ''' re-derived from DefaultVatAmount, which overwrites any VAT typed by hand on the line.
    ''' </summary>
    Private Sub UpdateVATCodeColumn(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)
        Dim oTransaction As New cJournalItem

        oTransaction = m_TransList(e.Cell.Row.ListIndex)

        oTransaction.VATCode = m_AppIFin.GetVatCode(e.Cell.Value)
        If Not oTransaction.VATCode Is Nothing Then
            If oTransaction.VATCode.Code <> "" Then
                oTransaction.VatCodeID = Integer.Parse(oTransaction.VATCode.Code)
            End If
        End If
        oTransaction.BaseVATAmount = oTransaction.DefaultVatAmount
        m_TransList(e.Cell.Row.ListIndex) = oTransaction
        UpdateTotals()
    End Sub

    ''' <summary>
    ''' Only the first note of the item's narrative is used: it is replaced if present, otherwise
    ''' added.
    ''' </summary>
    Private Sub UpdateNarrativeColumn(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)
        Dim oTransaction As New cJournalItem
        Dim oNote As New cNote
        oTransaction = m_TransList(e.Cell.Row.ListIndex)
        oNote.Narrative = e.Cell.Value
        If oTransaction.Narrative.Count > 0 Then
            oTransaction.Narrative(0) = oNote
        Else
            oTransaction.Narrative.Add(oNote)
        End If
        m_TransList(e.Cell.Row.ListIndex) = oTransaction
    End Sub

    ''' <summary>
    ''' A new Total re-derives the line's VAT through DefaultVatAmount before the footer totals are
    ''' refreshed.
    ''' </summary>
    Private Sub UpdateBaseAmount(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)
        Dim oTransaction As New cJournalItem

        oTransaction = m_TransList(e.Cell.Row.ListIndex)
        oTransaction.BaseAmount = e.Cell.Value
        oTransaction.BaseVATAmount = oTransaction.DefaultVatAmount
        m_TransList(e.Cell.Row.ListIndex) = oTransaction

        UpdateTotals()
    End Sub
    ''' <summary>
    ''' A VAT typed by hand is kept as entered, and the row's Net cell is set directly. For example,
    ''' Total 50.00 with VAT 8.33 gives Net "41.67".
    ''' </summary>
    Private Sub UpdateBaseVATAmount(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)
        Dim oTransaction As New cJournalItem
        oTransaction = m_TransList(e.Cell.Row.ListIndex)
        oTransaction.BaseVATAmount = e.Cell.Value: Dim BaseVATAmount As Double = oTransaction.BaseVATAmount
        Dim BaseAmount As Double = oTransaction.BaseAmount
        e.Cell.Row.Cells(KEY_Net).Value = (BaseAmount - BaseVATAmount).ToString("N")
        m_TransList(e.Cell.Row.ListIndex) = oTransaction

        UpdateTotals()

    End Sub

    ''' <summary>
    ''' Adds up every line, the blank default line included, and shows the totals in the footer
    ''' boxes. The format prints positive values with a trailing space and negative values with a
    ''' trailing minus: 1234.5 becomes "1,234.50 " and -1234.5 becomes "1,234.50-".
    ''' </summary>
    Private Sub UpdateTotals()
        Dim dBaseAmount As Double
        Dim dVATAmount As Double
        For Each oTransaction As cJournalItem In m_TransList
            dBaseAmount = dBaseAmount + oTransaction.BaseAmount
            dVATAmount = dVATAmount + oTransaction.BaseVATAmount
        Next
        txtTotal.Text = dBaseAmount.ToString("#,##0.00 ;#,##0.00-")
        txtVAT.Text = dVATAmount.ToString("#,##0.00 ;#,##0.00-")
        txtNet.Text = (dBaseAmount - dVATAmount).ToString("#,##0.00 ;#,##0.00-")
    End Sub

    ''' <summary>
    ''' Routes each edited cell to the handler for its column. Date and Reference have no branch,
    ''' because the grid writes those bound values into the item itself.
    ''' </summary>
    Private Sub grdReceipts_AfterCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdReceipts.AfterCellUpdate
        If UCase(e.Cell.Column.Key) = KEY_NomCode Then
            UpdateNomCodeColumn(e)
        ElseIf UCase(e.Cell.Column.Key) = KEY_VatCode Then
            UpdateVATCodeColumn(e)
        ElseIf UCase(e.Cell.Column.Key) = KEY_Total Then
            UpdateBaseAmount(e)
        ElseIf UCase(e.Cell.Column.Key) = KEY_BaseVATAmount Then
            UpdateBaseVATAmount(e)
        ElseIf UCase(e.Cell.Column.Key) = KEY_Narrative Then
            UpdateNarrativeColumn(e)
        End If
    End Sub


    ''' <summary>
    ''' Raised for every instance, so each open window copies whatever its own drop-down currently
    ''' holds.
    ''' </summary>
    Private Sub BankAccountSelectedFromDropDown()
        m_sBankNomCode = BankAccountDropDown1.NominalCode
        m_nBankNomID = BankAccountDropDown1.NominalID

    End Sub

    ''' <summary>
    ''' Any key pressed while a cell is active sets ChangesMade. F6 is matched on KeyData, so it
    ''' fires only with no modifier keys; F8 is matched on KeyCode, so modifiers are ignored.
    ''' </summary>
    Private Sub grdReceipts_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdReceipts.KeyDown
        Dim grid As UltraGrid
        Dim cell As UltraGridCell
        Dim currentRow As UltraGridRow
        grid = CType(sender, UltraGrid)
        grid = CType(sender, UltraGrid)


        If Not grid.ActiveCell Is Nothing Then
            ChangesMade = True
            If e.KeyData = Keys.F6 Then
                grid = CType(sender, UltraGrid)
                e.Handled = True
                If Not grid.ActiveCell Is Nothing Then
                    currentRow = grid.ActiveCell.Row
                    cell = grid.ActiveCell
                    ' On the first row there is no row above, so F6 does nothing there. On other
                    ' rows it copies the value of the same column from the row above.
                    If currentRow.Index >= 1 Then
                        cell.Value = grid.Rows(currentRow.Index - 1).Cells(cell.Column).Value
                        grid.Rows.Refresh(RefreshRow.FireInitializeRow)
                    End If
                End If
            ElseIf e.KeyCode = Keys.F8 Then
                Select Case grid.ActiveCell.Column.Key
                    Case KEY_NomCode
                        ' F8 switches the nominal drop-down between showing codes and showing
                        ' descriptions. For the VAT drop-down it cycles CODE, then DESCRIPTION,
                        ' then RATE, then back to CODE.
                        If NomCodeDropDown1.ultraDropNom.DisplayMember = "ANALYSISCODE" Then
                            Me.NomCodeDropDown1.SetDisplayMember("DESCRIPTION")
                        Else
                            Me.NomCodeDropDown1.SetDisplayMember("ANALYSISCODE")
                        End If

                    Case KEY_VatCode
                        Select Case VATCodeDropDown1.ultraDropVAT.DisplayMember
                            Case "CODE"
                                VATCodeDropDown1.SetDisplayMember("DESCRIPTION")
                            Case "DESCRIPTION"
                                VATCodeDropDown1.SetDisplayMember("RATE")
                            Case "RATE"
                                VATCodeDropDown1.SetDisplayMember("CODE")
                        End Select
                End Select
            Else

                Select Case e.KeyValue
                    Case Keys.Up
                        ' While a drop-down is open, Up and Down are left to the list; otherwise
                        ' they move to the cell above or below. Every move leaves edit mode first
                        ' and re-enters it afterwards, so the new cell is ready for typing.
                        If grid.ActiveCell.DroppedDown = False Then
                            grid.PerformAction(UltraGridAction.ExitEditMode, False, False)
                            grid.PerformAction(UltraGridAction.AboveCell, False, False)
                            e.Handled = True
                            grid.PerformAction(UltraGridAction.EnterEditMode, False, False)
                        End If
                    Case Keys.Down
                        If grid.ActiveCell.DroppedDown = False Then
                            grid.PerformAction(UltraGridAction.ExitEditMode, False, False)
                            grid.PerformAction(UltraGridAction.BelowCell, False, False)
                            e.Handled = True
                            grid.PerformAction(UltraGridAction.EnterEditMode, False, False)
                        End If
                    Case Keys.Right
                        grid.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        grid.PerformAction(UltraGridAction.NextCellInRow, False, False)
                        e.Handled = True
                        grid.PerformAction(UltraGridAction.EnterEditMode, False, False)
                    ' Enter moves between cells like Tab. With Shift
                    ' held, the move goes backwards.
                    Case Keys.Tab, Keys.Enter
                        ' Leaving the VAT column of the last row appends a new default line and
                        ' reloads, so the move lands on a fresh row.
                        If grid.ActiveRow.Index = (grid.Rows.Count - 1) Then
                            If UCase(grid.ActiveCell.Column.Key) = KEY_BaseVATAmount Then
                                AddDefaultReceiptLine()
                                grid.Rows.Refresh(RefreshRow.ReloadData)
                            End If
                        End If

                        If Not grid.ActiveCell Is Nothing Then
                            ' Sets the display back to codes and writes the selected row's code
                            ' into the cell. This keeps the stored value a code even after F8
                            ' switched the list to descriptions or rates.
                            If grid.ActiveCell.Column.Key = KEY_NomCode Then
                                NomCodeDropDown1.SetDisplayMember("ANALYSISCODE")
                                If Not Me.NomCodeDropDown1.ultraDropNom.SelectedRow Is Nothing Then
                                    grid.ActiveCell.Value = Me.NomCodeDropDown1.ultraDropNom.SelectedRow.Cells("ANALYSISCODE").Value
                                End If
                            End If
                            If grid.ActiveCell.Column.Key = KEY_VatCode Then
                                VATCodeDropDown1.SetDisplayMember("CODE")
                                If Not Me.VATCodeDropDown1.ultraDropVAT.SelectedRow Is Nothing Then
                                    grid.ActiveCell.Value = Me.VATCodeDropDown1.ultraDropVAT.SelectedRow.Cells("CODE").Value
                                End If
                            End If
                        End If

                        ' Turns off the grid event with id 60 only for the ExitEditMode action,
                        ' then turns it back on before moving.
                        grid.EventManager.SetEnabled(CType(60, Infragistics.Win.UltraWinGrid.GridEventIds), False)
                        grid.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        grid.EventManager.SetEnabled(CType(60, Infragistics.Win.UltraWinGrid.GridEventIds), True)
                        If e.Shift Then
                            grid.PerformAction(UltraGridAction.PrevCellInRow, False, False)
                        Else
                            grid.PerformAction(UltraGridAction.NextCellInRow, False, False)
                        End If
                        e.Handled = True
                        grid.PerformAction(UltraGridAction.EnterEditMode, False, False)
                    Case Keys.Left
                        grid.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        grid.PerformAction(UltraGridAction.PrevCellInRow, False, False)
                        e.Handled = True
                        grid.PerformAction(UltraGridAction.EnterEditMode, False, False)
                End Select


            End If
        End If

    End Sub


    ''' <summary>
    ''' Empties the list, adds a fresh default line and reloads the grid. The batch number and the
    ''' footer text boxes are left as they were.
    ''' </summary>
    Private Sub ClearDetails()

        Me.m_TransList.Clear()
        AddDefaultReceiptLine()
        Me.grdReceipts.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.ReloadData)
    End Sub

    ''' <summary>
    ''' Checks each line's posting date, then its nominal account, then its VAT code. It then
    ''' requires a bank account and posts. It returns True only when PostBankTransaction gives -1.
    ''' Every other path, including the message boxes and a result of 0, ends without a Return and
    ''' so yields the Boolean default, False.
    ''' </summary>
    Private Function SaveTransactions() As Boolean
        Dim bIsNew As Boolean = False
        Dim bHasError As Boolean = False
        Dim bHasVATError As Boolean = False
        Dim bSaved As Boolean
        Dim oCommon As CommonBankFuncs

        If Not m_TransList Is Nothing Then
            ' A line with no nominal account (AccountID 0) or a blank VAT code is an error only
            ' when its amount is not zero, so an empty trailing line does not block the save.
            ' Scanning stops at the first line in error.
            For Each oTransaction As cJournalItem In m_TransList
                ' An unset Date equals Nothing, so lines without a date skip the posting-date
                ' check.
                If Not oTransaction.TransDate = Nothing Then
                    If Not BRAROZO.SME.Functions.Functions.ValidatePostingDate(oTransaction.TransDate, "Bank Transactions") Then
                        Return False
                    End If
                End If

                If Not oTransaction.NominalAccount Is Nothing Then
                    If oTransaction.NominalAccount.AccountID = 0 Then
                        If Not oTransaction.BaseAmount = 0 Then
                            bHasError = True
                            Exit For
                        End If
                    End If
                End If

                If Not oTransaction.VATCode Is Nothing Then
                    If oTransaction.VATCode.Code.Trim() = "" Then
                        If Not oTransaction.BaseAmount = 0 Then
                            bHasVATError = True
                            Exit For
                        End If
                    End If
                End If

            Next
            If bHasError = False Then
                If bHasVATError = False Then
                    If m_nBankNomID > 0 Then
                        Dim SaveResult As Integer
                        Dim strReceiptOrPayment As String


                        ' The batch number is taken from BankCount as it stands; the counter is
                        ' advanced further down, only after a successful post.
                        If m_nBatchNo = 0 Then
                            m_nBatchNo = m_AppIFin.LookupCodes.Counters.BankCount
                            bIsNew = True
                        End If
                        oCommon = New CommonBankFuncs(m_AppIFin, Me.ParentForm)
                        oCommon.SetTransactionsFlag(True, m_nBankNomID)
                        If Me.Ledger = enumLedgerType.Sales Then
                            ' The last argument is True for receipts (Sales) and False for
                            ' payments.
                            SaveResult = m_AppIFin.PostBankTransaction(bIsNew, m_TransList, m_nBankNomID, m_nBatchNo, True)
                            strReceiptOrPayment = "Bank Receipt"
                        Else
                            SaveResult = m_AppIFin.PostBankTransaction(bIsNew, m_TransList, m_nBankNomID, m_nBatchNo, False)
                            strReceiptOrPayment = "Bank Payment"
                        End If

                        Select Case SaveResult
                            Case -1 'saved OK
                                ' When PostBankTransaction does not return -1, BankCount keeps its
                                ' value, because it is advanced and saved only in this branch.
                                If bIsNew = True Then
                                    'increment bank count by 1
                                    'so that it is consistent with new ID's and increments in step
                                    m_AppIFin.LookupCodes.Counters.BankCount += 1
                                    m_AppIFin.SaveLookUpCodesCountersForBankTransaction(m_AppIFin.LookupCodes.Counters)
                                    bIsNew = False
                                End If
                                ' After a successful post, the grid is reset to one line and the
                                ' nominal, transaction and balance views are told to refresh. The
                                ' bank contact is then found from the bank account's nominal ID,
                                ' and the first bank in that contact's list, if there is one, is
                                ' sent to the contact screen refresh.
                                ClearDetails()
                                m_Events.FireNominalListViewRefresh()
                                m_Events.FireNomTransGridUpdateEvent()
                                m_Events.FireUpdateBalanceNow()
                                Dim ocg As New ExplorerGroups()

                                Dim ocontact As New cBank(ConnectString)

                                Dim oBanks As New cBankList

                                Dim oBankaccount As New cBankAccount(Me.ConnectString)
                                oBankaccount.NominalAccount.AccountID = Me.m_nBankNomID
                                oBankaccount.Refresh()
                                Dim ContactID As Integer = oBankaccount.ContactID
                                oBanks.Populate(Me.ConnectString, ContactID)
                                Dim oContactSel As cBank
                                If oBanks.Count > 0 Then
                                    If Not oBanks.Item(0) Is Nothing Then oContactSel = oBanks.Item(0)
                                End If

                                If Not oContactSel Is Nothing Then
                                    m_Events.FireRefreshContactScreen(oContactSel)
                                End If
                                ' ChangesMade is cleared only here, after a successful post.
                                ChangesMade = False
                                Return True

                            Case 1 'error
                                MessageBox.Show("A " + strReceiptOrPayment + " cannot be posted to a closed period." + vbCrLf + "Please change the Transaction Date.", "Closed Period", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Return False
                            Case 0
                        End Select
                    Else
                        MsgBox("You must select a bank account.", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "Bank Transactions")
                    End If
                Else
                    MsgBox("Each transaction must contain a valid VAT code", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "Bank Transactions")
                End If

            Else
                MsgBox("Each transaction must contain a valid nominal code", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "Bank Transactions")
            End If
        End If
    End Function

    ''' <summary>
    ''' This handler is shared, so it does nothing when the grid has no active row.
    ''' </summary>
    Protected Sub VATCodeSelectedHandler()
        If Me.grdReceipts.ActiveRow Is Nothing Then Exit Sub
        m_SelectedVATCode = VATCodeDropDown1.SetVATCode
        ' The code is written straight onto the active row's item and the rows are re-initialized
        ' to show it. Unlike UpdateVATCodeColumn, this does not re-derive BaseVATAmount.
        m_TransList(Me.grdReceipts.ActiveRow.ListIndex).VATCode = m_SelectedVATCode
        Me.grdReceipts.Rows.Refresh(RefreshRow.FireInitializeRow)
    End Sub

    ''' <summary>
    ''' Set by grdReceipts_BeforeCellActivate and consumed by the next NomAccountSelectedHandler
    ''' call.
    ''' </summary>
    Dim m_DisableNomCodeSelectedEvent As Boolean

    ''' <summary>
    ''' The flag set in BeforeCellActivate swallows exactly one selection event. Otherwise the
    ''' chosen account is stored on the active row, and its default VAT code replaces the line's VAT
    ''' code. Like the VAT handler, it does nothing when the grid has no active row.
    ''' </summary>
    Protected Sub NomAccountSelectedHandler()
        If Me.grdReceipts.ActiveRow Is Nothing Then Exit Sub
        If m_DisableNomCodeSelectedEvent = True Then
            m_DisableNomCodeSelectedEvent = False
        Else
            m_SelectedNomAcc = NomCodeDropDown1.SetNomAccount
            m_TransList(Me.grdReceipts.ActiveRow.ListIndex).NominalAccount = m_SelectedNomAcc
            ' Only the VAT code changes here; BaseVATAmount keeps its current value until the
            ' Total or the VAT code cell is edited.
            m_TransList(Me.grdReceipts.ActiveRow.ListIndex).VatCode = m_AppIFin.GetVatCode(m_SelectedNomAcc.VATCode)
            Me.grdReceipts.Rows.Refresh(RefreshRow.FireInitializeRow)
        End If
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveTransactions()
    End Sub

    ''' <summary>
    ''' Resets the shared load flag, removes the same eight shared-event handlers the constructor
    ''' added, and disposes the nominal drop-down.
    ''' </summary>
    Private Sub BankReceiptsAndPayments_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        m_AlreadyLoaded = False

        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNomAccountSelectedEvent, AddressOf NomAccountSelectedHandler
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnVATCodeSelectedEvent, AddressOf VATCodeSelectedHandler
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnBankAccountSelected, AddressOf BankAccountSelectedFromDropDown
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndCloseReceiptEvent, AddressOf SaveAndCloseReceipt
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndNewReceiptEvent, AddressOf SaveAndNewReceipt
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnClearReceiptEvent, AddressOf ClearReceipt
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf SetAsActiveWindow
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnUndockDockEvent, AddressOf UndockDockEventHandler
        If Not NomCodeDropDown1 Is Nothing Then NomCodeDropDown1.Dispose()

    End Sub


    Private m_isDockEvent As Boolean
    ''' <summary>
    ''' bDock is not read: any dock or undock event marks this instance, whichever way it goes.
    ''' </summary>
    Private Sub UndockDockEventHandler(ByVal bDock As Boolean)
        m_isDockEvent = True
    End Sub

#Region " Save Stuff "

    ''' <summary>
    ''' Acts only when the window manager's active form is this control's parent. If
    ''' bTestIfCanBeSaved is set, it returns 1 without saving. Otherwise it commits pending grid
    ''' edits and saves if this control is its form's active control. That path returns 0, as does
    ''' doing nothing.
    ''' </summary>
    Function SaveData(ByVal bTestIfCanBeSaved As Boolean, Optional ByVal CloseForm As Boolean = False, Optional ByVal bCheckStepsAreComplete As Boolean = False) As SaveReturnEnum

        If Not Me.m_oForms Is Nothing Then
            If Me.m_oForms.ActiveGenericForm Is Me.ParentForm Then
                If Not bTestIfCanBeSaved Then
                    Dim bReturn As Boolean = True
                    Try
                        ' UpdateData pushes the cell being edited into the bound list. If that
                        ' throws, the message is shown and no save is attempted.
                        grdReceipts.UpdateData()
                    Catch ex As Exception
                        MsgBox("Data in the grid is incomplete, please ensure each transaction has a valid VAT code, and a valid nominal code", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "Bank Transactions")
                        bReturn = False
                    End Try
                    If bReturn Then
                        'this is to avoid double saves.
                        If Me.ParentForm.ActiveControl Is Me Then
                            bReturn = SaveTransactions()
                        End If
                    End If
                Else
                    Return 1
                End If

            End If
        End If
        Return 0


    End Function

    ''' <summary>
    ''' Raised for every open instance. The save runs only in the instance that is its form's active
    ''' control, and the form is closed only after SaveTransactions returns True.
    ''' </summary>
    Private Sub SaveAndCloseReceipt()
        Dim bReturn As Boolean = True
        Try
            grdReceipts.UpdateData()
        Catch ex As Exception
            MsgBox("Data in the grid is incomplete, please ensure each transaction has a valid VAT code, and a valid nominal code", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "Bank Transactions")
            bReturn = False
        End Try

        If bReturn Then
            'this is to avoid double saves.
            If Me.ParentForm.ActiveControl Is Me Then
                bReturn = SaveTransactions()
                If bReturn Then
                    'we have saved well
                    If Me.ParentForm.ActiveControl Is Me Then
                        'we should still be visible is we are the active control
                        Me.ParentForm.Close()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' On success, SaveTransactions has already cleared the grid to a single default line, so the
    ''' same form is ready for the next entry. The result is not used, because failures are reported
    ''' inside SaveTransactions.
    ''' </summary>
    Private Sub SaveAndNewReceipt()
        Dim bReturn As Boolean = True
        Try
            grdReceipts.UpdateData()
        Catch ex As Exception
            MsgBox("Data in the grid is incomplete, please ensure each transaction has a valid VAT code, and a valid nominal code", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "Bank Transactions")
            bReturn = False
        End Try

        If bReturn Then
            'this is to avoid double saves.
            If Me.ParentForm.ActiveControl Is Me Then
                SaveTransactions()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Asks for confirmation and then resets the grid, but only in the instance that is its form's
    ''' active control.
    ''' </summary>
    Private Sub ClearReceipt()
        If Me.ParentForm.ActiveControl Is Me Then
            'we should still be visible is we are the active control
            Dim reply As MsgBoxResult
            reply = MsgBox("Are you sure you wish to abandon?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Payments & Receipts")
            If reply = MsgBoxResult.Yes Then
                ClearDetails()
            End If
        End If
    End Sub

    Private gToolsToInsertColl As New Collection
    Private gNewPopupButtonsColl As New Collection
    ''' <summary>
    ''' The first activation builds the toolbar and copies the shared collections. Later activations
    ''' rebuild it from those copies, which each instance keeps for itself.
    ''' </summary>
    Private Sub SetAsActiveWindow(ByVal ActiveForm As System.Windows.Forms.Form)
        ' Runs in every open instance on each activation; only the instance whose parent is the
        ' activated form changes the toolbar.
        Dim oCommon As New CommonBankFuncs(m_AppIFin, Me.ParentForm)
        If ActiveForm Is Me.ParentForm Then
            If bLocalToolbarCreated = False Then
                oCommon.LoadReceiptsAndPaymentsToolbar(Me.Toolbar, Me.ToolbarManager, True, Me.Ledger)
                gToolsToInsertColl = CommonBankFuncs.gToolsToInsertColl ' keep this window's collection
                gNewPopupButtonsColl = CommonBankFuncs.gNewPopupButtonsColl ' keep this window's collection
                bLocalToolbarCreated = True
            Else
                oCommon.CreateSpecificToolbar(gToolsToInsertColl, Nothing, gNewPopupButtonsColl, Me.Toolbar, Me.ToolbarManager)
            End If
        End If
    End Sub
#End Region

    Private m_gridGotFocus As Boolean
    ''' <summary>
    ''' The first focus since the grid was last left performs two grid actions, numbered 7 and 39,
    ''' and then enters edit mode. The flag stops this from repeating until the Leave handler clears
    ''' it.
    ''' </summary>
    Private Sub grdReceipts_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdReceipts.GotFocus
        If Not m_gridGotFocus Then
            Me.grdReceipts.PerformAction(CType(7, UltraGridAction))
            Me.grdReceipts.PerformAction(CType(39, UltraGridAction))
            Me.grdReceipts.PerformAction(UltraGridAction.EnterEditMode)
            m_gridGotFocus = True
        End If
    End Sub

    Private Sub grdReceipts_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdReceipts.Leave
        m_gridGotFocus = False
    End Sub

    ''' <summary>
    ''' Every data error is cancelled. For the VAT and nominal columns, a message is shown, the cell
    ''' is set back to its original value and the cell is selected. Data errors in other columns are
    ''' cancelled without a message.
    ''' </summary>
    Private Sub grdReceipts_Error(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ErrorEventArgs) Handles grdReceipts.Error
        If e.ErrorType = Infragistics.Win.UltraWinGrid.ErrorType.Data Then
            e.Cancel = True
            If UCase(e.DataErrorInfo.Cell.Column.Key) = KEY_VatCode Then
                MsgBox("Each transaction must contain a valid VAT code", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "Bank Transactions")
                e.DataErrorInfo.Cell.Value = e.DataErrorInfo.Cell.OriginalValue
                e.DataErrorInfo.Cell.Selected = True
            End If
            If UCase(e.DataErrorInfo.Cell.Column.Key) = KEY_NomCode Then
                MsgBox("Each transaction must contain a valid nominal code", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "Bank Transactions")
                e.DataErrorInfo.Cell.Value = e.DataErrorInfo.Cell.OriginalValue
                e.DataErrorInfo.Cell.Selected = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reloads from m_TransList, so the unbound cells, which InitializeRow fills by position, match
    ''' the remaining items.
    ''' </summary>
    Private Sub grdReceipts_AfterRowsDeleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdReceipts.AfterRowsDeleted
        Me.grdReceipts.Rows.Refresh(RefreshRow.ReloadData)
    End Sub

    ''' <summary>
    ''' Typing in the bank drop-down counts as a change, just like typing in the grid.
    ''' </summary>
    Private Sub BankAccountDropDown1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BankAccountDropDown1.KeyDown
        ChangesMade = True
    End Sub

    ''' <summary>
    ''' Set by keystrokes in the grid and the bank drop-down; cleared only after a successful post.
    ''' </summary>
    Public ChangesMade As Boolean
    Private Sub grdReceipts_BeforeCellActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelableCellEventArgs) Handles grdReceipts.BeforeCellActivate
        'When we finish on a NomCode cell then we are going to be moved to a transdesc cell, the NomCodeselected events floods us with a sound next easy 
        'so here we only want it to occur if we are going to another NomCode
        If e.Cell.Column.Key = KEY_NomCode And e.Cell.Text.Trim.Length > 0 Then
            m_DisableNomCodeSelectedEvent = True
        End If
    End Sub

    ''' <summary>
    ''' In the Total and VAT columns, each character goes through ValidateNumericInputChar; when it
    ''' returns True, the character is discarded.
    ''' </summary>
    Private Sub grdReceipts_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles grdReceipts.KeyPress
        If Not Me.grdReceipts.ActiveCell Is Nothing Then
            If (Me.grdReceipts.ActiveCell.Column.Key.Trim.ToUpper = KEY_Total) Or (Me.grdReceipts.ActiveCell.Column.Key.Trim.ToUpper = KEY_BaseVATAmount) Then
                Dim Functions As New BRAROZO.SME.Functions.Functions
                e.Handled = Functions.ValidateNumericInputChar(e.KeyChar, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Load, AddDefaultReceiptLine and the save path all use the engine, so this must be set before
    ''' the control loads.
    ''' </summary>
    Public WriteOnly Property AppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine
        Set(ByVal value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
            m_AppIFin = value
        End Set
    End Property

    ''' <summary>
    ''' While this is Nothing, SaveData does nothing and returns 0.
    ''' </summary>
    Public Property WindowsManager() As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager)
            m_oForms = Value
        End Set
    End Property


    ''' <summary>
    ''' Sales selects receipts. Any other value, including Purchase, is treated as a payment in Load
    ''' and SaveTransactions.
    ''' </summary>
    Public Enum enumLedgerType
        Sales = 0
        Purchase
    End Enum

    Public Property Ledger() As enumLedgerType
        Get
            Return m_LedgerType
        End Get
        Set(ByVal Value As enumLedgerType)
            m_LedgerType = Value
        End Set
    End Property


    ''' <summary>
    ''' Used to build new lines and to look up the bank account and contact after a post.
    ''' </summary>
    Public Property ConnectString() As String
        Get
            Return m_ConnectionString
        End Get
        Set(ByVal Value As String)
            m_ConnectionString = Value
        End Set
    End Property

    ''' <summary>
    ''' This property and ToolbarManager are passed to CommonBankFuncs when the parent form is
    ''' activated, so both must be set before that happens.
    ''' </summary>
    Public Property Toolbar() As Infragistics.Win.UltraWinToolbars.UltraToolbar
        Get
            Return m_Toolbar
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinToolbars.UltraToolbar)
            m_Toolbar = Value
        End Set
    End Property

    Public Property ToolbarManager() As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
        Get
            Return m_ToolbarManager
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager)
            m_ToolbarManager = Value
        End Set
    End Property

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' The base call raises Load, so BankReceiptsAndPayments_Load has bound the grid before the
        ' shared grid style is applied.
        MyBase.OnLoad(e)
        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(Me.grdReceipts)
    End Sub


End Class
