' Provides a grid for entering one kind of year-end closing adjustment to the nominal ledger,
' where each grid row edits the journal item at the same index in a journal list. Setting
' ConnectionString does all initialisation: it creates the list, binds the grid, builds the
' nominal-code dropdown filtered by the adjustment type, configures the columns, fetches the
' current period and adds a starting line. Because of this, the adjustment type and the app engine
' must be set before the connection string. Cell edits flow back into the list through
' AfterCellUpdate, while InitializeRow copies list values out to the cells with the update events
' paused. A shared nominal-account-selected event is subscribed in the constructor and removed on
' dispose, and it also writes the chosen account into the active row.
Imports System.ComponentModel
Imports BRAROZO.SME.Financials.Win.Events
Imports System.Windows.Forms

Public Class ClosingAdjNomYrEnd
    Inherits System.Windows.Forms.UserControl

#Region " Public Enums "
    ''' <summary>
    ''' The adjustment kind decides two things: which nominal accounts the dropdown offers (see
    ''' GetNominalListSelection) and the sign stored for an entered amount (see UpdateAmountColumn).
    ''' </summary>
    Public Enum AdjustType
        ClosingStocks = 1
        ConsumableStocks = 2
        WorkInProgress = 3
        AccruedExpenses = 4
        PrepaidExpenses = 5
        DeferredIncome = 6
    End Enum

#End Region

#Region " Private Members "
    Private m_JournalList As BRAROZO.SME.Ledger.cJournalList
    Private m_sConnectionString As String
    ''' <summary>
    ''' Filled from the current nominal-ledger period when ConnectionString is set, then stamped on
    ''' every default line; it stays 0 until then.
    ''' </summary>
    Private m_PeriodID As Integer
    ''' <summary>
    ''' The positive section ends in a space and the negative section ends in a minus, so the digits
    ''' line up. For example, 1234.5 shows as "1,234.50 " and -1234.5 shows as "1,234.50-".
    ''' </summary>
    Private Const VALUE_FORMAT As String = "#,##0.00 ;#,##0.00-"
    Private Const COL_NOM_ACCOUNT As String = "NOMINAL ACCOUNT"
    Private Const COL_NOM_CODE As String = "NOMINAL CODE"
    Private Const COL_NOM_DESC As String = "NOMINAL DESCRIPTION"
    Private Const COL_AMOUNT As String = "AMOUNT"
    Private m_appIfin As Brarozo.SME.Financials.BusinessLogic.appEngine
    Private m_oForms As Brarozo.SME.Financials.Win.WinManager.finWindowsManager
    Private m_Funcs As New Brarozo.SME.Functions.Functions
    Private WithEvents m_Events As New Events
    Private m_AdjustmentType As AdjustType
#End Region

#Region " Class Constants "
    ' Constants to refer to the grid columns
    Const KEY_VATCODE As String = "TAXCODE"
    ''' <summary>
    ''' Keys are upper case because every comparison against them upper-cases the grid column key
    ''' first.
    ''' </summary>
    Const KEY_NARRATIVE As String = "JE_NARRATIVE"
    Const KEY_NOMCODE As String = "NOMCODE"
    Const KEY_NOMDESC As String = "NOMDESC"
    Const KEY_TRANSDATE As String = "TRANSDATE"
    Const KEY_REF As String = "USERREFERENCE"
    Const KEY_DEBIT As String = "DEBITS"
    Const KEY_CREDIT As String = "CREDITS"
    Const KEY_BASEAMOUNT As String = "BASEAMOUNT"
    Const KEY_BASEVATAMOUNT As String = "BASEVATAMOUNT"
    Const KEY_VAT_TYPE As String = "VAT_TYPE"
#End Region

    ''' <summary>
    ''' The type is stored before InitializeComponent and before any ConnectionString assignment,
    ''' because the dropdown filter is computed from it during that assignment. The shared event
    ''' handler added here must be removed in the Disposed handler; otherwise the static event keeps
    ''' a reference to this control.
    ''' </summary>
    Public Sub New(ByVal AdjustmentType As AdjustType)
        MyBase.New()
        m_AdjustmentType = AdjustmentType
        InitializeComponent()
        'Subscribe to the Events
        AddHandler Brarozo.SME.Financials.Win.Events.Events.OnNomAccountSelectedEvent, AddressOf Me.NomAccountSelectedHandler
    End Sub

    Public Property AdjustmentType() As AdjustType
        Get
            Return m_AdjustmentType
        End Get
        Set(ByVal Value As AdjustType)
            m_AdjustmentType = Value
        End Set
    End Property

    Public Property WindowsManager() As Brarozo.SME.Financials.Win.WinManager.finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As Brarozo.SME.Financials.Win.WinManager.finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    Public Property AdjJournalList() As BRAROZO.SME.Ledger.cJournalList
        Get
            Return m_JournalList
        End Get
        Set(ByVal Value As BRAROZO.SME.Ledger.cJournalList)
            m_JournalList = Value
        End Set
    End Property

    Public Property ConnectionString() As String
        Get
            Return m_sConnectionString
        End Get
        Set(ByVal Value As String)
            m_sConnectionString = Value
            ' A Nothing value is stored but skips all set-up, so the grid stays unbound and the
            ' list is not replaced.
            If m_sConnectionString Is Nothing Then Exit Property

            'Instantiate the Journal List
            m_JournalList = New BRAROZO.SME.Ledger.cJournalList

            'Set the Grid's DataSource Property to the Journal List
            grdClosingAdj.DataSource = m_JournalList

            'Set Up the NominalDropdownList
            NomCodeDropDown1 = New Brarozo.SME.Ledger.UI.Win.NomCodeDropDown(ConnectionString, GetNominalListSelection)

            'Set up the Grid Properties so that the Amount column is displayed ok
            ConfigureJournalEntryGrid()
            ' ConfigureJournalEntryGrid runs after NomCodeDropDown1 is created, because it
            ' attaches that dropdown's list to the nominal-code column.
            setupGridStyles()
            setupGridColumns()
            'Get the CURRENT Period ID
            Dim pPeriod As New cPeriod(m_sConnectionString)
            ' The period ID must be read before AddDefaultJELine, which copies m_PeriodID into the
            ' new journal item; AddDefaultJELine also reads m_appIfin, so setAppEngine must
            ' already be set.
            m_PeriodID = pPeriod.GetCurrentPeriodID(BRAROZO.SME.PeriodEndLedger.NominalLedger)

            'Add a Default Row on the Grid
            AddDefaultJELine()
        End Set
    End Property

    Public Property setAppEngine() As Brarozo.SME.Financials.BusinessLogic.appEngine
        Get
            Return m_appIfin
        End Get
        Set(ByVal Value As Brarozo.SME.Financials.BusinessLogic.appEngine)
            m_appIfin = Value
        End Set
    End Property

    Private Sub ClosingAdjNomYrEnd_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(grdClosingAdj)
    End Sub


    ''' <summary>
    ''' Maps each of the six adjustment kinds to its matching nominal list filter. A value outside
    ''' the enum matches no case, so the function returns the default (zero) value of
    ''' NominalListSelection.
    ''' </summary>
    Private Function GetNominalListSelection() As Ledger.UI.Win.NomCodeDropDown.NominalListSelection
        Select Case AdjustmentType
            Case Is = AdjustType.AccruedExpenses
                Return Ledger.UI.Win.NomCodeDropDown.NominalListSelection.ClosingAdjustments_AccruedExpenses

            Case Is = AdjustType.ClosingStocks
                Return Ledger.UI.Win.NomCodeDropDown.NominalListSelection.ClosingAdjustments_ClosingStock

            Case Is = AdjustType.ConsumableStocks
                Return Ledger.UI.Win.NomCodeDropDown.NominalListSelection.ClosingAdjustments_ConsumableStock

            Case Is = AdjustType.DeferredIncome
                Return Ledger.UI.Win.NomCodeDropDown.NominalListSelection.ClosingAdjustments_DeferredIncome

            Case Is = AdjustType.PrepaidExpenses
                Return Ledger.UI.Win.NomCodeDropDown.NominalListSelection.ClosingAdjustments_PrePaidExpenses

            Case Is = AdjustType.WorkInProgress
                Return Ledger.UI.Win.NomCodeDropDown.NominalListSelection.ClosingAdjustments_WorkInProgress

        End Select

    End Function

    Private Sub setupGridStyles()

        ' Any earlier appearances are cleared before the border and back colours are applied. The
        ' BeginUpdate/EndUpdate pair stops the grid from repainting between the individual
        ' property changes.
        If grdClosingAdj.DisplayLayout.Appearances.Count > 0 Then
            'empty old styles from the collection
            grdClosingAdj.DisplayLayout.Appearances.Clear()
        End If
        'should prevent both flickering and performance loss
        grdClosingAdj.BeginUpdate()

        grdClosingAdj.DisplayLayout.Override.CellAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
        grdClosingAdj.DisplayLayout.Override.RowAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
        grdClosingAdj.DisplayLayout.Appearance.BackColor = System.Drawing.SystemColors.Window

        grdClosingAdj.EndUpdate()

    End Sub

    Private Sub setupGridColumns()


    End Sub


    '**************************************  EVENT HANDLERS **************************************

    Protected Sub NomAccountSelectedHandler()

        Dim oli As Brarozo.SME.Ledger.cLedgerItem
        ' The account created here is replaced at once by the one the dropdown currently holds.
        Dim oNomAcc As New Brarozo.SME.Codes.cNominalAccount(Me.ConnectionString)
        oNomAcc = Me.NomCodeDropDown1.setNomAccount

        ' instantiate Ledger Items
        oli = New Brarozo.SME.Ledger.cLedgerItem()


        ' 1. If the grid is active and if the Nominal Account is selected 
        ' then the J.Item.NominalAccount property is updated
        If Not grdClosingAdj.ActiveRow Is Nothing Then
            ' An AccountID of 0 is treated as no selection, and the active row is then left
            ' unchanged. The item is written back through the list indexer so that the list sees
            ' the change for that row.
            If oNomAcc.AccountID <> 0 Then
                oli = m_JournalList(grdClosingAdj.ActiveRow.Index)
                oli.NominalAccount = oNomAcc
                m_JournalList(grdClosingAdj.ActiveRow.Index) = oli
            End If

        End If

    End Sub

    ''' <summary>
    ''' The list is cleared and then given one fresh default line, so the grid always has a row to
    ''' type into.
    ''' </summary>
    Public Sub ClearJournals()
        AdjJournalList.Clear()
        AddDefaultJELine()
    End Sub

    '*********************************************************************************************
    ' A nom code has been changed
    ' so get the new nom account object and update the journal list with it
    Private Sub UpdateNomCodeColumn(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)
        ' Looks up the account by the code typed in the cell and puts it into the journal item at
        ' the same index. This relies on grid row index and list index staying in step.
        Dim oli As New Brarozo.SME.Ledger.cLedgerItem()
        oli = m_JournalList(e.Cell.Row.Index)

        oli.NominalAccount = m_appIfin.GetNominalAccount(e.Cell.Value)

        m_JournalList(e.Cell.Row.Index) = oli


    End Sub

    '*********************************************************************************************
    ' An amount column value (Debit or Credit) has been updated in the grid
    ' Like the Invoice the signs have to be reversed beacuse of the grid formatting 
    Private Sub UpdateAmountColumn(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)
        ' Runs after a committed amount edit.
        Dim oli As New Brarozo.SME.Ledger.cLedgerItem()
        oli = m_JournalList(e.Cell.Row.Index)

        'The Amounts have to be the opposite sign
        If Me.AdjustmentType = AdjustType.ConsumableStocks Or Me.AdjustmentType = AdjustType.PrepaidExpenses Then
            ' ConsumableStocks and PrepaidExpenses keep the typed sign; every other kind stores it
            ' negated. For example, typing 100 on an AccruedExpenses row stores BaseAmount -100,
            ' while typing 100 on a PrepaidExpenses row stores 100. InitializeRow shows Math.Abs
            ' of the value, so both display as 100.00.
            oli.BaseAmount = CDbl(e.Cell.Value)
        Else
            oli.BaseAmount = -CDbl(e.Cell.Value)
        End If
        ' After the item is written back, the footer sum over the amount column is refreshed so
        ' the total matches the new value.
        m_JournalList(e.Cell.Row.Index) = oli

        ' Finally refresh the Debit Total Summary..
        grdClosingAdj.DisplayLayout.Bands(0).Summaries(KEY_DEBIT).Refresh()
    End Sub

    ' This is just for the EU case where we can load prev Journals
    Private Sub populateJournalList()

    End Sub

    ''' <summary>
    ''' Hides every band column except the three whose upper-cased keys are nominal code, nominal
    ''' description and the amount column (keyed DEBITS). It then sets their captions, alignment,
    ''' widths and order, and adds a Sum summary on the amount column.
    ''' </summary>
    Private Sub ConfigureJournalEntryGrid()

        Dim i As Integer
        Dim iNumColumns As Integer
        Dim sColumnKey As String
        grdClosingAdj.DisplayLayout.AutoFitColumns = True

        With grdClosingAdj.DisplayLayout.Bands(0)
            iNumColumns = .Columns.Count
            For i = 0 To iNumColumns - 1
                sColumnKey = .Columns(i).Key.ToUpper
                Select Case sColumnKey
                    Case KEY_NOMCODE, KEY_NOMDESC, KEY_DEBIT
                        'visible columns
                        .Columns(i).Hidden = False
                    Case Else
                        .Columns(i).Hidden = True
                End Select
            Next

            'Set up the Analysis Code column
            .Columns(KEY_NOMCODE).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate
            ' DropDownValidate ties the cell to the nominal dropdown list; a code that fails
            ' validation raises the grid Error event handled below.
            .Columns(KEY_NOMCODE).ValueList = NomCodeDropDown1.ultraDropNom
            .Columns(KEY_NOMCODE).Header.Caption = "N/C"
            .Columns(KEY_NOMDESC).Header.Caption = "Nominal Account"


            .Columns(KEY_DEBIT).Header.Caption = "Amount"

            ' Format the Amount columns
            .Columns(KEY_DEBIT).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Columns(KEY_DEBIT).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Columns(KEY_DEBIT).Format = VALUE_FORMAT


            ' Column Widths
            .Columns(KEY_NOMCODE).Width = 62
            .Columns(KEY_NOMDESC).Width = 200
            .Columns(KEY_DEBIT).Width = 120


            .Columns(KEY_NOMCODE).Header.VisiblePosition = 0
            .Columns(KEY_NOMDESC).Header.VisiblePosition = 1
            .Columns(KEY_DEBIT).Header.VisiblePosition = 2

            ' The description is filled only from the list (in InitializeRow), so its cells cannot
            ' be activated. Keeping ForeColorDisabled as WindowText stops the disabled text from
            ' looking greyed.
            .Columns(KEY_NOMDESC).CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
            .Columns(KEY_NOMDESC).CellAppearance.ForeColorDisabled = System.Drawing.SystemColors.WindowText

            ' The summary is keyed by the column key, which lets UpdateAmountColumn refresh it by
            ' the same key.
            .Summaries.Add(KEY_DEBIT, Infragistics.Win.UltraWinGrid.SummaryType.Sum, .Columns(KEY_DEBIT))
            .Summaries(KEY_DEBIT).Appearance.BackColor = System.Drawing.SystemColors.Window
            .Summaries(KEY_DEBIT).Appearance.BorderColor = System.Drawing.SystemColors.ControlLight
            .SummaryFooterCaption = ""
            .Summaries(KEY_DEBIT).Appearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Summaries(KEY_DEBIT).DisplayFormat = "{0:###,###0.00}"
        End With

        grdClosingAdj.DisplayLayout.Bands(0).Override.SummaryFooterCaptionVisible = Infragistics.Win.DefaultableBoolean.False
        grdClosingAdj.DisplayLayout.Override.BorderStyleSummaryFooter = Infragistics.Win.UIElementBorderStyle.Solid
        grdClosingAdj.DisplayLayout.Override.SummaryFooterAppearance.BackColor = System.Drawing.SystemColors.Window
        grdClosingAdj.DisplayLayout.Override.SummaryFooterAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
        grdClosingAdj.DisplayLayout.Override.RowAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
        grdClosingAdj.DisplayLayout.Bands(0).Override.CellAppearance.BorderColor = System.Drawing.SystemColors.ControlLight


    End Sub

    ' Adds the standard default journal entry line to the grid
    Private Sub AddDefaultJELine()

        ' Builds a line with the engine's run date, fixed ledger and batch references, a
        ' conversion rate of 1, the currency found for "GBP", and the current period ID, then adds
        ' it to the bound list.
        Dim objJournalItem As New Brarozo.SME.Ledger.cJournalItem()
        objJournalItem.TransDate = m_appIfin.RunDate
        objJournalItem.LedgerRef = "APA"
        objJournalItem.BatchRef = "J?"
        objJournalItem.ConversionRate = 1.0

        objJournalItem.CurrencyCode = m_appIfin.GetCurrencyCode("GBP")
        objJournalItem.TransactionType = BRAROZO.SME.TransactionType.APAdjustment
        objJournalItem.PeriodID = m_PeriodID

        ' Add To the List - This should refresh automatically the grid
        m_JournalList.Add(objJournalItem)
        ' ... and refresh the grid with the new data
        grdClosingAdj.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.ReloadData)

    End Sub


