' A user control that lists nominal ledger accounts in a grid bound to a cLedger collection and
' lets the user filter, pick and open accounts. Setting setAppEngine loads the ledger, binds the
' grid and arranges the columns. InitializeLayout adds unbound display columns, and InitializeRow
' fills them from each ledger item. The radio buttons apply column filters. Clicks and row
' activation raise events on the shared m_Events object, carrying the account ID. The control also
' subscribes to shared list-refresh and form-activate events, which repopulate the list and
' rebuild the host toolbar.
Option Strict Off
Option Explicit On
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles

Partial Public Class nominalLedger
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Engine supplying the connection string, the nominal code lookups and the per-account details
    ''' read in InitializeRow; many members assume it has been set.
    ''' </summary>
    Private appBookkeeping As appEngine
    Private connectionString As String
    ''' <summary>
    ''' The grid's data source; a grid row's ListIndex is used as the position of its item in this
    ''' collection.
    ''' </summary>
    Private nomLedger As New cLedger
    ''' <summary>
    ''' Layout mode read by setupGridColumns. The value 4 shows Debit and Credit, and 3 shows
    ''' Balance and the Selected checkbox. Any other value hides all four of these columns.
    ''' </summary>
    Private noColsVisible As Integer
    Private m_oForms As finWindowsManager
    ''' <summary>
    ''' Row under the last mouse-up, or the active row captured just before a sort; DoubleClick only
    ''' acts when it is set, and AfterSortChange scrolls back to it.
    ''' </summary>
    Private rowSelected As Infragistics.Win.UltraWinGrid.UltraGridRow
    ''' <summary>
    ''' Set after the first toolbar load so later activations reuse the cached ToolsToInsert and
    ''' NewPopupButtonsToInsert.
    ''' </summary>
    Private localToolbarCreated As Boolean
    Private ToolsToInsert As New Collection
    Private NewPopupButtonsToInsert As New Collection
    ''' <summary>
    ''' Buttons for the context menu; a caller may supply them through setToolsColl before Load,
    ''' otherwise createContextMenu builds them.
    ''' </summary>
    Private toolsColl As Collection
    ''' <summary>
    ''' The key "NominalContext" is the one ShowPopup uses in grdNominal_MouseUp.
    ''' </summary>
    Private mnuPopup As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("NominalContext")
    ''' <summary>
    ''' Set only by rbAll_CheckedChanged when hosted on the report selection form; Load then skips
    ''' building the context menu.
    ''' </summary>
    Private forReport As Boolean
    'Events Objects
    Public Shared WithEvents m_Events As New Events

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' The handlers are added to shared events and removed again in nominalLedger_Disposed, because
    ''' a shared event keeps each subscribed instance alive.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalListViewRefresh, AddressOf refreshList
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf FormActivate

    End Sub

#End Region

