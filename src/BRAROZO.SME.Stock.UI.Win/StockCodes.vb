Imports Infragistics.Win.UltraWinGrid

Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinToolbars
Imports Brarozo.sme.financials.BusinessLogic

Imports BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles


Public Class StockCodes
    Inherits System.Windows.Forms.UserControl

    Private WithEvents m_Events As BRAROZO.SME.Financials.Win.Events.Events = New BRAROZO.SME.Financials.Win.Events.Events

    Dim connectionString As String

    Dim appBookkeeping As BRAROZO.sme.financials.BusinessLogic.appEngine
    Dim listUnits As New BRAROZO.SME.Codes.cStockUnitList
    Dim listBins As New cBinList
    Dim listCategories As New BRAROZO.SME.Codes.cStockCatList

    ''' <summary>
    ''' Starts True and is cleared at the end of New. Each load sets it around its own work so that
    ''' KeyPress does not mark changes meanwhile.
    ''' </summary>
    Dim formLoading As Boolean = True

    ''' <summary>
    ''' KEY_CATCODE and KEY_UNITCODE share the value "CODE"; each is only applied to its own grid.
    ''' </summary>
    Const KEY_CATCODE As String = "CODE"
    Const KEY_UNITCODE As String = "CODE"

    Const KEY_CATDESC As String = "CATEGORY"
    Const KEY_UNITDESC As String = "UNIT"
    Const KEY_BINID As String = "BINID"
    Const KEY_BINDESC As String = "DESCRIPTION"
    Const KEY_WAREHOUSE As String = "WAREHOUSE"

    Dim errorRaised As Boolean

    Private localToolbarCreated As Boolean

    Private ToolsToInsert As New Collection
    Private NewPopupButtonsToInsert As New Collection

    Private m_oForms As BRAROZO.sme.financials.win.winmanager.finWindowsManager

    Private m_oFuncs As New BRAROZO.sme.functions.Functions

    Public errorSaving As Boolean
    Public ChangesMade As Boolean
    Private closeForm As Boolean
    Private disableCells As Boolean

    Private Enum gridType
        Category
        Unit
        Bin
    End Enum

    ''' <summary>
    ''' Subscribes to Shared application events. Each handler added here is removed in
    ''' StockCodes_Disposed. A Shared event holds a reference to this control, so a handler left
    ''' attached would keep the control alive and still call it after disposal.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        ' This call is required by the Win Form Designer.
        InitializeComponent()

        ' Handle Events
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf Me.FormActivate
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockSaveAndCloseEvent, AddressOf Me.SaveAndClose
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockSaveItemEvent, AddressOf Me.SaveCodes
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCloseSavedFormEvent, AddressOf Me.CloseSavedForm
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockAbandonChangesEvent, AddressOf Me.FormClose
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockDeleteRowEvent, AddressOf Me.DeleteItem

        formLoading = False

    End Sub


#Region "Properties"

    ' Set the AppEngine object.
    '   When set, it will fire the LoadForm() function.
    Public Property setAppEngine() As BRAROZO.sme.financials.BusinessLogic.appEngine

        Get
            Return Me.appBookkeeping
        End Get

        Set(ByVal Value As BRAROZO.sme.financials.BusinessLogic.appEngine)


            ' Every non-Nothing engine reloads all three grids using its ConnectionBroker. Setting
            ' Nothing leaves the grids as they are.
            Me.appBookkeeping = Value

            If Not appBookkeeping Is Nothing Then

                connectionString = appBookkeeping.ConnectionBroker
                Me.LoadForm()
            End If
        End Set

    End Property


    ' Property to return the windows manager object.
    Public Property WindowsManager() As BRAROZO.sme.financials.win.winmanager.finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As BRAROZO.sme.financials.win.winmanager.finWindowsManager)
            m_oForms = Value
        End Set
    End Property
#End Region


#Region "Form Load/Dispose Procedures"
    ' =========================================================
    ' Private Sub StockCodes_Load()
    '   Purpose:    Set up the help file and the help topics of the tabs
    '   Inputs:     None.
    '   Output:     None.
    ' 
    ' =========================================================
    Private Sub StockCodes_Load(ByVal sender As Object, _
                                ByVal e As System.EventArgs) Handles Me.Load

        ' Help topics come from bkhelp.chm in the application's startup folder.
        HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
        HelpProvider1.SetHelpKeyword(tabCats, "stock_code_tables_categories.htm")
        HelpProvider1.SetHelpNavigator(tabCats, HelpNavigator.Topic)
        HelpProvider1.SetHelpKeyword(tabBins, "stock_code_tables_bins.htm")
        HelpProvider1.SetHelpNavigator(tabBins, HelpNavigator.Topic)
        HelpProvider1.SetHelpKeyword(tabUnits, "stock_code_tables_units.htm")
        HelpProvider1.SetHelpNavigator(tabUnits, HelpNavigator.Topic)

    End Sub

    ' =========================================================
    ' Private Sub LoadForm()
    '   Purpose:    Call all the functions to load the form.
    '   Inputs:     None.
    '   Output:     None.
    ' 
    ' =========================================================
    Private Sub LoadForm()

        Call loadBinGrid()
        Call loadCategoryGrid()
        Call loadUnitGrid()

        ' Rows(0) always exists because each load appends a blank item after populating its list.
        grdCategory.ActiveCell = grdCategory.Rows(0).Cells(0)
        grdBin.ActiveCell = grdBin.Rows(0).Cells(0)
        grdUnit.ActiveCell = grdUnit.Rows(0).Cells(0)
        ' Setting up the grids does not count as an edit, so the flag starts clear.
        ChangesMade = False


    End Sub


    ' =========================================================
    ' Private Sub StockCodes_Disposed()
    '   Purpose:    Clear object variables memory
    '   Inputs:     None.
    '   Output:     None.
    ' 
    ' =========================================================
    Private Sub StockCodes_Disposed(ByVal sender As Object, _
                                    ByVal e As System.EventArgs) Handles Me.Disposed

        Me.grdCategory.EventManager.SetEnabled(GridEventIds.CellChange, False)
        Me.grdUnit.EventManager.SetEnabled(GridEventIds.CellChange, False)

        grdUnit = Nothing
        grdBin = Nothing
        grdCategory = Nothing

        ' Remove Handle Events
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf Me.FormActivate
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockSaveAndCloseEvent, AddressOf Me.SaveAndClose
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockSaveItemEvent, AddressOf Me.SaveCodes
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnCloseSavedFormEvent, AddressOf Me.CloseSavedForm
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockAbandonChangesEvent, AddressOf Me.FormClose
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockDeleteRowEvent, AddressOf Me.DeleteItem

    End Sub
#End Region

#Region "Grid Load functions"

    ' =========================================================
    ' Private Sub loadBinGrid()
    '   Purpose:    Setup and load the Bin table grid
    '   Inputs:     None.
    '   Output:     None.
    '   Sub routines: setupGridStyles (tblBins)
    '                 setupGridColumns (tblBins)
    ' =========================================================
    Private Sub loadBinGrid()
        Dim newBin As New cBin(connectionString)

        formLoading = True
        Call listBins.Clear()
        listBins.ConnectionBroker = connectionString

        Call listBins.Populate(connectionString)

        ' Add an extra (blank) bin to the grid
        Call listBins.Add(newBin)


        ' Setup grid styles and columns
        Call setupGridStyles(grdBin)
        Call setupGridColumns(grdBin)

        ' Runs after setupGridColumns because the columns only exist once the list is bound. In
        ' read-only mode every column becomes NoEdit.
        If appBookkeeping.CurrentCompany.CurrentMode = EditingMode.ReadOnlyMode Then
            Call DisableGridColumns(grdBin)
        End If
        formLoading = False

    End Sub

    ' =========================================================
    ' Private Sub loadCategoryGrid()
    '   Purpose:    Setup and load the Stock Category table grid
    '   Inputs:     None.
    '   Output:     None.
    '   Sub routines: setupGridStyles (tblStockBins)
    '                 setupGridColumns (tblStockBins)
    ' ======================================================
    Private Sub loadCategoryGrid()

        ' Add one blank row for editing
        Dim newCAT As New BRAROZO.SME.Codes.cStockCategory(connectionString)

        formLoading = True
        Call listCategories.Clear()
        listCategories.ConnectionBroker = connectionString

        Call listCategories.Populate(connectionString)

        Call listCategories.Add(newCAT)

        ' Setup grid styles and columns

        Call setupGridStyles(grdCategory)
        Call setupGridColumns(grdCategory)
        ' Reapplies the sort the user last chose, as recorded by grdCategory_AfterSortChange,
        ' after the grid has been bound again. Skipped until a sort has been recorded.
        If Not grdSortField Is Nothing And grdSortIndicator <> Infragistics.Win.UltraWinGrid.SortIndicator.None Then
            grdCategory.DisplayLayout.Bands(0).Columns(grdSortField).SortIndicator = grdSortIndicator
        End If


        If appBookkeeping.CurrentCompany.CurrentMode = EditingMode.ReadOnlyMode Then
            Call DisableGridColumns(grdCategory)
        End If
        formLoading = False


    End Sub

    ''' <summary>
    ''' The grid is late bound. Every column in the first band is made read-only.
    ''' </summary>
    Public Sub DisableGridColumns(ByVal grid As Object)
        Dim col As UltraGridColumn
        For Each col In grid.DisplayLayout.Bands(0).Columns
            col.CellActivation = Activation.NoEdit
        Next

    End Sub

    ' =========================================================
    ' Private Sub loadUnitGrid()
    '   Purpose:    Setup and load the Stock Unit table grid
    '   Inputs:     None.
    '   Output:     None.
    '   Sub routines: setupGridStyles (tblStockBins)
    '                 setupGridColumns (tblStockBins)
    ' ======================================================
    Private Sub loadUnitGrid()

        formLoading = True
        Call populateUnitList()

        ' Setup grid styles and columns
        Call setupGridStyles(grdUnit)
        Call setupGridColumns(grdUnit)

        If appBookkeeping.CurrentCompany.CurrentMode = EditingMode.ReadOnlyMode Then
            Call DisableGridColumns(grdUnit)
        End If
        formLoading = False

    End Sub

    ' =========================================================
    ' Private Sub populateUnitList()
    '   Purpose:    Populate a temporary list containers
    '   Inputs:     None.
    '   Output:     None.
    '   Populate temporary stockUnit list array
    ' ======================================================
    Private Sub populateUnitList()

        Dim newUnit As New BRAROZO.sme.codes.cStockUnit(connectionString)

        Call listUnits.Clear()
        listUnits.ConnectionBroker = connectionString

        Call listUnits.Populate(connectionString)
        Call listUnits.Add(newUnit)

    End Sub

    ' =========================================================
    ' Private Sub setupGridStyles(ByVal grid As UltraGrid)
    '   Purpose:    Setup standard apperaance for grid
    '   Inputs:     grid - the grid to set style on.
    '   Output:     None.
    ' ======================================================
    Private Sub setupGridStyles(ByVal grid As UltraGrid)

        ' Set the UltraGrid Style
        grid.BeginUpdate()

        With grid.DisplayLayout.Override
            ' Border color
            .CellAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
            ' Row appearance and selected appearance
            .RowAppearance.BorderColor = System.Drawing.SystemColors.ControlLight

        End With

        ' Entire grid appearance
        grid.DisplayLayout.Appearance.BackColor = System.Drawing.SystemColors.Window
        grid.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortSingle

        ' Kept True across the rebind below so that grdCategory_InitializeRow locks the codes of
        ' categories that already exist.
        disableCells = True

        'Set data sources
        Select Case UCase$(grid.Name)
            Case "GRDCATEGORY"
                ' The DataSource is cleared first so that assigning the same list object again
                ' still rebinds the grid.
                grid.DataSource = Nothing
                grid.DataSource = listCategories

            Case "GRDBIN"
                grid.DataSource = Nothing
                grid.DataSource = listBins

            Case "GRDUNIT"
                grid.DataSource = Nothing
                grid.DataSource = listUnits

        End Select

        grid.EndUpdate()
        disableCells = False
    End Sub

    ' =========================================================
    ' Private Sub setupGridColumns(ByVal grid As UltraGrid)
    '   Purpose:    Setup standard apperaance for grids
    '   Inputs:     grid - the grid to set style on.
    '   Output:     None.
    ' ======================================================
    Private Sub setupGridColumns(ByVal grid As UltraGrid)

        ' Set the column captions etc
        Select Case UCase$(grid.Name)

            Case "GRDCATEGORY"
                With grid.DisplayLayout.Bands(0)
                    ' FieldLen caps typed input at 10 characters for a category code and 50 for
                    ' its description.
                    .Columns(KEY_CATCODE).Header.VisiblePosition = 0
                    .Columns(KEY_CATCODE).FieldLen = 10
                    .Columns(KEY_CATDESC).FieldLen = 50
                    .Columns(KEY_CATCODE).Width = 125
                    .Columns(KEY_CATDESC).Width = 550

                End With

            Case "GRDBIN"
                With grid.DisplayLayout.Bands(0)

                    ' Warehouse and bin ID stay bound but hidden. Only the bin name is shown,
                    ' capped at 50 characters.
                    .Columns(KEY_WAREHOUSE).Hidden = True
                    .Columns(KEY_BINID).Hidden = True
                    .Columns(KEY_BINDESC).Header.Caption = "Bin Name"
                    .Columns(KEY_BINDESC).FieldLen = 50
                    .Columns(KEY_BINDESC).Width = 550

                End With

            Case "GRDUNIT"
                With grid.DisplayLayout.Bands(0)
                    ' The unit code is hidden. The unit name is the visible field, capped at 12
                    ' characters, and it is what SaveData checks for duplicates.
                    .Columns(KEY_UNITCODE).Hidden = True
                    .Columns(KEY_UNITDESC).Header.VisiblePosition = 0
                    .Columns(KEY_UNITDESC).FieldLen = 12
                    .Columns(KEY_UNITDESC).Width = 550

                End With

        End Select

    End Sub
