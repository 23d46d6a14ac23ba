' Shows the company's bank accounts and its cash-in-hand nominal accounts in two Infragistics
' grids inside a user control. The host must set AppEngine before the control loads, because the
' Load handler calls InitialiseForm, which reads the cached connection string to fill both grids.
' Double-clicking a row, or the shared OnViewBankAccount event, opens a NominalActivity window
' through the windows manager. The shared OnDeleteBankAccountEvent deletes the selected account,
' and OnGenericFormActivateEvent rebuilds the bank-account toolbar. The constructor subscribes
' these handlers and the Disposed handler unsubscribes them.
Imports Brarozo.SME.Financials.BusinessLogic

Public Class BankAccountActivity
    Inherits System.Windows.Forms.UserControl
    Dim m_oForms As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
    Dim m_AppEngine As appEngine
    Private m_Events As New BRAROZO.SME.Financials.Win.Events.Events
    '\\ This will hold the reference to the previous toolbar and toolbar manager
    '\\ So after the form is deactivated the toolbar can be reset.
    Public Shared WithEvents m_Toolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar
    Public Shared WithEvents m_ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager

    Dim m_PrevToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Dim m_PrevToolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar

    Dim m_MDIParent As Form
    Dim m_connectionstring As String
    ''' <summary>
    ''' Set to True once LoadToolbar has built the button collections, so later activations reuse
    ''' gToolsToInsertColl and gNewPopupButtonsColl instead of creating the buttons again.
    ''' </summary>
    Dim bLocalToolbarCreated As Boolean   '\\ This flag is used to determine whether the local
    '\\ toolbar has been created (use to avoid duplication).

    Dim gToolsToInsertColl As New Collection
    Dim gNewPopupButtonsColl As New Collection

    ''' <summary>
    ''' The three handlers are attached to static events, so the event source keeps a reference to
    ''' this instance until BankAccountActivity_Disposed removes them.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        AddHandler Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf FormActivated
        AddHandler Financials.Win.Events.Events.OnViewBankAccount, AddressOf ShowBankAccount
        AddHandler Financials.Win.Events.Events.OnDeleteBankAccountEvent, AddressOf DeleteBankAccount

    End Sub

    Public Property WindowsManager() As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal value As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager)
            m_oForms = value
        End Set
    End Property

    Public Property AppEngine() As appEngine
        Get
            Return m_AppEngine
        End Get
        Set(ByVal value As appEngine)
            m_AppEngine = value
            If Not m_AppEngine Is Nothing Then
                m_connectionstring = m_AppEngine.ConnectionBroker
            End If
        End Set
    End Property


    Public Property MDIParent() As Form
        Get
            Return m_MDIParent
        End Get
        Set(ByVal value As Form)
            m_MDIParent = value
        End Set
    End Property

    Public Property ToolbarManager() As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
        Get
            ToolbarManager = m_ToolbarManager
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager)
            m_ToolbarManager = Value
        End Set
    End Property

    Public Property Toolbar() As Infragistics.Win.UltraWinToolbars.UltraToolbar
        Get
            Toolbar = m_Toolbar
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinToolbars.UltraToolbar)
            m_Toolbar = Value
        End Set
    End Property

    Public Property PrevToolbarManager() As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
        Get
            PrevToolbarManager = m_PrevToolbarManager
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager)
            m_PrevToolbarManager = Value
        End Set
    End Property

    Public Property PrevToolbar() As Infragistics.Win.UltraWinToolbars.UltraToolbar
        Get
            PrevToolbar = m_PrevToolbar
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinToolbars.UltraToolbar)
            m_PrevToolbar = Value
        End Set
    End Property


    ''' <summary>
    ''' Returns no value and is called only when InitialiseForm runs with doNotConfigureGrid False.
    ''' Any failure, such as a missing column key, is caught and written to the console rather than
    ''' raised to the caller.
    ''' </summary>
    Function ConfigureGrid()
        Try
            grdBankAccountActivity.DisplayLayout.AutoFitColumns = True
            With grdBankAccountActivity.DisplayLayout
                .Override.CellSpacing = 0
                .Override.CellPadding = 0
                .Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
                .Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None
            End With
            Dim bankaccount As New formattedBankAccount(m_connectionstring)

            With grdBankAccountActivity.DisplayLayout.Bands(0)
                Dim key As String
                ' Columns are walked by index. Each column's key decides whether it stays visible,
                ' so only the seven listed fields show and every other property of the bound
                ' object is hidden.
                Dim i As Integer  '\\ Values in the collection are accessed by order not by key

                For i = 0 To .Columns.Count - 1                   '\\ do not have this value (although you may reference them by key or Order in collection).
                    key = .Columns(i).Key
                    Select Case key
                        Case "BankName", "AccountNumber", "CurrentBalanceText", "NominalCode", "RollNumber", "SortCode", "ReconciledBalance"
                            .Columns(i).Hidden = False
                        Case Else
                            .Columns(i).Hidden = True
                    End Select
                    ' Every column, hidden or not, is made read-only. Changes go through the
                    ' activity window opened by a double-click, not through in-grid editing.
                    .Columns(i).CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
                Next
                .Columns("BankName").Header.Caption = "Bank"
                .Columns("AccountNumber").Header.Caption = "Acc. No."
                .Columns("CurrentBalanceText").Header.Caption = "Current Bal."
                .Columns("ReconciledBalance").Header.Caption = "Reconciled Balance"
                .Columns("NominalCode").Header.Caption = "Nom. Acc."
                .Columns("RollNumber").Header.Caption = "Roll No."
                .Columns("SortCode").Header.Caption = "SortCode"

                .Columns("BankName").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
                .Columns("AccountNumber").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
                .Columns("CurrentBalanceText").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
                .Columns("ReconciledBalance").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
                .Columns("NominalCode").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
                .Columns("RollNumber").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
                .Columns("SortCode").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left


                ' The visible positions fix the left-to-right order of the seven shown columns,
                ' whatever order the bound object exposes its properties in.
                .Columns("BankName").Header.VisiblePosition = 0
                .Columns("AccountNumber").Header.VisiblePosition = 1
                .Columns("CurrentBalanceText").Header.VisiblePosition = 2
                .Columns("ReconciledBalance").Header.VisiblePosition = 3
                .Columns("NominalCode").Header.VisiblePosition = 4
                .Columns("RollNumber").Header.VisiblePosition = 5
                .Columns("SortCode").Header.VisiblePosition = 6


                .Columns("BankName").Width = 100
                .Columns("AccountNumber").Width = 100
                .Columns("CurrentBalanceText").Width = 100
                .Columns("ReconciledBalance").Width = 100
                .Columns("NominalCode").Width = 100
                .Columns("RollNumber").Width = 100
                .Columns("SortCode").Width = 100

                ' ReconciledBalance is numeric, so it gets a format here. CurrentBalanceText is
                ' already a formatted string built in InitialiseForm.
                grdBankAccountActivity.DisplayLayout.Bands(0).Columns("ReconciledBalance").Format = "0.00"
            End With

            With grdBankAccountActivity.DisplayLayout
                .Override.CellAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
                .Override.RowAppearance.BorderColor = System.Drawing.SystemColors.Window
                .ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
            End With

        Catch ex As Exception
            Console.WriteLine("Error in grid configuration: Message: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Runs each time the grid binds a data source. It makes a click select the whole row, enables
    ''' per-band filtering, blocks in-grid deletion and hides the expansion indicators.
    ''' </summary>
    Private Sub grdBankAccountActivity_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdBankAccountActivity.InitializeLayout
        Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid)
        With e.Layout
            With grid.DisplayLayout.Bands(0)
            End With
            .Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        End With
        e.Layout.Override.RowFilterMode = Infragistics.Win.UltraWinGrid.RowFilterMode.AllRowsInBand
        e.Layout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True
        e.Layout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
        e.Layout.Override.ExpansionIndicator = Infragistics.Win.UltraWinGrid.ShowExpansionIndicator.Never
        With e.Layout.Bands(0)

            ' These columns are looked up by key without a count check. The layout event is raised
            ' when data is bound, and at that point the band is expected to expose these
            ' properties.
            .Columns("CurrentBalanceText").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Columns("ReconciledBalance").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
        End With
    End Sub

    ''' <summary>
    ''' Styles the cash-in-hand grid. Only AnalysisCode, Description, VATCode and NominalBalance are
    ''' shown, in that order, with semi-transparent cells, rows and headers at alpha level 192.
    ''' </summary>
    Private Sub grdCashInHandActivity_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdCashInHandActivity.InitializeLayout
        Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid)
        With e.Layout
            With grid.DisplayLayout.Bands(0)
            End With
            .Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        End With
        e.Layout.Override.RowFilterMode = Infragistics.Win.UltraWinGrid.RowFilterMode.AllRowsInBand
        e.Layout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True
        e.Layout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
        e.Layout.Override.ExpansionIndicator = Infragistics.Win.UltraWinGrid.ShowExpansionIndicator.Never
        grid = CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid)
        With e.Layout
            With grid.DisplayLayout.Bands(0)
            End With
            .Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        End With

        Dim i As Integer
        Dim key As String
        With grdCashInHandActivity.DisplayLayout
            For i = 0 To .Bands(0).Columns.Count - 1
                key = .Bands(0).Columns(i).Key
                Select Case key
                    Case "AnalysisCode", "Description", "VATCode", "NominalBalance"
                        .Bands(0).Columns(i).Hidden = False
                    Case Else
                        .Bands(0).Columns(i).Hidden = True
                End Select
            Next
        End With

        ' Guards against a band with no columns before the four columns are looked up by key.
        If e.Layout.Bands(0).Columns.Count > 0 Then
            e.Layout.Bands(0).Columns("AnalysisCode").Header.VisiblePosition = 0
            e.Layout.Bands(0).Columns("AnalysisCode").Header.Caption = "Code"
            e.Layout.Bands(0).Columns("Description").Header.VisiblePosition = 1
            e.Layout.Bands(0).Columns("Description").Header.Caption = "Description"
            e.Layout.Bands(0).Columns("VATCode").Header.VisiblePosition = 2
            e.Layout.Bands(0).Columns("VATCode").Header.Caption = "Vat Code"
            e.Layout.Bands(0).Columns("NominalBalance").Header.VisiblePosition = 3
            e.Layout.Bands(0).Columns("NominalBalance").Header.Caption = "Balance"
            ' NominalBalance is a number, so "#0.00" shows, for example, 25 as 25.00 and 0.5 as
            ' 0.50.
            e.Layout.Bands(0).Columns("NominalBalance").Format = "#0.00"
            e.Layout.Bands(0).Columns("NominalBalance").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right

        End If

        With e.Layout.Override
            .CellAppearance.BackColorAlpha = Infragistics.Win.Alpha.Opaque
            .CellAppearance.AlphaLevel = 192
            .HeaderAppearance.AlphaLevel = 192
            .HeaderAppearance.BackColorAlpha = Infragistics.Win.Alpha.Opaque
            .CellSpacing = 0
            .CellPadding = 0
            .RowAppearance.BackColor = Color.Azure
            .CellAppearance.BackColor = Color.White
            .BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
            .BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None
            .RowAppearance.AlphaLevel = 192
            .RowAppearance.BackColorAlpha = Infragistics.Win.Alpha.Opaque
            .CellAppearance.AlphaLevel = 192
            .CellAppearance.BackColorAlpha = Infragistics.Win.Alpha.Opaque
            .ActiveRowAppearance.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel
            .ActiveCellAppearance.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel
        End With


        grdCashInHandActivity.DisplayLayout.AutoFitColumns = True

        e.Layout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
        e.Layout.Override.ExpansionIndicator = Infragistics.Win.UltraWinGrid.ShowExpansionIndicator.Never

    End Sub

    ''' <summary>
    ''' Every top-level control gets the same help keyword and Find navigator, so pressing F1
    ''' anywhere on the control opens the same help topic. Controls nested inside other containers
    ''' are not reached by this loop.
    ''' </summary>
    Private Sub BankAccountActivity_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '\\  Sets the namespace for the helper file
        HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
        '\\  Sets the keywork and navigator to the HTML source
        '\\  file to load.

        Dim ctl As Control

        For Each ctl In Me.Controls
            'Here you can set the helpkeyword to come from a custom tabel (SQL).
            HelpProvider1.SetHelpKeyword(ctl, "bank_activity.htm")
            HelpProvider1.SetHelpNavigator(ctl, HelpNavigator.Find)
        Next

        ' Loads and binds both grids. The AppEngine must already be set at this point, or the data
        ' classes receive no connection string.
        InitialiseForm()

    End Sub

    ''' <summary>
    ''' Rebuilds both grids from the database. Pass doNotConfigureGrid as True to reload the
    ''' existing bank rows without reapplying the column layout in ConfigureGrid.
    ''' </summary>
    Private Sub InitialiseForm(Optional ByVal doNotConfigureGrid As Boolean = False)
        Dim bankaccountlist As New cBankAccountList
        Dim bankaccount As New cBankAccount
        Dim baCollection As New ArrayList
        Dim bobj As Object
        Dim nominalcodes As New BRAROZO.SME.Codes.cNominalList
        Dim nCollection As New ArrayList
        nominalcodes.Populate(m_connectionstring, "F", "E", False) 'all codes with any category inclued. False => exclude inactive values.

        Dim i As Integer = 0
        Dim fnom As formattedNominalAccount
        Dim nbal As Double
        ' Each nominal code is wrapped in a formattedNominalAccount whose NominalBalance is the
        ' sign-flipped account balance. For example, a balance of -25 gives 25, and a balance of
        ' 40 is wrapped in parentheses before conversion.
        While i < nominalcodes.Count
            If Not nominalcodes.Item(i) Is Nothing Then
                Dim nominalcode As BRAROZO.SME.Codes.cNominalAccount
                nominalcode = nominalcodes.Item(i)
                fnom = New formattedNominalAccount
                fnom.NominalAccount = nominalcode
                nbal = fnom.GetAccountBalance()
                If nbal <= 0 Then
                    fnom.NominalBalance = -1 * nbal
                Else
                    fnom.NominalBalance = CDbl("(" & nbal.ToString & ")")
                End If
            End If
            ' fnom is cleared after every add. An entry that is Nothing therefore adds Nothing to
            ' the list rather than a copy of the previous account.
            nCollection.Add(fnom)
            fnom = Nothing
            i += 1
        End While
        ' The cash grid is rebound only when at least one code was found. With none, the grid
        ' keeps whatever it showed before.
        If nCollection.Count > 0 Then
            grdCashInHandActivity.DataSource = nCollection
        End If


        i = 0

        bankaccountlist.Populate(m_connectionstring)
        If bankaccountlist.Count > 0 Then
            While i < bankaccountlist.Count
                bankaccount = bankaccountlist.Item(i)
                ' A display wrapper is built for each bank account and its fields are copied
                ' across. The grid binds to the wrapper's properties, such as NominalCode, which
                ' is taken from the linked nominal account's AnalysisCode and requires that
                ' account to be present.
                Dim fBA As New formattedBankAccount(m_connectionstring)
                fBA.BankAccount = bankaccountlist.Item(i)
                fBA.AccountNumber = bankaccount.AccountNumber
                fBA.CancelDelete = bankaccount.CancelDelete
                fBA.ConnectionBroker = bankaccount.ConnectionBroker
                fBA.ContactID = bankaccount.ContactID
                fBA.CurrentBalance = bankaccount.CurrentBalance
                fBA.HasChanged = bankaccount.HasChanged
                fBA.IsEditing = bankaccount.IsEditing
                fBA.IsNew = bankaccount.IsNew
                fBA.LastChange = bankaccount.LastChange
                fBA.Narrative = bankaccount.Narrative
                fBA.NewRecord = bankaccount.NewRecord
                fBA.NominalAccount = bankaccount.NominalAccount
                fBA.NominalCode = bankaccount.NominalAccount.AnalysisCode
                fBA.Pessimistic = bankaccount.Pessimistic
                fBA.ReconciledBalance = bankaccount.ReconciledBalance
                fBA.RollNumber = bankaccount.RollNumber
                fBA.SortCode = bankaccount.SortCode
                ' Builds the text shown in the Current Bal. column. For example, -123.4 gives
                ' "(123.40)", 50 gives "50.00" and exactly 0 gives an empty string.
                If bankaccount.CurrentBalance < 0 Then
                    fBA.CurrentBalanceText = "(" & Format(bankaccount.CurrentBalance * -1, "#0.00") & ")"
                ElseIf bankaccount.CurrentBalance > 0 Then
                    fBA.CurrentBalanceText = Format(bankaccount.CurrentBalance, "#0.00")
                Else
                    fBA.CurrentBalanceText = ""
                End If
                fBA.FormatMyself()
                baCollection.Add(fBA)
                i += 1
            End While
            ' bobj is only assigned when accounts exist. With none, the grid's DataSource is set
            ' to Nothing, which empties the grid, for example after the last account is deleted.
            bobj = baCollection
        End If
        grdBankAccountActivity.DataSource = bobj
        If Not doNotConfigureGrid Then
            ConfigureGrid()
        Else
            grdBankAccountActivity.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.ReloadData)
        End If

    End Sub

    ''' <summary>
    ''' Runs when OnDeleteBankAccountEvent is raised and acts only when exactly one row is selected
    ''' in the bank grid. The grid itself forbids in-grid deletion, so this is the path used to
    ''' remove an account.
    ''' </summary>
    Private Sub DeleteBankAccount()
        Dim selected As New Infragistics.Win.UltraWinGrid.Selected
        Dim selectedRows As New Infragistics.Win.UltraWinGrid.SelectedRowsCollection
        Dim UltraGridRow As Object

        Dim tempNominalAccount As New BRAROZO.SME.Codes.cNominalAccount(m_connectionstring)


        selected = grdBankAccountActivity.Selected
        selectedRows = selected.Rows

        Dim nominalAccountID As Integer

        '\\ Check that a single row has been selected.
        If selectedRows.Count > 0 Then
            If selectedRows.Count = 1 Then

                UltraGridRow = selectedRows.Item(0)
                If Not UltraGridRow Is Nothing Then
                    If Not UltraGridRow.ListObject Is Nothing Then

                        Dim oContactFuncs As New CommonContactFuncs(m_AppEngine, ParentForm)
                        Dim fBA As New formattedBankAccount(m_connectionstring)
                        Dim oBA As cBankAccount = CType(UltraGridRow.ListObject, cBankAccount)

                        '\\  First check the type of object that has been clicked. (bank account?)
                        If oBA.GetType Is fBA.GetType Then
                            If Not oBA Is Nothing Then
                                If Not oBA.NominalAccount Is Nothing Then
                                    ' This is the nominal account's ID, not the bank account's own ID,
                                    ' and AllowDelete checks activity against it.
                                    nominalAccountID = oBA.NominalAccount.AccountID
                                    '\\ Check that there is no activity on it , otherwise
                                    '\\ dont delete as this cause financial inconsistencies (A bit like shooting yourself in the head)

                                    If oContactFuncs.AllowDelete(nominalAccountID, Nothing) Then
                                        '\\ Unassign the Nominal Account
                                        Dim oNom As BRAROZO.SME.Codes.cNominalAccount = oBA.NominalAccount
                                        ' The nominal account is reloaded before it is marked
                                        ' unassigned and saved. The bank account is deleted only
                                        ' after that, and the grids are then rebuilt with the
                                        ' layout reapplied.
                                        oNom.Refresh()
                                        oNom.Assigned = False
                                        oNom.Save()

                                        oBA.Delete()
                                        InitialiseForm()
                                    Else
                                        MsgBox("Cannot delete bank accounts with activity.", MsgBoxStyle.Exclamation, "Bank Account with Activity")
                                    End If

                                End If
                            End If


                        End If
                        ' The helper is disposed whether or not a deletion happened, but only when
                        ' the selected row had a list object.
                        oContactFuncs.Dispose()
                        oContactFuncs = Nothing

                    End If
                End If
            End If
        End If

    End Sub

    Private Sub grdBankAccountActivity_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdBankAccountActivity.DoubleClick
        ShowBankAccount()
    End Sub

    ''' <summary>
    ''' Shows a wait cursor on the parent form, then opens a NominalActivity window for the selected
    ''' bank row's nominal account. The cursor is reset to the default at the end.
    ''' </summary>
    Private Sub ShowBankAccount()
        Dim selected As New Infragistics.Win.UltraWinGrid.Selected
        Dim selectedRows As New Infragistics.Win.UltraWinGrid.SelectedRowsCollection
        Dim nom As New BRAROZO.SME.Codes.cNominalAccount(m_connectionstring)
        If Not Me.ParentForm Is Nothing Then
            Me.ParentForm.Cursor = Cursors.WaitCursor
        End If


        selected = grdBankAccountActivity.Selected
        selectedRows = selected.Rows

        '\\ Check that a single row has been selected.
        Dim UltraGridRow As Object
        If selectedRows.Count > 0 Then
            If selectedRows.Count = 1 Then


                UltraGridRow = selectedRows.Item(0)
                If Not UltraGridRow Is Nothing Then
                    If Not UltraGridRow.ListObject Is Nothing Then

                        'Handle the Bank-account to be passed
                        Dim nominalAccountID As Integer
                        With Me
                            Dim nominalActivity As New BRAROZO.SME.Ledger.UI.Win.NominalActivity
                            ' The bound wrapper is reached late-bound through Object, so
                            ' NominalAccount and AccountID are resolved at run time. The account
                            ' is then fetched again through the app engine.
                            nominalAccountID = UltraGridRow.ListObject.NominalAccount.AccountID
                            nom = m_AppEngine.GetNominalAccount(nominalAccountID)
                            nominalActivity.setAppEngine = m_AppEngine
                            nominalActivity.setNomAcc = nom
                            nominalActivity.Dock = DockStyle.Fill
                            nominalActivity.WindowsManager = WindowsManager
                            If Not m_oForms Is Nothing Then
                                ' The window key is "B" followed by the nominal account ID. If
                                ' OpenForm returns False, meaning no window with that key could be
                                ' brought up, a new generic window is created.
                                If m_oForms.OpenForm("B" & nom.AccountID.ToString, "", BRAROZO.SME.DuplicateFormTypes.DoNotProcess) = False Then
                                    m_oForms.CreateForm(nominalActivity, "Generic", "Bank Account Activity", Brarozo.SME.Financials.Win.WinManager.GenericForm.genTabs.Introduction, Brarozo.SME.Financials.Win.WinManager.GenericForm.genTabs.Advanced, "NO GUID", BRAROZO.SME.DuplicateFormTypes.DoNotProcess)
                                End If
                            End If
                        End With
                    End If
                End If
            End If
        End If
        If Not Me.ParentForm Is Nothing Then
            Me.ParentForm.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Works like ShowBankAccount for the cash grid. It uses the row's nominal account directly and
    ''' keys the window by the bare account ID, without the "B" prefix, and it does not change the
    ''' cursor.
    ''' </summary>
    Private Sub grdCashInHandActivity_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCashInHandActivity.DoubleClick
        Dim selected As New Infragistics.Win.UltraWinGrid.Selected
        Dim selectedRows As New Infragistics.Win.UltraWinGrid.SelectedRowsCollection

        Dim nom As New BRAROZO.SME.Codes.cNominalAccount(m_connectionstring)

        selected = grdCashInHandActivity.Selected
        selectedRows = selected.Rows

        '\\ Check that a single row has been selected.
        Dim UltraGridRow As Object
        If selectedRows.Count > 0 Then
            If selectedRows.Count = 1 Then


                UltraGridRow = selectedRows.Item(0)
                If Not UltraGridRow Is Nothing Then
                    If Not UltraGridRow.ListObject Is Nothing Then

                        'Handle the Bank-account to be passed
                        Dim obj As Object
                        With Me
                            Dim nominalActivity As New BRAROZO.SME.Ledger.UI.Win.NominalActivity
                            obj = UltraGridRow.Listobject
                            If Not obj Is Nothing Then
                                nom = obj.NominalAccount
                            End If
                            nominalActivity.setAppEngine = m_AppEngine
                            nominalActivity.setNomAcc = nom
                            nominalActivity.Dock = DockStyle.Fill
                            If Not m_oForms Is Nothing Then
                                If m_oForms.OpenForm(nom.AccountID.ToString, "", BRAROZO.SME.DuplicateFormTypes.DoNotProcess) = False Then
                                    m_oForms.CreateForm(nominalActivity, "Generic", "Cash In Hand Activity", Brarozo.SME.Financials.Win.WinManager.GenericForm.genTabs.Introduction, Brarozo.SME.Financials.Win.WinManager.GenericForm.genTabs.Advanced, "NO GUID", BRAROZO.SME.DuplicateFormTypes.DoNotProcess)
                                End If
                            End If
                        End With
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Colours a bank row's text red when its numeric CurrentBalance is below zero, and in the
    ''' normal window text colour otherwise, including at exactly zero.
    ''' </summary>
    Private Sub grdBankAccountActivity_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdBankAccountActivity.InitializeRow
        If e.Row.Cells("CurrentBalance").Value < 0 Then
            e.Row.Appearance.ForeColor = Color.Red
        Else
            e.Row.Appearance.ForeColor = SystemColors.WindowText
        End If
    End Sub

    Private Sub grdCashInHandActivity_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdCashInHandActivity.InitializeRow
    End Sub

    ''' <summary>
    ''' Casts the activated form to GenericForm and reloads the toolbar only when that form is this
    ''' control's parent and a windows manager has been set.
    ''' </summary>
    Private Sub FormActivated(ByVal aform As Form)
        Dim gform As BRAROZO.SME.Financials.Win.WinManager.GenericForm

        '\\ Check that the form is currently active.

        gform = CType(aform, BRAROZO.SME.Financials.Win.WinManager.GenericForm)
        If Not Me.ParentForm Is Nothing Then
            If Not m_oForms Is Nothing Then
                If gform Is Me.ParentForm Then
                    LoadToolbar()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' On the first call, builds the bank-account buttons and orders the popup tools so the
    ''' CustomerCreateBankAccount tool comes first. For example, tools A, CustomerCreateBankAccount,
    ''' B become CustomerCreateBankAccount, A, B. It then hands everything to ToolbarMaster, using
    ''' ToolbarMaster's own shared toolbar and manager rather than this class's.
    ''' </summary>
    Private Function LoadToolbar()
        '\\ This function is used to set the current toolbar id to be
        '\\ the old toolbar id.

        Dim oPopupButtonMasterTool As Infragistics.Win.UltraWinToolbars.ButtonTool
        Dim oCustomer As New cCustomer(m_connectionstring)
        Dim oSupplier As New cSupplier(m_connectionstring)
        Dim oBank As New cBank(m_connectionstring)

        '\\ This will hold a reference to the toolbar to be used for the bank-account activity screen.
        Dim oToolbarMaster As ToolbarMaster
        Dim oTool As New BRAROZO.SME.Financials.Win.Tools.Tools(m_AppEngine)
        Dim oToolsToInsertColl As New Collection
        Dim oNewPopupButtonsColl As New Collection
        oToolbarMaster = New ToolbarMaster(m_AppEngine)

        '\\ get the toolbars.
        If bLocalToolbarCreated = False Then
            '\\ Locat the actual tool
            oToolsToInsertColl = oTool.CreateBankAccountButtons(False, True)
            Dim oPopUpTools As Collection

            oPopUpTools = oTool.GetPopupButtonTools

            ' Finds the CustomerCreateBankAccount tool, which is used as the popup's master tool
            ' and is placed first in the popup list.
            For Each othistool As Infragistics.Win.UltraWinToolbars.ButtonTool In oPopUpTools
                If othistool.Key = BRAROZO.SME.ToolbuttonKey.CustomerCreateBankAccount.ToString Then
                    oPopupButtonMasterTool = othistool
                    Exit For
                End If
            Next

            For Each othistool As Infragistics.Win.UltraWinToolbars.ButtonTool In oPopUpTools
                If othistool.Key = oPopupButtonMasterTool.Key Then
                    oNewPopupButtonsColl.Add(othistool, Nothing, Nothing, Nothing)
                    Exit For
                End If
            Next

            For Each othistool As Infragistics.Win.UltraWinToolbars.ButtonTool In oPopUpTools
                If othistool.Key <> oPopupButtonMasterTool.Key Then
                    oNewPopupButtonsColl.Add(othistool, Nothing, Nothing, Nothing)
                End If
            Next


            '\\ Create a New Toolbar Collection (so these buttons will not appear in other windows)
            gToolsToInsertColl = New Collection
            gNewPopupButtonsColl = New Collection
            gToolsToInsertColl = oToolsToInsertColl
            gNewPopupButtonsColl = oNewPopupButtonsColl
            bLocalToolbarCreated = True
        Else  '\\Set the tocl collection value to use
            oToolsToInsertColl = gToolsToInsertColl
            oNewPopupButtonsColl = gNewPopupButtonsColl
        End If

        '\\ Either use the existing toolbar or create a new one and return it.
        oToolbarMaster.CreateSpecificToolbar(oToolsToInsertColl, oPopupButtonMasterTool, oNewPopupButtonsColl, ToolbarMaster.m_Toolbar, ToolbarMaster.m_ToolbarManager)

        ' The ToolbarMaster is disposed straight after building the toolbar, because the toolbar
        ' it created is held through the shared ToolbarMaster fields.
        oToolbarMaster.Dispose()

    End Function

    ''' <summary>
    ''' Detaches the three static event handlers added in the constructor. Without this, the events
    ''' would keep calling into a disposed control.
    ''' </summary>
    Private Sub BankAccountActivity_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf FormActivated
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnViewBankAccount, AddressOf ShowBankAccount
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnDeleteBankAccountEvent, AddressOf DeleteBankAccount
    End Sub

    ''' <summary>
    ''' Shared by both grids. Before a column's filter list opens, the entry at index 1 is removed
    ''' from it.
    ''' </summary>
    Private Sub grdBankAccountActivity_BeforeRowFilterDropDown(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowFilterDropDownEventArgs) Handles grdBankAccountActivity.BeforeRowFilterDropDown, grdCashInHandActivity.BeforeRowFilterDropDown
        e.ValueList.ValueListItems.RemoveAt(1)
    End Sub

    ''' <summary>
    ''' MyBase.OnLoad raises the Load event first, so the grids are bound and laid out before the
    ''' shared visual style is applied to them.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        '' Pass theme-colour settings to the object.
        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(Me.grdBankAccountActivity)
        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(Me.grdCashInHandActivity)


    End Sub

End Class