#Region "Grid Events"

    ''' <summary>
    ''' Appends three unbound columns at the end of band 0: two string columns for the nominal code
    ''' and description, and a Double column for the amount. ConfigureJournalEntryGrid then hides
    ''' everything else.
    ''' </summary>
    Private Sub grdClosingAdj_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdClosingAdj.InitializeLayout
        Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid

        grid = CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid)
        With e.Layout
            With grid.DisplayLayout.Bands(0)
                .Columns.Insert(.Columns.Count, KEY_NOMCODE)
                .Columns(KEY_NOMCODE).DataType = GetType(String)

                .Columns.Insert(.Columns.Count, KEY_NOMDESC)
                .Columns(KEY_NOMDESC).DataType = GetType(String)

                .Columns.Insert(.Columns.Count, KEY_DEBIT)
                .Columns(KEY_DEBIT).DataType = GetType(Double)
            End With
        End With

    End Sub

    ''' <summary>
    ''' Arrow keys move between cells and re-enter edit mode, so typing can continue after each
    ''' move. Enter and Tab move forward, or start a new line when pressed in the last column.
    ''' </summary>
    Private Sub grdClosingAdj_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdClosingAdj.KeyDown
        Dim Grid As Infragistics.Win.UltraWinGrid.UltraGrid
        Dim sColumnKey As String
        Grid = CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid)
        If Not Grid.ActiveCell Is Nothing Then
            sColumnKey = UCase(Grid.ActiveCell.Column.Key)
            Select Case e.KeyValue
                Case Keys.Up
                    ' While a dropdown is open, Up and Down are left to the dropdown for moving
                    ' through its items.
                    If Not Grid.ActiveCell.DroppedDown Then
                        Grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                        Grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.AboveCell, False, False)
                        e.Handled = True
                        Grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                    End If
                Case Keys.Down
                    If Not Grid.ActiveCell.DroppedDown Then
                        Grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                        Grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.BelowCell, False, False)
                        e.Handled = True
                        Grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                    End If
                Case Keys.Right
                    Grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                    Grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.NextCellByTab, False, False)
                    e.Handled = True
                    Grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)

                Case Keys.Enter, Keys.Tab
                    ' The amount column is the last visible column, so every other column just
                    ' moves to the next cell (or the previous one when Shift is held).
                    If sColumnKey <> KEY_DEBIT Then ' Not last column move to next
                        EnterOrTabKeyDown(e, Grid, False)
                    Else    ' Else last column: move to the first cell of the next row
                        If Not Grid.ActiveRow Is Nothing Then
                            ' Leaving edit mode first commits the cell, which fires
                            ' AfterCellUpdate and stores the amount before the row changes.
                            grdClosingAdj.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)
                            ' If Last Row, add another default new row
                            If Grid.ActiveRow.Index = m_JournalList.Count - 1 Then
                                AddDefaultJELine()
                            End If
                            grdClosingAdj.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.BelowCell)
                            grdClosingAdj.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.FirstCellInRow)
                            e.Handled = True
                            grdClosingAdj.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
                        End If
                    End If

                Case Keys.Left
                    Grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                    Grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.PrevCellByTab, False, False)
                    e.Handled = True
                    Grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Exits edit mode, moves one cell forward (or back when Shift is held or bForceShiftPress is
    ''' True), marks the key as handled, and re-enters edit mode.
    ''' </summary>
    Private Sub EnterOrTabKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs, _
                                ByVal Grid As Infragistics.Win.UltraWinGrid.UltraGrid, _
                                ByVal bForceShiftPress As Boolean)
        'Move to the next cell, or to the previous one when Shift is held
        Grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
        If e.Shift = True Or bForceShiftPress Then
            Grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.PrevCellByTab, False, False)
        Else
            Grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.NextCellByTab, False, False)
        End If
        e.Handled = True
        Grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
    End Sub

    ''' <summary>
    ''' Routes a committed cell to the method that copies it into the journal list: the nominal code
    ''' gives a new account, and the amount columns give a signed BaseAmount.
    ''' </summary>
    Private Sub grdClosingAdj_AfterCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdClosingAdj.AfterCellUpdate
        Dim sColumnKey As String
        sColumnKey = e.Cell.Column.Key.ToUpper
        Select Case sColumnKey
            Case KEY_NOMCODE
                UpdateNomCodeColumn(e)
            Case KEY_DEBIT, KEY_CREDIT
                UpdateAmountColumn(e)
        End Select

    End Sub

    Private Sub grdClosingAdj_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdClosingAdj.InitializeRow

        Dim oNarrative As New Brarozo.SME.cNarrative
        Dim grd As Infragistics.Win.UltraWinGrid.UltraGrid
        Dim cellText As String

        grd = CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid)

        ' Update events are paused while the cells are filled from the list. Otherwise writing the
        ' displayed absolute amount would run UpdateAmountColumn and re-sign BaseAmount; for
        ' example, a stored -100 would be written back as -100 or +100 depending on the adjustment
        ' type, not kept as it was.
        grd.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.BeforeCellUpdate, False)
        grd.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.AfterCellUpdate, False)
        ' Each row reads its item from the grid's DataSource at the row's index, so the cells show
        ' the list's current account code, description and absolute amount.
        cellText = CType(grd.DataSource, Brarozo.SME.Ledger.cJournalList)(e.Row.Index).NominalAccount.AnalysisCode
        e.Row.Cells(KEY_NOMCODE).Value = cellText

        cellText = CType(grd.DataSource, Brarozo.SME.Ledger.cJournalList)(e.Row.Index).NominalAccount.Description
        e.Row.Cells(KEY_NOMDESC).Value = cellText

        cellText = Format(Math.Abs(CType(grd.DataSource, Brarozo.SME.Ledger.cJournalList)(e.Row.Index).BaseAmount), VALUE_FORMAT)
        e.Row.Cells(KEY_DEBIT).Value = cellText


        grd.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.BeforeCellUpdate, True)
        grd.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.AfterCellUpdate, True)


    End Sub

    Private Sub ClosingAdjNomYrEnd_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Unhooking the shared event stops the disposed control from receiving selections and lets
        ' it be collected; the dropdown created in ConnectionString is disposed here as well.
        RemoveHandler Brarozo.SME.Financials.Win.Events.Events.OnNomAccountSelectedEvent, AddressOf Me.NomAccountSelectedHandler
        If Not NomCodeDropDown1 Is Nothing Then NomCodeDropDown1.Dispose()
    End Sub

    Private Sub grdClosingAdj_Error(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ErrorEventArgs) Handles grdClosingAdj.Error
        ' if it is the first time then the error message is Firing
        ' and then the grid's UpdateCell method is being Fired which is causing a severe error 
        ' Thursday, 24 November 2005 15:00

        Static bErrorOccured As Boolean

        ' The static flag alternates between calls. The first error shows a message, with custom
        ' text when it is in the nominal-code column, and sets the flag. The next error is
        ' cancelled silently and clears the flag, so a third error shows a message again.
        If Not bErrorOccured Then
            ' This will only be true for the first time
            If e.DataErrorInfo.Cell.Column.Key = KEY_NOMCODE Then
                e.ErrorText = "Invalid Nominal Code. Please Re-enter."
            End If
            bErrorOccured = True
        Else
            e.Cancel = True
            bErrorOccured = False
        End If

    End Sub

    Private Sub grdClosingAdj_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles grdClosingAdj.KeyPress

        ' sender is used late-bound; nothing is checked when no cell is active.
        If sender.ActiveCell Is Nothing Then Exit Sub

        ' Each column gets its own character filter from m_Funcs, and the validator's result
        ' becomes e.Handled, so a True result swallows the key. Columns not named here accept any
        ' key.
        Select Case UCase(sender.ActiveCell.Column.Key)
            Case KEY_NOMCODE
                e.Handled = m_Funcs.ValidateNominalCodeInputChar(e.KeyChar)
            Case Else
                Select Case UCase(sender.ActiveCell.Column.Key)
                    Case KEY_VATCODE
                        e.Handled = m_Funcs.ValidateVATCodeInputChar(e.KeyChar)
                    Case Else
                        Select Case UCase(sender.ActiveCell.Column.Key)
                            Case KEY_DEBIT   ' If it is the Amount column the validate the numer key pressesd
                                e.Handled = m_Funcs.ValidateNumericInputChar(e.KeyChar, False)
                            Case Else
                                Select Case UCase(sender.ActiveCell.Column.Key)
                                    Case KEY_CREDIT  ' If it is the Amount column the validate the numer key pressesd
                                        e.Handled = m_Funcs.ValidateNumericInputChar(e.KeyChar, False)
                                End Select
                        End Select
                End Select
        End Select
    End Sub

    Private Sub grdClosingAdj_BeforeCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeCellUpdateEventArgs) Handles grdClosingAdj.BeforeCellUpdate

    End Sub

    Private Sub grdClosingAdj_BeforeEnterEditMode(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles grdClosingAdj.BeforeEnterEditMode
        ' Editing any column other than the nominal code is refused while the row's code cell is
        ' empty. The user is shown a message and the focus is sent back to the first cell of the
        ' row.
        If sender.ActiveCell.Column.Key <> KEY_NOMCODE Then   'Analysis Code
            If grdClosingAdj.Rows(sender.DisplayLayout.ActiveRow.Index).Cells(KEY_NOMCODE).Value = "" Then
                e.Cancel = True
                MsgBox("You must enter a nominal code.", , "Closing Adjustments")
                sender.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.FirstCellInRow)
            End If
        End If
    End Sub

    Private Sub grdClosingAdj_AfterRowsDeleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdClosingAdj.AfterRowsDeleted
        ' When the last row is deleted a default line is added, so the grid never stays empty; the
        ' rows are then reloaded so InitializeRow refills the unbound cells.
        If m_JournalList.Count = 0 Then
            AddDefaultJELine()
        End If
        grdClosingAdj.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.ReloadData)
    End Sub

#End Region

End Class