#Region " Properties "

    Public Property WindowsManager() As finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    ''' <summary>
    ''' Order matters here: setupGridStyles binds the grid, which runs InitializeLayout and adds the
    ''' unbound columns that setupGridColumns then arranges. setNoCols should already be set,
    ''' because setupGridColumns reads it. Checking rbActive raises its handler, when it was not
    ''' already checked, to apply the activity filter. That handler needs the connectionString set
    ''' just above.
    ''' </summary>
    Public Property setAppEngine() As appEngine
        Get
            Return appBookkeeping
        End Get
        Set(ByVal Value As appEngine)
            appBookkeeping = Value
            If Not appBookkeeping Is Nothing Then
                connectionString = appBookkeeping.ConnectionBroker
                Call setupGridStyles()
                Call setupGridColumns()
                Me.rbActive.Checked = True
            End If
        End Set
    End Property

    Public Property setNoCols() As Integer
        Get

            Return noColsVisible

        End Get
        Set(ByVal Value As Integer)

            noColsVisible = Value

            ' Only changes controls; column visibility is fixed by setupGridColumns from the value
            ' held when setAppEngine ran. Mode 3 turns off CellActivation events and restores the
            ' default click action, so the Selected checkbox can be edited. Other modes select
            ' whole rows on click.
            If noColsVisible <> 3 Then

                rbNonZero.Visible = False
                rbActive.Visible = True
                rbActive.Text = "All Active Accounts"
                pnlSelect.Visible = False
                grdNominal.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect

            Else

                rbActive.Visible = True
                rbNonZero.Visible = True
                rbNonZero.Text = "Accounts with Non-Zero Balance"
                rbActive.Text = "Accounts with Activity"
                pnlSelect.Visible = True
                grdNominal.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.CellActivation, False)
                grdNominal.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Default

            End If
        End Set
    End Property

    Public Property setToolsColl() As Collection
        Get
            Return toolsColl
        End Get
        Set(ByVal Value As Collection)
            toolsColl = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' The help file is looked for beside the executable, and the same topic is set for each
    ''' top-level child control (nested controls are not visited).
    ''' </summary>
    Private Sub Nominallist_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
        Dim ctrl As Control
        For Each ctrl In Me.Controls
            HelpProvider1.SetHelpKeyword(ctrl, "nominal_ledger.htm")
            HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.Topic)
        Next ctrl

        If Not forReport Then Call createContextMenu()

    End Sub

    Private Sub nominalLedger_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        'unhook event handlers
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalListViewRefresh, AddressOf refreshList
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf FormActivate
    End Sub

    ''' <summary>
    ''' Only builds the menu when the toolbar manager holds no tools yet, so a second Load does not
    ''' add duplicates. Each button is registered with the manager and then placed on the popup.
    ''' </summary>
    Private Sub createContextMenu()
        Dim i As Integer
        Dim oTool As Infragistics.Win.UltraWinToolbars.ButtonTool
        Dim toolCreator As New BRAROZO.SME.Financials.Win.Tools.Tools(appBookkeeping)

        'make sure that the ultratoolbarsmanager does not already have a context menu assigned
        If nominalToolbarManager.Tools.Count = 0 Then

            'if it does not then add the context menu
            nominalToolbarManager.Tools.Add(mnuPopup)

            'create the toolscollection if needed
            If toolsColl Is Nothing Then
                toolsColl = New Collection
                toolsColl = toolCreator.CreateNominalButtons(True)
            End If

            'now add tools to context menu
            For Each oTool In toolsColl
                nominalToolbarManager.Tools.Add(oTool)
                mnuPopup.Tools.Add(oTool)
            Next oTool
        End If

    End Sub

    ''' <summary>
    ''' Reloads the ledger with the "ALLORDERED" selection and refreshes the nominal code lookups.
    ''' It then rebinds inside BeginUpdate/EndUpdate, so painting is held until the layout is
    ''' rebuilt. Clearing DataSource first makes the grid rebind even though nomLedger is the same
    ''' instance.
    ''' </summary>
    Private Sub setupGridStyles()

        If Me.grdNominal.DisplayLayout.Appearances.Count > 0 Then Me.grdNominal.DisplayLayout.Appearances.Clear()

        nomLedger.Clear()
        nomLedger.Populate(connectionString, "ALLORDERED")

        grdNominal.BeginUpdate()

        'Add Stock grid style
        grdNominal.DisplayLayout.Appearances.Add("GridStyle1")

        grdNominal.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False

        appBookkeeping.LookupCodes.NominalCodes.Populate(connectionString, False) 'fill in codes collection

        'Bind the grid to the ledger collection
        grdNominal.DataSource = Nothing
        grdNominal.DataSource = nomLedger

        grdNominal.EndUpdate()

    End Sub

    ''' <summary>
    ''' Walks band 0 by upper-cased key, so matching ignores case. Every bound property not named
    ''' here is hidden, including CountTrans and BalanceHidden, which stay usable as filter columns.
    ''' Code and Description always take positions 0 and 1. Mode 4 puts Debit at 2 and Credit at 3,
    ''' while mode 3 puts Balance at 2 and Selected at 3.
    ''' </summary>
    Private Sub setupGridColumns()
        Dim c, i As Integer
        Dim strName As String

        With grdNominal.DisplayLayout.Bands(0)

            'hide columns you don't want to see
            i = .Columns.Count
            For c = 0 To i - 1

                strName = UCase(.Columns(c).Key)

                Select Case strName
                    Case "CODE"

                        .Columns(c).Width = 75
                        .Columns(c).Header.VisiblePosition = 0
                        .Columns(c).CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
                        .Columns(c).FieldLen = 7

                    Case "DESCRIPTION"

                        .Columns(c).Width = 160
                        .Columns(c).Header.VisiblePosition = 1
                        .Columns(c).CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
                        .Columns(c).FieldLen = 50

                    Case "CREDIT"

                        If noColsVisible = 4 Then
                            'show these when displaying nominals from gadget and Bookkeeping
                            .Columns(c).Header.VisiblePosition = 3
                            .Columns(c).Width = 100
                            .Columns(c).CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
                            .Columns(c).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                        Else
                            .Columns(c).Hidden = True
                        End If
                    Case "DEBIT"

                        If noColsVisible = 4 Then
                            .Columns(c).Header.VisiblePosition = 2
                            .Columns(c).Width = 100
                            .Columns(c).CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
                            .Columns(c).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                        Else
                            .Columns(c).Hidden = True
                        End If
                    Case "BALANCE"

                        If noColsVisible = 3 Then
                            .Columns(c).Header.VisiblePosition = 2
                            .Columns(c).Width = 100
                            .Columns(c).CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
                            .Columns(c).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                        Else
                            .Columns(c).Hidden = True
                        End If

                    Case "SELECTED"
                        If noColsVisible = 3 Then
                            .Columns(c).Header.VisiblePosition = 3
                            .Columns(c).Width = 75
                        Else
                            .Columns(c).Hidden = True
                        End If
                    Case Else

                        .Columns(c).Hidden = True

                End Select
            Next c
        End With

    End Sub

    ''' <summary>
    ''' Runs for each row on binding and on refresh.
    ''' </summary>
    Private Sub grdNominal_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdNominal.InitializeRow

        Dim dblAmount As Double
        Dim i, accNo As Integer
        ' Stays as this fresh account unless the engine returns one with a non-Nothing
        ' AnalysisCode, so unknown accounts get the fresh object's code and description.
        Dim acc As New cNominalAccount(connectionString)

        Try

            ' Looks up the ledger item by the grid row's list index, which is the item's position
            ' in the cLedger collection whatever the sort order.
            accNo = CType(grdNominal.DataSource, cLedger).Item(e.Row.ListIndex).NominalAccount.AccountID

            ' Account IDs of zero or below leave Code and Description untouched.
            If accNo > 0 Then
                'Then Description and nominal code
                If Not Me.appBookkeeping.GetNominalAccount(accNo) Is Nothing Then
                    If Not Me.appBookkeeping.GetNominalAccount(accNo).AnalysisCode Is Nothing Then
                        acc = Me.appBookkeeping.GetNominalAccount(accNo)
                    End If
                End If
                e.Row.Cells("Code").Value = acc.AnalysisCode
                e.Row.Cells("Description").Value = acc.Description
            End If

            'Set Credit/debit amounts as background color
            dblAmount = CType(grdNominal.DataSource, cLedger).Item(e.Row.ListIndex).BaseAmount
            If dblAmount > 0 Then
                e.Row.Cells("Credit").Value = Format(dblAmount, "#.00").ToString
                e.Row.Cells("Balance").Value = "(" & Format(dblAmount, "#.00").ToString & ")"
                e.Row.Cells("BalanceHidden").Value = Format(dblAmount, "#.00").ToString
                e.Row.Cells("Debit").Value = ""
            ElseIf dblAmount < 0 Then
                e.Row.Cells("Credit").Value = ""
                e.Row.Cells("Debit").Value = Format(dblAmount * -1, "#.00").ToString
                e.Row.Cells("Balance").Value = Format(dblAmount * -1, "#.00").ToString
                e.Row.Cells("BalanceHidden").Value = Format(dblAmount, "#.00").ToString
            Else
                e.Row.Cells("Credit").Value = ""
                e.Row.Cells("Debit").Value = ""
                e.Row.Cells("Balance").Value = "0.00"
                e.Row.Cells("BalanceHidden").Value = "0.00"
            End If

        Catch ex As Exception

            Beep()

        End Try
    End Sub

    ''' <summary>
    ''' The seven columns are appended after the bound ones as unbound columns. Selected is Boolean
    ''' so it renders as a checkbox for report selection.
    ''' </summary>
    Private Sub grdNominal_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdNominal.InitializeLayout

        With e.Layout

            .Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
            .Override.CellAppearance.BorderColor = System.Drawing.SystemColors.Window
            .Override.RowAppearance.BorderColor = System.Drawing.SystemColors.Window
            .Appearance.BackColor = System.Drawing.SystemColors.Window
            .Bands(0).HeaderVisible = False

            With grdNominal.DisplayLayout.Bands(0)

                'add extra columns
                .Columns.Insert(.Columns.Count, "Code")
                .Columns("Code").DataType = GetType(String)

                .Columns.Insert(.Columns.Count, "Description")
                .Columns("Description").DataType = GetType(String)

                .Columns.Insert(.Columns.Count, "Debit")
                .Columns("Debit").DataType = GetType(String)

                .Columns.Insert(.Columns.Count, "Credit")
                .Columns("Credit").DataType = GetType(String)

                .Columns.Insert(.Columns.Count, "Balance")
                .Columns("Balance").DataType = GetType(String)

                .Columns.Insert(.Columns.Count, "BalanceHidden")
                .Columns("BalanceHidden").DataType = GetType(String)

                .Columns.Insert(.Columns.Count, "Selected")
                .Columns("Selected").DataType = GetType(Boolean)

            End With

            .Override.RowFilterMode = Infragistics.Win.UltraWinGrid.RowFilterMode.AllRowsInBand
            .Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
        End With

        grdNominal.DisplayLayout.AutoFitColumns = True
        grdNominal.DisplayLayout.Override.ExpansionIndicator = Infragistics.Win.UltraWinGrid.ShowExpansionIndicator.Never

    End Sub

    ''' <summary>
    ''' With All true, the grid is left unfiltered. Otherwise the activity filter keeps rows whose
    ''' CountTrans is above 0. The non-zero filter drops rows whose BalanceHidden text equals
    ''' "0.00", which relies on InitializeRow writing exactly that text for zero.
    ''' </summary>
    Private Sub AddDefaultRowFilters(ByVal All As Boolean, ByVal withActivity As Boolean)

        Dim columnFilters As Infragistics.Win.UltraWinGrid.ColumnFiltersCollection = grdNominal.DisplayLayout.Bands(0).ColumnFilters

        columnFilters.ClearAllFilters()

        If All <> True Then
            If withActivity = True Then
                columnFilters("CountTrans").FilterConditions.Add(Infragistics.Win.UltraWinGrid.FilterComparisionOperator.GreaterThan, "0")
            Else
                columnFilters("BalanceHidden").FilterConditions.Add(Infragistics.Win.UltraWinGrid.FilterComparisionOperator.NotEquals, "0.00")
            End If
        End If

    End Sub

    ''' <summary>
    ''' RowChanged is raised again before the open event, so listeners hold the clicked account's ID
    ''' when they open it.
    ''' </summary>
    Private Sub grdNominal_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdNominal.DoubleClick

        If Not rowSelected Is Nothing Then
            Call RowChanged()
            m_Events.FireNominalOpenAccount()
        End If

    End Sub

    Private Sub grdNominal_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdNominal.MouseUp

        ' The element under the pointer may belong to a header or empty space, in which case
        ' GetContext gives no row. RowChanged then does nothing because ActiveRow is cleared.
        Dim objElement As Infragistics.Win.UIElement = grdNominal.DisplayLayout.UIElement.ElementFromPoint(New Point(e.X, e.Y))

        If objElement Is Nothing Then

            rowSelected = Nothing

        Else

            rowSelected = CType(objElement.GetContext(GetType(Infragistics.Win.UltraWinGrid.UltraGridRow)), Infragistics.Win.UltraWinGrid.UltraGridRow)
            grdNominal.ActiveRow = rowSelected
            Call RowChanged()

        End If

        ' The popup opens on any right-click, whether or not a row was hit.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            nominalToolbarManager.ShowPopup("NominalContext")
        End If

    End Sub

    ''' <summary>
    ''' Remembers the active row so AfterSortChange can restore it; without a row it falls back to
    ''' the first child row.
    ''' </summary>
    Private Sub grdNominal_BeforeSortChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeSortChangeEventArgs) Handles grdNominal.BeforeSortChange

        rowSelected = grdNominal.ActiveRow

    End Sub

    Private Sub grdNominal_AfterSortChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BandEventArgs) Handles grdNominal.AfterSortChange

        'scroll back to row selected after sort
        If rowSelected Is Nothing Then

            grdNominal.ActiveRow = grdNominal.GetRow(Infragistics.Win.UltraWinGrid.ChildRow.First)

        Else

            grdNominal.ActiveRow = rowSelected
            grdNominal.ActiveRowScrollRegion.ScrollRowIntoView(rowSelected)

        End If

    End Sub

    ''' <summary>
    ''' RefreshFilters makes the grid re-evaluate the new conditions at once.
    ''' </summary>
    Private Sub FilterRows(ByVal All As Boolean, ByVal withActivity As Boolean)

        AddDefaultRowFilters(All, withActivity)

        grdNominal.DisplayLayout.RefreshFilters()

    End Sub

    Private Sub grdNominal_CellChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdNominal.CellChange

        ' Fires for each edit of a Selected checkbox, naming the "Nominal" list to the listener.
        If e.Cell.Column.Key = "Selected" Then
            m_Events.FireReportSelectItemEvent("Nominal")
        End If

    End Sub

    Private Sub grdNominal_AfterRowActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdNominal.AfterRowActivate
        Call RowChanged()
    End Sub

    ''' <summary>
    ''' Called from row activation, mouse-up and double-click, so listeners can receive the same
    ''' account ID more than once per click.
    ''' </summary>
    Private Sub RowChanged()

        'Move to selected account in ledger
        If Not grdNominal.ActiveRow Is Nothing Then
            Dim accNo As Integer
            accNo = CType(grdNominal.DataSource, cLedger).Item(grdNominal.ActiveRow.ListIndex).NominalAccount.AccountID
            m_Events.FireNominalListRowChangeEvent(accNo)
        End If

    End Sub

    Private Sub rbActive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbActive.CheckedChanged
        ' The connectionString check stops filtering before setAppEngine has bound the grid and
        ' created the filter columns.
        If rbActive.Checked = True And Not connectionString Is Nothing Then

            FilterRows(False, True)
        End If
    End Sub

    Private Sub rbAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAll.CheckedChanged
        If rbAll.Checked = True And Not connectionString Is Nothing Then
            ' Requires the control to sit on a form, because ParentForm is dereferenced.
            If Not Me.ParentForm.Name.ToUpper = "REPORTSELECTOPTIONS" Then
                m_Events.FireNominalListViewShowAll()
            Else
                'if the parent form is the report selection form then we want to disable the filters
                'otherwise the selected property cannot be changed
                forReport = True
            End If
            FilterRows(True, False)
        End If
    End Sub

    Private Sub rbNonZero_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbNonZero.CheckedChanged

        ' Unlike the other two handlers this has no connectionString check; the option is only
        ' shown in mode 3.
        If rbNonZero.Checked = True Then
            FilterRows(False, False)
        End If

    End Sub

    Private Sub chkSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged

        Dim currRow As Infragistics.Win.UltraWinGrid.UltraGridRow

        ' Sets the Selected value on each row in the grid's Rows collection, then switches the
        ' print option to all.
        If chkSelectAll.Checked = True Then
            For Each currRow In grdNominal.Rows
                currRow.Cells("Selected").Value = True
            Next
        Else
            For Each currRow In grdNominal.Rows
                currRow.Cells("Selected").Value = False
            Next
        End If

        rbPrintAll.Checked = True
        rbPrintSelected.Checked = False

    End Sub

    ''' <summary>
    ''' Repopulates the ledger, then re-runs InitializeRow on the rows so the computed cells follow
    ''' the new data. After that it reapplies whichever filter the checked option stands for. Under
    ''' All, the show-all event is fired again.
    ''' </summary>
    Protected Sub refreshList()

        nomLedger.Populate(connectionString, "ALLORDERED")

        'only refresh the rows which are visible with the active filters
        grdNominal.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.FireInitializeRow)

        If rbActive.Checked = True And Not connectionString Is Nothing Then
            FilterRows(False, True)
        End If

        If rbAll.Checked = True And Not connectionString Is Nothing Then
            m_Events.FireNominalListViewShowAll()
            FilterRows(True, False)
        End If

        If rbNonZero.Checked = True Then
            FilterRows(False, False)
        End If

    End Sub

    ''' <summary>
    ''' Reacts only when the activated form is this control's own form. The first activation loads
    ''' the nominal toolbar into the shared toolbar and caches the tools to insert. Later
    ''' activations reinsert those cached tools.
    ''' </summary>
    Protected Sub FormActivate(ByVal ActiveForm As System.Windows.Forms.Form)

        Dim oCommonLedgerFuncs As New CommonLedgerFuncs(appBookkeeping)

        If ActiveForm Is Me.ParentForm Then

            If localToolbarCreated Then
                'if this window has already been opened before then
                'just use the same toolbars as before
                oCommonLedgerFuncs.CreateSpecificToolbar(ToolsToInsert, Nothing, NewPopupButtonsToInsert, CommonLedgerFuncs.m_Toolbar, CommonLedgerFuncs.m_ToolbarManager)
            Else
                'otherwise load the toolbar
                oCommonLedgerFuncs.LoadNominalToolbar(CommonLedgerFuncs.m_Toolbar, CommonLedgerFuncs.m_ToolbarManager, CommonLedgerFuncs.FormType.Ledger)
                ToolsToInsert = oCommonLedgerFuncs.collToolsToInsert
                NewPopupButtonsToInsert = oCommonLedgerFuncs.collPopupButtonsToInsert
                localToolbarCreated = True
            End If

        End If

        oCommonLedgerFuncs = Nothing

    End Sub

    Private Sub grdNominal_BeforeRowFilterDropDown(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowFilterDropDownEventArgs) Handles grdNominal.BeforeRowFilterDropDown
        ' Removes the item at index 1 of each filter drop-down, so the list must hold at least two
        ' items.
        e.ValueList.ValueListItems.RemoveAt(1)
    End Sub

    ''' <summary>
    ''' The base call raises Load, so Nominallist_Load runs before the grid style is applied.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        MyBase.OnLoad(e)
        Colors.SetGridStyle(grdNominal)

    End Sub

End Class