#End Region

#Region "Grid Events"
    ' ======================================================
    ' grid Key Press / Down Events
    ' Purpose:  Standard handlers for KeyPress and KeyDown.
    ' ======================================================
    Private Sub grdBin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdBin.KeyDown
        'If the tab key was captured
        If e.KeyValue = Keys.Tab Then
            With grdBin
                'if we are on the last row(Sib) and the BinDesc Cell
                If grdBin.ActiveRow IsNot Nothing And grdBin.ActiveCell IsNot Nothing Then
                    ' A new bin row is added only when Tab is pressed in the name cell of the last
                    ' row and that name is not blank. Categories need a valid row instead, and
                    ' units need neither.
                    If Not (grdBin.ActiveCell.Row.HasNextSibling) And _
                       (UCase$(grdBin.ActiveCell.Column.Key.ToUpper) = KEY_BINDESC) And _
                       grdBin.ActiveRow.Cells.Item(KEY_BINDESC).Text.Trim.Length > 0 Then
                        AddNewBin()
                    End If
                End If
            End With
        End If
    End Sub

    Private Sub grdCategory_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdCategory.KeyDown
        'If the tab key was captured
        If e.KeyValue = Keys.Tab Then
            With grdCategory
                'if we are on the last row(Sib) and the Category Cell
                If (grdCategory.ActiveRow IsNot Nothing) And (grdCategory.ActiveCell IsNot Nothing) Then
                    If UCase(grdCategory.ActiveCell.Column.Key.ToUpper) = KEY_CATDESC _
                    And Not grdCategory.ActiveRow.HasNextSibling Then

                        ' A fully blank last row passes checkRowValid, so a further blank row can
                        ' still be added.
                        If Me.checkRowValid(gridType.Category) Then

                            AddNewCategory()
                        Else
                            ' Swallows the Tab so that focus stays on the incomplete row after
                            ' checkRowValid's message.
                            e.Handled = True
                            errorRaised = True
                        End If
                    End If
                End If

            End With
        End If
    End Sub

    Private Sub grdUnit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdUnit.KeyDown
        'If the tab key was captured
        If e.KeyValue = Keys.Tab Then
            With grdUnit
                'if we are on the last row(Sib) and the Unitid Cell
                If (grdUnit.ActiveRow IsNot Nothing) And (grdUnit.ActiveCell IsNot Nothing) Then
                    If UCase$(grdUnit.ActiveCell.Column.Key.ToUpper) = KEY_UNITDESC _
                    And Not grdUnit.ActiveRow.HasNextSibling Then
                        AddNewUnit()

                    End If
                End If

            End With
        End If
    End Sub
    ''' <summary>
    ''' Within this class, only typed characters set ChangesMade, and not while a grid is loading.
    ''' </summary>
    Private Sub grdBin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles grdBin.KeyPress
        If Not formLoading Then
            ChangesMade = True
        End If
    End Sub

    Private Sub grdCategory_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles grdCategory.KeyPress
        If Not formLoading Then
            ChangesMade = True
        End If
    End Sub

    Private Sub grdUnit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles grdUnit.KeyPress
        If Not formLoading Then
            ChangesMade = True
        End If
    End Sub

    ' ======================================================
    ' grid InitialiseLayout event
    ' Purpose:  Specify columns widths etc.
    ' ======================================================
    Private Sub grdBin_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdBin.InitializeLayout
        ' With AutoFitColumns on, the widths set in setupGridColumns are scaled to fill the grid.
        ' The category code at 125 and description at 550 share the width roughly 19% to 81%.
        grdBin.DisplayLayout.AutoFitColumns = True
    End Sub
    Private Sub grdCategory_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdCategory.InitializeLayout
        grdCategory.DisplayLayout.AutoFitColumns = True
    End Sub

    Private Sub grdUnit_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdUnit.InitializeLayout
        grdUnit.DisplayLayout.AutoFitColumns = True
    End Sub

    ' ======================================================
    ' Grid Delete events
    ' Purpose:  Appropraitely handle the grid row delete operations
    '           i.e. Delete 1 or more records from the list
    ' ======================================================

    Private Sub grdBin_BeforeRowsDeleted(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventArgs) Handles grdBin.BeforeRowsDeleted
        Dim ReturnVal As Integer
        Dim myBin As New cBin(connectionString)
        ReturnVal = MessageBox.Show("Are you sure you wish to delete the selected row(s)?", "Delete Bins", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)

        ' Check if they acutually want to delete
        If ReturnVal = vbYes Then

            ' Dont allow prompt message again
            e.DisplayPromptMsg = False

            ' All three grids are saved, with their validation messages, before any bin is
            ' deleted.
            SaveData(False)

            ' If conditions exist where cannot delete then do not allow
            For Each row As UltraGridRow In e.Rows
                myBin = DirectCast(row.ListObject, cBin)
                ' A bin that still holds stock items is kept and reported, and the other selected
                ' bins are still deleted. The grid carries on with the removal.
                ' grdBin_AfterRowsDeleted then repopulates listBins from the database, so the grid
                ' shows the bins that remain.
                If Not myBin.CheckForStockItemsInBin(connectionString, myBin.binID) Then
                    myBin.Delete()
                Else
                    MsgBox("You cannot delete this bin. It contains stock items. You will need to delete the stock items before being allowed to delete the bin", MsgBoxStyle.Exclamation, "Cannot Delete Bin")
                End If
            Next

            'Recache the stock bins
            appBookkeeping.LookupCodes.Bins.Clear()
            appBookkeeping.LookupCodes.Bins.Populate(connectionString)

        Else
            e.Cancel = True
        End If

    End Sub


    Private Sub grdCategory_BeforeRowsDeleted(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventArgs) Handles grdCategory.BeforeRowsDeleted
        Dim ReturnVal As Integer
        Dim myCategory As New BRAROZO.SME.Codes.cStockCategory(connectionString)
        ReturnVal = MessageBox.Show("Are you sure you wish to delete the selected row(s)?", "Delete Stock Categories", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)

        ' Check if they acutually want to delete
        If ReturnVal = vbYes Then

            ' Dont allow prompt message again
            e.DisplayPromptMsg = False


            For Each row As UltraGridRow In e.Rows
                ' Each row's bound category object is the one deleted.
                myCategory = DirectCast(row.ListObject, BRAROZO.SME.Codes.cStockCategory)
                myCategory.Delete()
            Next


            'Recache the stock categories
            appBookkeeping.LookupCodes.StockCategories.Clear()
            appBookkeeping.LookupCodes.StockCategories.Populate(connectionString)

            ' The cache has just been refilled from the database, which leaves out categories that
            ' are new and still being edited. These are added back so that lookups elsewhere still
            ' see them. e.Rows holds at least one row, and its ParentCollection is every row in
            ' the grid.
            For Each objRow As UltraGridRow In e.Rows(0).ParentCollection
                If DirectCast(objRow.ListObject, BRAROZO.SME.Codes.cStockCategory).IsNew And _
                DirectCast(objRow.ListObject, BRAROZO.SME.Codes.cStockCategory).IsEditing Then

                    myCategory = DirectCast(objRow.ListObject, BRAROZO.SME.Codes.cStockCategory)
                    appBookkeeping.LookupCodes.StockCategories.Add(myCategory)

                End If
            Next


        Else
            e.Cancel = True
        End If


    End Sub

    Private Sub grdUnit_BeforeRowsDeleted(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventArgs) Handles grdUnit.BeforeRowsDeleted
        Dim ReturnVal As Integer
        Dim row As UltraGridRow
        Dim myStockUnit As New BRAROZO.SME.Codes.cStockUnit(connectionString)
        ReturnVal = MessageBox.Show("Are you sure you wish to delete the selected row(s)?", "Delete Stock Units", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)

        ' Check if they acutually want to delete
        If ReturnVal = vbYes Then

            ' Dont allow prompt message again
            e.DisplayPromptMsg = False

            ' Delete if no conditions exist
            For Each row In e.Rows
                myStockUnit = DirectCast(row.ListObject, BRAROZO.SME.Codes.cStockUnit)
                myStockUnit.Delete()
            Next


            'Recache the stock units
            appBookkeeping.LookupCodes.StockUnits.Clear()
            appBookkeeping.LookupCodes.StockUnits.Populate(connectionString)

        Else
            e.Cancel = True
        End If
    End Sub


    ''' <summary>
    ''' Refreshes the shared bin lookup and rebuilds the grid from the database, which also restores
    ''' the blank entry row.
    ''' </summary>
    Private Sub grdBin_AfterRowsDeleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdBin.AfterRowsDeleted
        Call reloadBinLookupList()
        Call loadBinGrid()
    End Sub

    Private Sub grdCategory_AfterRowsDeleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCategory.AfterRowsDeleted

        formLoading = True
        ' Setup grid styles and columns
        Call setupGridStyles(grdCategory)
        Call setupGridColumns(grdCategory)

        If Not grdSortField Is Nothing And grdSortIndicator <> Infragistics.Win.UltraWinGrid.SortIndicator.None Then
            grdCategory.DisplayLayout.Bands(0).Columns(grdSortField).SortIndicator = grdSortIndicator
        End If


        If appBookkeeping.CurrentCompany.CurrentMode = EditingMode.ReadOnlyMode Then
            Call DisableGridColumns(grdCategory)
        End If
        formLoading = False
        ' Writes the remaining categories back, unsaved edits included, before the shared lookup
        ' is refreshed, when they pass the row and duplicate checks that SaveData makes.
        Dim Duplicate As Boolean
        If checkRowValid(gridType.Category) Then
            For Each row As UltraGridRow In grdCategory.Rows
                If Not Duplicate Then Duplicate = checkForDuplicates(row.Cells.Item(KEY_CATCODE).Text.Trim, gridType.Category)
            Next
            If Not Duplicate Then listCategories.Update()
        End If

        Call reloadStockCatLookupList()


        Call grdCategory.Rows.Refresh(RefreshRow.ReloadData)


        ' Set the new active row
        grdCategory.ActiveRow = grdCategory.GetRow(ChildRow.Last)

        ' activate edit mode if there are any rows
        If appBookkeeping.LookupCodes.StockCategories.Count > 0 Then
            grdCategory.ActiveCell = grdCategory.ActiveRow.Cells.Item(KEY_CATCODE)
            grdCategory.PerformAction(UltraGridAction.EnterEditMode)
        Else
            Call loadCategoryGrid()
        End If

    End Sub

    ''' <summary>
    ''' Refreshes the shared unit lookup and rebuilds the grid from the database with a new blank
    ''' row.
    ''' </summary>
    Private Sub grdUnit_AfterRowsDeleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdUnit.AfterRowsDeleted
        Call reloadStockUnitLookupList()
        Call loadUnitGrid()
    End Sub
#End Region

    ' =========================================================
    ' Sub grdCategory_InitializeRow()
    '   Purpose:    Setup individual rows when they are initialized
    '   Inputs:     Sender object and IntializeRowEvent
    '   Outputs:    None.
    ' =========================================================
    Private Sub grdCategory_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdCategory.InitializeRow
        Dim myStockCat As New BRAROZO.SME.Codes.cStockCategory(connectionString)

        myStockCat = appBookkeeping.GetStockCategory(e.Row.Cells(KEY_CATCODE).Value)
        ' Locks the code cell of a category that appBookkeeping already knows, but only while
        ' disableCells is True. That is during the rebind in setupGridStyles and during SaveData.
        ' Rows initialised at other times keep the code editable.
        If Not myStockCat Is Nothing And disableCells Then
            e.Row.Cells(KEY_CATCODE).Activation = Activation.NoEdit
        End If

    End Sub

    ' =========================================================
    ' Sub AddNewCategory()
    '   Purpose:    Add a new row to the grid
    '   Inputs:     None.
    '   Outputs:    None.
    ' =========================================================
    Private Sub AddNewCategory()
        Dim newBlankCat As New BRAROZO.SME.Codes.cStockCategory

        ' Add new blank stock category
        Call listCategories.Add(newBlankCat)

        ' Refresh screen
        Call grdCategory.Rows.Refresh(RefreshRow.ReloadData)
    End Sub

    ' =========================================================
    ' Sub AddNewBin()
    '   Purpose:    Add a new row to the grid
    '   Inputs:     None.
    '   Outputs:    None.
    ' =========================================================
    Private Sub AddNewBin()
        Dim newBlankBin As New cBin()

        ' Add new blank bin
        Call listBins.Add(newBlankBin)

        ' Refresh screen
        Call grdBin.Rows.Refresh(RefreshRow.ReloadData)

    End Sub

    ' =========================================================
    ' Sub addNewUnit()
    '   Purpose:    Add a new row to the grid
    '   Inputs:     None.
    '   Outputs:    None.
    ' =========================================================
    Private Sub AddNewUnit()

        ' Add new blank stock unit
        Dim newBlankUnit As New BRAROZO.SME.Codes.cStockUnit()

        Call listUnits.Add(newBlankUnit)

        ' Refresh screen
        Call grdUnit.Rows.Refresh(RefreshRow.ReloadData)

    End Sub

    ' =========================================================
    ' Sub tabCats_GotFocus()
    '   Purpose:    Handler to set the active cell when the tabs are 
    '               activated.  Will not activate the first cell if not done.
    ' =========================================================
    Private Sub tabCats_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabCats.GotFocus
        ' Rows(0) exists because every grid load appends a blank row.
        grdCategory.ActiveCell = grdCategory.Rows(0).Cells(0)

    End Sub


    ' =========================================================
    ' Sub tabBins_GotFocus()
    '   Purpose:    Handler to set the active cell when the tabs are 
    '               activated.  Will not activate the first cell if not done.
    ' =========================================================
    Private Sub tabBins_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabBins.GotFocus
        grdBin.ActiveCell = grdBin.Rows(0).Cells(0)

    End Sub

    ' =========================================================
    ' Sub tabUnit_GotFocus()
    '   Purpose:    Handler to set the active cell when the tabs are 
    '               activated.  Will not activate the first cell if not done.
    ' =========================================================
    Private Sub tabUnit_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabUnits.GotFocus
        grdUnit.ActiveCell = grdUnit.Rows(0).Cells(0)

    End Sub

#Region "Event Handlers"
    ' =========================================================
    ' Protected Sub FormActivate(ByVal ActiveForm As System.Windows.Forms.Form)
    '   Purpose:    If Stock codes form is active then make the ribbon relevent
    '               --stock code options (eg show save, undo buttons and hide new)
    '   Inputs:     ActiveForm - A Form object that raised the event.
    '   Outputs:    None.
    ' =========================================================
    Protected Sub FormActivate(ByVal ActiveForm As System.Windows.Forms.Form)

        Dim myCommonFuncs As New CommonStockFuncs(appBookkeeping)
        ' correct form is active to display stock toolbar
        If Not Me.ParentForm Is Nothing Then
            ' Only activation of the form hosting this control changes the toolbar.
            If ActiveForm Is Me.ParentForm Then
                ' The first activation builds the stock toolbar and keeps its tool collections.
                ' Later activations rebuild it from those stored collections.
                If localToolbarCreated Then
                    ' create the toolbar with tools from previous instance
                    myCommonFuncs.CreateSpecificToolbar(ToolsToInsert, Nothing, NewPopupButtonsToInsert, CommonStockFuncs.stockToolbar, CommonStockFuncs.stockToolbarManager)
                Else
                    ' create the toolbar 
                    myCommonFuncs.LoadStockToolbar(CommonStockFuncs.stockToolbar, CommonStockFuncs.stockToolbarManager, CommonStockFuncs.FormType.StockCodes)
                    ToolsToInsert = myCommonFuncs.collToolsToInsert
                    NewPopupButtonsToInsert = myCommonFuncs.collPopupButtonsToInsert
                    localToolbarCreated = True
                End If

            End If
        End If
        myCommonFuncs = Nothing
    End Sub

    ' =========================================================
    ' Protected Sub SaveCodes()
    '   Purpose:    If form is active then save changes if detected
    '               Save Codes Event
    '   Inputs:     None.
    '   Outputs:    None.
    ' =========================================================
    Protected Sub SaveCodes()
        ' Saves only when this control sits on a form that checkIfActive reports as active, judged
        ' against the grandparent form. With no changes nothing is written. m_oForms is created on
        ' first use.
        If Not Me.ParentForm Is Nothing Then

            'Create a new reference to the ContactForms collection in _appEngine.AppScreens
            If m_oForms Is Nothing Then m_oForms = New BRAROZO.sme.financials.win.winmanager.finWindowsManager(Me.ParentForm.ParentForm)

            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                If ChangesMade Then
                    SaveData(False)
                    ' errorSaving is cleared straight after the save, so a failure here is not
                    ' kept for a later SaveAndClose.
                    errorSaving = False
                End If
            End If

        End If

    End Sub
    Public Sub SaveAndClose()
        ' If the form is displayed within a window (FormType -> Window)...

        If Not Me.ParentForm Is Nothing Then
            ' A parent form named STOCKCODETABLES, in any case, is saved without the active-form
            ' check; any other parent must pass checkIfActive first. closeForm is set only when
            ' the save reported no error. errorSaving is reset at the end so the next attempt
            ' starts clear.
            If Me.ParentForm.Name.ToUpper = "STOCKCODETABLES" Then
                If ChangesMade Then
                    SaveData(False)
                End If
                If Not errorSaving Then
                    closeForm = True
                End If

            Else
                'Create a new reference to the ContactForms collection in _appEngine.AppScreens
                If m_oForms Is Nothing Then m_oForms = New BRAROZO.sme.financials.win.winmanager.finWindowsManager(Me.ParentForm.ParentForm)

                'If the form belonging to this UserControl is "active", save the changes.
                If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                    If ChangesMade Then
                        SaveData(False)
                    End If
                End If
                If Not errorSaving Then
                    closeForm = True
                End If


            End If
            errorSaving = False
        End If
    End Sub


    Protected Sub CloseSavedForm()

        ' If the form is displayed within a window (FormType -> Window)...
        If Not Me.ParentForm Is Nothing Then
            If Me.ParentForm.Name.ToUpper = "STOCKCODETABLES" Then
                ' Closes only if SaveAndClose has set closeForm.
                If closeForm Then
                    Me.ParentForm.Close()
                End If
            Else

                'Create a new reference to the ContactForms collection in _appEngine.AppScreens
                If m_oForms Is Nothing Then m_oForms = New BRAROZO.sme.financials.win.winmanager.finWindowsManager(Me.ParentForm.ParentForm)

                'If the form belonging to this UserControl is "active", close the form.
                If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                    If closeForm Then
                        Me.ParentForm.Close()
                    End If

                End If
            End If
        End If
    End Sub

    Protected Sub FormClose()

        If Not Me.ParentForm Is Nothing Then

            'Create a new reference to the ContactForms collection in _appEngine.AppScreens
            If m_oForms Is Nothing Then m_oForms = New BRAROZO.sme.financials.win.winmanager.finWindowsManager(Me.ParentForm.ParentForm)

            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                ' Cleared before closing so that anything reading ChangesMade while the form
                ' closes sees no pending edits. The edits are abandoned, not saved.
                ChangesMade = False
                Me.ParentForm.Close()
            End If
        End If

    End Sub
    
    Protected Sub DeleteItem()

        ' Tab indexes follow the order of the designer's AddRange: 0 Categories, 1 Bins, 2 Units.
        ' The delete goes through that grid's BeforeRowsDeleted handler.
        Select Case tabCodeTables.ActiveTab.Index
            Case 0
                grdCategory.ActiveRow.Delete()
            Case 1
                grdBin.ActiveRow.Delete()
            Case 2
                grdUnit.ActiveRow.Delete()
        End Select
    End Sub

#End Region

#Region "Save Data functions"
    ' =========================================================
    ' Private Function checkRowValid(ByVal grid As gridType) As Boolean
    '   Purpose:    Determines whether the active grid row contains valid information.
    '   Inputs:     grid - The grid whose active row is inspected and validated.
    '   Outputs:    True - Grid row contains valid information
    '               False - Grid row does not contain valid information
    '
    ' =========================================================

    Private Function checkRowValid(ByVal grid As gridType) As Boolean
        ' Only the Category grid is checked, and only its active row. A row with both cells blank
        ' passes, so the trailing blank row never blocks a save. When exactly one of code and
        ' description is filled, the missing cell is made active and False is returned. Any other
        ' gridType gets the Boolean default False.
        Select Case grid
            Case gridType.Category
                If grdCategory.ActiveRow Is Nothing Then
                    Return True
                Else
                    ' Check category code and description
                    If grdCategory.ActiveRow.Cells.Item(KEY_CATCODE).Text.Trim.Length = 0 And grdCategory.ActiveRow.Cells.Item(KEY_CATDESC).Text.Trim.Length > 0 Then
                        MessageBox.Show("You must enter a Category Code.", "Category Code Required", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        grdCategory.ActiveCell = grdCategory.ActiveRow.Cells(KEY_CATCODE)
                        grdCategory.PerformAction(UltraGridAction.ExitEditMode)
                        Return False
                    ElseIf grdCategory.ActiveRow.Cells.Item(KEY_CATDESC).Text.Trim.Length = 0 And grdCategory.ActiveRow.Cells.Item(KEY_CATCODE).Text.Trim.Length > 0 Then
                        MessageBox.Show("You must enter a Category Description.", "Description Required", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        grdCategory.ActiveCell = grdCategory.ActiveRow.Cells(KEY_CATDESC)
                        grdCategory.PerformAction(UltraGridAction.ExitEditMode)
                        Return False
                    Else
                        Return True
                    End If
                End If

        End Select

    End Function

    ''' <summary>
    ''' Counts the rows in the chosen grid whose trimmed, upper-cased key text equals code
    ''' upper-cased; callers pass code already trimmed. Returns True only when more than one row
    ''' matches, after showing a message. Otherwise it returns the Boolean default False, including
    ''' for a gridType with no case here.
    ''' </summary>
    Private Function checkForDuplicates(ByVal code As String, ByVal grid As gridType) As Boolean

        Dim NumberOfDuplicates As Integer = 0
        Dim row As UltraGridRow

        Select Case grid
            Case gridType.Bin
                For Each row In grdBin.Rows
                    'If the value in our current field equals the code
                    If row.Cells.Item(KEY_BINDESC).Text.Trim.ToUpper = code.ToUpper Then
                        'Increment our duplicate remaining tally
                        NumberOfDuplicates += 1
                    End If
                Next
                If NumberOfDuplicates > 1 Then
                    MessageBox.Show("The Bin: '" + _
                       code + "' already exists." + _
                       Chr(13) + Chr(10) + _
                       "Please enter a different Bin Name.", "Duplicate Bin", _
                       MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return True
                End If

            Case gridType.Category
                For Each row In grdCategory.Rows
                    'If the value in our current field equals the code
                    If row.Cells.Item(KEY_CATCODE).Text.Trim.ToUpper = code.ToUpper Then
                        'Increment our duplicate remaining tally
                        NumberOfDuplicates += 1
                    End If
                Next
                'If we still have some duplicates remaining
                If NumberOfDuplicates > 1 Then
                    'Show a message box
                    MessageBox.Show("Category Code: '" + _
                                    code + "' has been entered." + _
                                    Chr(13) + Chr(10) + _
                                    "The Categories have not been saved.", "Duplicate Category", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    Return True
                End If

            Case gridType.Unit
                For Each row In grdUnit.Rows
                    'If the value in our current field equals the code
                    If row.Cells.Item(KEY_UNITDESC).Text.Trim.ToUpper = code.ToUpper Then
                        'Increment our duplicate remaining tally
                        NumberOfDuplicates += 1
                    End If
                Next
                'If we still have some duplicates remaining
                If NumberOfDuplicates > 1 Then
                    'Show a message box
                    MessageBox.Show("The Unit: '" + _
                                    code + "' has been entered." + _
                                    Chr(13) + Chr(10) + _
                                    "The Units have not been saved.", "Duplicate Unit", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    Return True
                End If

        End Select

    End Function
    ' =========================================================
    ' Private Sub reloadBinLookupList()
    '   Purpose:    Refresh the Bin List cache (list data)
    '   Inputs:     None.
    '   Outputs:    None.
    ' =========================================================
    Private Sub reloadBinLookupList()
        appBookkeeping.LookupCodes.Bins.Clear()
        appBookkeeping.LookupCodes.Bins.Populate(connectionString)

    End Sub

    ' =========================================================
    ' Private Sub reloadStockCatLookupList()()
    '   Purpose:    Refresh the Stock Catergory cache (list data)
    '   Inputs:     None.
    '   Outputs:    None.
    ' =========================================================
    Private Sub reloadStockCatLookupList()
        appBookkeeping.LookupCodes.StockCategories.Clear()
        appBookkeeping.LookupCodes.StockCategories.Populate(connectionString)

    End Sub

    ' =========================================================
    ' Private Sub reloadStockUnitLookupList()
    '   Purpose:    Refresh stockUnitLookup List
    '   Inputs:     None.
    '   Outputs:    None.
    ' =========================================================
    Private Sub reloadStockUnitLookupList()

        appBookkeeping.LookupCodes.StockUnits.Clear()
        appBookkeeping.LookupCodes.StockUnits.Populate(connectionString)

    End Sub


    ' =========================================================
    ' Public Function SaveData(ByVal bTestExists As Boolean) As SaveReturnEnum
    '   Purpose:    Save data in the grids
    '   Inputs:  ByVal bTestExists - Just Test that the data exists before saving? (False/True)
    '   Outputs:    SaveData_TestExists when only testing, otherwise the default value
    ' =========================================================
    Public Function SaveData(ByVal bTestExists As Boolean) As SME.SaveReturnEnum

        Dim CurrentRow As Integer
        Dim Duplicate As Boolean
        ' Stays set for the whole save, so rows reloaded by the refreshes below go through
        ' grdCategory_InitializeRow with code locking on. It is cleared again at the end.
        disableCells = True

        If Not bTestExists Then

            ' Save the grid being shown
            grdBin.EventManager.SetEnabled(GridEventIds.BeforeEditModeEnter, False)
            ' BeforeEditModeEnter is switched off just for this action and switched back on
            ' straight after, so the action does not raise that event. The category and unit grids
            ' repeat the same pattern.
            grdBin.PerformAction(UltraGridAction.CommitRow)
            grdBin.EventManager.SetEnabled(GridEventIds.BeforeEditModeEnter, True)


            grdCategory.EventManager.SetEnabled(GridEventIds.BeforeEditModeEnter, False)
            grdCategory.PerformAction(UltraGridAction.CommitRow)
            grdCategory.EventManager.SetEnabled(GridEventIds.BeforeEditModeEnter, True)


            grdUnit.EventManager.SetEnabled(GridEventIds.BeforeEditModeEnter, False)
            grdUnit.PerformAction(UltraGridAction.CommitRow)
            grdUnit.EventManager.SetEnabled(GridEventIds.BeforeEditModeEnter, True)


            'Validate the Stock Category rows
            If checkRowValid(gridType.Category) Then

                ' Check for duplicate Stock Category
                CurrentRow = 0

                ' Stops at the first duplicate or after the last row. checkForDuplicates counts
                ' the row being checked as well, so only a count above one is a clash. For
                ' example, codes "A", " a" and "B" give two matches for "A" once trimmed and
                ' upper-cased. Blank codes match each other in the same way.
                While Not (CurrentRow = grdCategory.Rows.Count() Or Duplicate)
                    If checkForDuplicates(grdCategory.Rows(CurrentRow).Cells.Item(KEY_CATCODE).Text.Trim, gridType.Category) Then
                        Duplicate = True
                    End If
                    CurrentRow = CurrentRow + 1
                End While

                'If there are no duplicates
                If Not Duplicate Then
                    'Save data
                    listCategories.Update()
                    'Reload the categories in the lookup
                    Call reloadStockCatLookupList()


                    Call grdCategory.Rows.Refresh(RefreshRow.ReloadData)
                    ' Puts the cursor in the code cell of the last row, ready for the next entry.
                    grdCategory.ActiveRow = grdCategory.GetRow(ChildRow.Last)
                    grdCategory.ActiveCell = grdCategory.ActiveRow.Cells.Item(KEY_CATCODE)
                    grdCategory.PerformAction(UltraGridAction.EnterEditMode)

                Else
                    errorSaving = True

                End If
            Else
                ' Each table is validated and saved on its own, so a category failure still lets
                ' the units and bins below be saved.
                errorSaving = True
                MessageBox.Show("A invalid Stock Category has been entered." + _
                                Chr(13) + Chr(10) + _
                                "The Stock Categories have not been saved.", "Invalid Stock Category", _
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If


            ' Check for duplicate Units
            Duplicate = False
            CurrentRow = 0
            While Not (CurrentRow = grdUnit.Rows.Count() Or Duplicate)
                If checkForDuplicates(grdUnit.Rows(CurrentRow).Cells.Item(KEY_UNITDESC).Text.Trim, gridType.Unit) Then
                    Duplicate = True
                End If
                CurrentRow = CurrentRow + 1
            End While

            'If there are no duplicates
            If Not Duplicate Then
                'Save data
                listUnits.Update()

                ' Update the list and combo
                Call reloadStockUnitLookupList()
                ' Refills listUnits from the database and appends a new blank row. The grid stays
                ' bound to the same list object, so the refresh below shows it.
                Call populateUnitList()


                Call grdUnit.Rows.Refresh(RefreshRow.ReloadData)
                grdUnit.ActiveRow = grdUnit.GetRow(ChildRow.Last)
                grdUnit.ActiveCell = grdUnit.ActiveRow.Cells.Item(KEY_UNITDESC)
                grdUnit.PerformAction(UltraGridAction.EnterEditMode)

            Else
                'Set save data error
                errorSaving = True

            End If


            ' Check for duplicate bin id
            Duplicate = False
            CurrentRow = 0
            While Not (CurrentRow = grdBin.Rows.Count Or Duplicate)
                If checkForDuplicates(grdBin.Rows(CurrentRow).Cells.Item(KEY_BINDESC).Text.Trim, gridType.Bin) Then
                    Duplicate = True
                End If

                CurrentRow = CurrentRow + 1

            End While

            ' If there are no duplicates

            If Not Duplicate Then
                'Save data
                listBins.Update()
                'Reload the bin lookup list
                Call reloadBinLookupList()
                ' Refresh grid
                Call grdBin.Rows.Refresh(RefreshRow.ReloadData)


            Else
                'Set save data error
                errorSaving = True
            End If

            ' Make sure the lookup table are up-to-date and update combos/controls on other forms
            m_Events.FireStockCodeTablesChangeEvent()

            ' Make sure we leave the edit mode of the last row
            grdBin.PerformAction(UltraGridAction.ExitEditMode)
            grdCategory.PerformAction(UltraGridAction.ExitEditMode)
            grdUnit.PerformAction(UltraGridAction.ExitEditMode)


            ' Cleared even when a table failed; errorSaving carries the failure.
            ChangesMade = False
        Else
            ' When bTestExists is False nothing is assigned here, so the caller gets the default
            ' value of SaveReturnEnum.
            SaveData = SME.SaveReturnEnum.SaveData_TestExists
        End If

        disableCells = False

    End Function
#End Region

    ''' <summary>
    ''' Assigning Nothing gives grdSortIndicator the default value of SortIndicator.
    ''' </summary>
    Dim grdSortField As String = Nothing
    Dim grdSortIndicator As SortIndicator = Nothing

    Private Sub grdCategory_AfterSortChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BandEventArgs) Handles grdCategory.AfterSortChange
        ' Remembered so that loadCategoryGrid and grdCategory_AfterRowsDeleted can restore the
        ' sort after rebinding.
        grdSortField = e.Band.SortedColumns.All(0).Key
        grdSortIndicator = grdCategory.DisplayLayout.Bands(0).Columns(grdSortField).SortIndicator
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' MyBase.OnLoad raises Load, so StockCodes_Load has set up help before the grid styles are
        ' applied.
        MyBase.OnLoad(e)

        ' Change Gird Style
        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(grdBin)
        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(grdCategory)
        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(grdUnit)
    End Sub

End Class
