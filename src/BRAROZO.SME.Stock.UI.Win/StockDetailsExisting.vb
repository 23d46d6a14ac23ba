' Edits an existing stock item: it shows the item's code, category, VAT code, unit, nominal
' account and two suppliers, an editable grid of per-bin stock levels with their summed current
' level, and a four-row turnover summary. The host must supply the app engine, the late-bound
' stock object and its level list before the control loads. Load then fills the supplier combos,
' builds the turnover grid and calls populateFields, with formLoading set so change tracking stays
' off meanwhile. Much of the rest arrives through shared application events that the constructor
' hooks and Disposed unhooks; most handlers act only when checkIfActive passes for this control's
' form, because every open instance receives each event. Combo and grid edits go straight into the
' stock and level objects, and SaveData validates them, then saves the stock record before its bin
' levels.
Option Strict Off
Option Explicit On

Imports BRAROZO.SME.Controls.Extended
Imports BRAROZO.SME.Codes.UI.Win
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Financials.Win
Imports BRAROZO.SME.Codes.UI
Imports BRAROZO.SME.Stock
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB
Imports Brarozo.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.Tools
Imports BRAROZO.SME.Functions

Public Class StockDetailsExisting
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Late-bound stock record (Option Strict Off), read as a cStock. Its StockID decides whether
    ''' populateFields fills the combos, and it is saved before the levels in SaveData.
    ''' </summary>
    Private mStockBObject As Object
    ''' <summary>
    ''' Late-bound level data, normally a cStockLevelList bound to grdBinLevels.
    ''' PopulateTurnoverGrid also accepts a single cStockLevel here and reads its totals directly.
    ''' </summary>
    Private mStockLevelBObject As Object
    Private binList As New cBinList
    ''' <summary>
    ''' One supplier list serves as the data source of both the main and the alternative supplier
    ''' combos, and the TextChanged handlers search it to map a typed code to a supplier object.
    ''' </summary>
    Private suppList As New BRAROZO.SME.Contact.cSupplierList

    ''' <summary>
    ''' Taken from the app engine's ConnectionBroker when setAppEngine is assigned, so that property
    ''' must be set before Load, populateFields or SaveData run.
    ''' </summary>
    Private connectionString As String
    Private appFinancials As appEngine
    ''' <summary>
    ''' Assigning the engine also passes it to the category, VAT, nominal and unit combos and
    ''' captures the connection string. A Nothing value is stored but changes neither.
    ''' </summary>
    Public Property setAppEngine() As appEngine
        Get
            Return appFinancials
        End Get
        Set(ByVal Value As appEngine)
            appFinancials = Value
            If Not appFinancials Is Nothing Then
                connectionString = appFinancials.ConnectionBroker
                StockCategoryCombo1.setAppEngine = appFinancials
                VatCombo1.setAppEngine = appFinancials
                NomCodeCombo1.setAppEngine = appFinancials
                StockUnitsCombo1.setAppEngine = appFinancials

            End If
        End Set
    End Property
    ''' <summary>
    ''' Set by edits and by the shared change event, and cleared after a load or a successful save;
    ''' saveStockItemClose only saves when it is True.
    ''' </summary>
    Public ChangesMade As Boolean
    ''' <summary>
    ''' True while the control fills itself, so TextChanged, combo and KeyPress handlers do not mark
    ''' ChangesMade for values the code sets.
    ''' </summary>
    Private formLoading As Boolean = True
    ''' <summary>
    ''' Set by BeforeCellUpdate when the user chooses to go back and correct a level value; SaveData
    ''' clears it, commits the active cell, then reads it to decide whether to stop.
    ''' </summary>
    Private invalidCell As Infragistics.Win.UltraWinGrid.UltraGridCell
    ''' <summary>
    ''' Shared event source used to raise stock events to every open screen, such as after a save or
    ''' when a bin is added.
    ''' </summary>
    Public Shared WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events
    Private m_oForms As WinManager.finWindowsManager
    ''' <summary>
    ''' Set by saveStockItemClose once it is fine to close; CloseSavedForm closes the parent form
    ''' only when this is True.
    ''' </summary>
    Private closeForm As Boolean

    Private m_oFuncs As New Functions.Functions

    ''' <summary>
    ''' Outcome of the last SaveData call for callers; True means validation failed, the user was
    ''' warned, or an exception was caught.
    ''' </summary>
    Public errorSaving As Boolean
    ''' <summary>
    ''' When True, SaveData marks each saved level's NewRecord as False before saving it.
    ''' </summary>
    Public isNew As Boolean

    ''' <summary>
    ''' Hooks the shared static events; because they are shared, the Disposed handler must remove
    ''' exactly the same handlers or the control stays subscribed after it closes.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()

        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockBinSelectedEvent, AddressOf StockBinSelectedHandler
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockQtyDPChangeEvent, AddressOf StockQtyDPChangeHandler
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockPriceDPChangeEvent, AddressOf StockPriceDPChangeHandler
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnVATCodeSelectedEvent, AddressOf VATCodeModified
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNomAccountSelectedEvent, AddressOf NomCodeModified
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockUnitSelectedEvent, AddressOf UnitModified
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockCategorySelectedEvent, AddressOf StockCatModified
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockItemSelectedChangeEvent, AddressOf StockSelectionChanged
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockSaveItemEvent, AddressOf saveStockItem
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockSaveAndCloseEvent, AddressOf saveStockItemClose
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockSaveAndNewEvent, AddressOf saveStockItemOpenNew
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCloseSavedFormEvent, AddressOf CloseSavedForm
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockItemRefreshEvent, AddressOf RefreshStockBinLevels
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnChangeMadeEvent, AddressOf MadeChanges
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCancelSave, AddressOf CancelChanges
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockCodeTablesChangeEvent, AddressOf UpdateCodes
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockTurnoverChangeEvent, AddressOf UpdateTurnover
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf FormActivate

        ' formLoading starts True from its initializer so nothing fired during InitializeComponent
        ' or hookup counts as a user change.
        formLoading = False
    End Sub

    Public Property WindowsManager() As finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As finWindowsManager)
            m_oForms = Value
        End Set
    End Property
    ''' <summary>
    ''' Must be set before the control loads: populateFields and the grids read it straight away.
    ''' </summary>
    Public Property setStockBO() As Object
        Get
            Return mStockBObject
        End Get
        Set(ByVal Value As Object)
            mStockBObject = Value
        End Set
    End Property
    ''' <summary>
    ''' Must be set before the control loads, to a cStockLevelList for the bin grid;
    ''' calcCurrentLevel and setupGridStyles read Count and Item from it.
    ''' </summary>
    Public Property setStockLevelBO() As Object
        Get
            Return mStockLevelBObject
        End Get
        Set(ByVal Value As Object)
            mStockLevelBObject = Value
        End Set
    End Property

    ' GENERIC FORM VARIABLES
    Private localToolbarCreated As Boolean
    ''' <summary>
    ''' Toolbar tools and popup buttons captured on the first activation of the parent form, then
    ''' handed back to CreateSpecificToolbar on later activations.
    ''' </summary>
    Private ToolsToInsert As New Microsoft.VisualBasic.Collection
    Private NewPopupButtonsToInsert As New Microsoft.VisualBasic.Collection

    ''' <summary>
    ''' Makes GotFocus enter edit mode on the first cell only once per visit to the grid; Leave
    ''' resets it.
    ''' </summary>
    Private gridGotFocus As Boolean

    ''' <summary>
    ''' Runs after the properties are set: it points every top-level control at the same help topic,
    ''' sets up the bin drop-down, the code box and both supplier combos, then the turnover grid,
    ''' then populateFields, and finally clears ChangesMade.
    ''' </summary>
    Private Sub StockDetailsExisting_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim subCtrl As Control
        Dim i As Integer
        Dim upperKey As String
        Dim altSuppBand As Infragistics.Win.UltraWinGrid.UltraGridBand
        Dim mainSuppBand As Infragistics.Win.UltraWinGrid.UltraGridBand

        ' assign help file
        isNew = False
        ' The help file is looked for beside the executable, under Application.StartupPath.
        HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
        For Each subCtrl In Me.Controls
            HelpProvider1.SetHelpKeyword(subCtrl, "stock_record.htm")
            HelpProvider1.SetHelpNavigator(subCtrl, HelpNavigator.Topic)
        Next

        ' Raised again here because the combos filled below fire TextChanged, which must not count
        ' as a user change.
        formLoading = True

        ' set the bin drop down
        BinDropDown1.setAppEngine = appFinancials

        ' set the stock code desc
        StockCodeDesc1.connectString = connectionString
        ' The stock code cannot be edited on an existing item; only the description and other
        ' fields can.
        StockCodeDesc1.txtCode.Enabled = False

        ' set the supplier collection and populate the combos
        suppList.Populate(connectionString)
        ' Both combos bind to suppList and keep its Code as their value; a combo's text is later
        ' matched to a supplier by that code.
        cmbMainSupp.DataSource = suppList
        cmbMainSupp.ValueMember = "Code"

        ' Matches columns by key in upper case: CODE is shown first at width 100, NAME second at
        ' width 300, and every other supplier column is hidden.
        mainSuppBand = cmbMainSupp.DisplayLayout.Bands(0)
        For i = 0 To mainSuppBand.Columns.Count - 1
            upperKey = UCase(mainSuppBand.Columns(i).Key)
            If upperKey = "CODE" Then
                mainSuppBand.Columns(i).Width = 100
                mainSuppBand.Columns(i).Header.VisiblePosition = 0
            Else
                If upperKey = "NAME" Then
                    mainSuppBand.Columns(i).Width = 300
                    mainSuppBand.Columns(i).Header.VisiblePosition = 1
                Else
                    mainSuppBand.Columns(i).Hidden = True
                End If
            End If
        Next
        mainSuppBand = Nothing

        ' Same column layout as the main supplier combo, applied to the alternative supplier combo
        ' over the same list.
        cmbAltSupp.DataSource = suppList
        cmbAltSupp.ValueMember = "Code"

        altSuppBand = cmbAltSupp.DisplayLayout.Bands(0)
        For i = 0 To altSuppBand.Columns.Count - 1
            upperKey = UCase(altSuppBand.Columns(i).Key)
            If upperKey = "CODE" Then
                altSuppBand.Columns(i).Width = 100
                altSuppBand.Columns(i).Header.VisiblePosition = 0
            Else
                If upperKey = "NAME" Then
                    altSuppBand.Columns(i).Width = 300
                    altSuppBand.Columns(i).Header.VisiblePosition = 1
                Else
                    altSuppBand.Columns(i).Hidden = True
                End If
            End If
        Next
        altSuppBand = Nothing

        ' The turnover table must exist before SetupTurnoverGrid, which formats its columns by
        ' position.
        PopulateTurnoverGrid()
        SetupTurnoverGrid()

        populateFields()

        ' ChangesMade is cleared last because populateFields and the combo events above may have
        ' set it.
        formLoading = False
        ChangesMade = False
    End Sub
    ''' <summary>
    ''' Copies the stock object into the controls, rebinds the bin grid, keeps one blank trailing
    ''' grid row for entry, then totals the current level. The combos and suppliers are filled only
    ''' when StockID is above 0, so a fresh cStock leaves them as they were.
    ''' </summary>
    Private Sub populateFields()
        ' fills the controls on the form
        Dim supp As New cSupplier(connectionString)
        Dim stockLevel As New cStockLevel(connectionString)

        StockCodeDesc1.setStockBO = mStockBObject
        StockCodeDesc1.LoadStockCode()

        ' Each combo's Text is set, and their own change events then push values back into the
        ' stock object; formLoading keeps those from counting as edits.
        If mStockBObject.StockID > 0 Then
            StockCategoryCombo1.cmbStockCats.Text = mStockBObject.Category.Code
            VatCombo1.cmbVAT.Text = mStockBObject.VatCode.Code

            mStockBObject.UnitCode.Refresh()
            StockUnitsCombo1.cmbUnits.Text = mStockBObject.UnitCode.Unit
            ' An AccountID of 0 means no nominal account, so the box is blanked instead of looking
            ' one up.
            If mStockBObject.NominalAccount.AccountID = 0 Then
                NomCodeCombo1.cmbNomCodes.Text = ""
            Else
                NomCodeCombo1.cmbNomCodes.Text = appFinancials.GetNominalAccount(mStockBObject.NominalAccount.AccountID).AnalysisCode
            End If
            ' One cSupplier object is reused: it is loaded by ContactID for the main supplier,
            ' then again for the alternative one, and only its Code reaches the combo.
            If mStockBObject.MainSupplier.ContactID <> 0 Then
                supp.ContactID = mStockBObject.MainSupplier.ContactID
                supp.Refresh()
                cmbMainSupp.Text = supp.Code
            Else
                cmbMainSupp.Text = ""
            End If
            If mStockBObject.AlternativeSupplier.ContactID <> 0 Then
                supp.ContactID = mStockBObject.AlternativeSupplier.ContactID
                supp.Refresh()
                cmbAltSupp.Text = supp.Code
            Else
                cmbAltSupp.Text = ""
            End If
        End If

        ' The grid is hidden while it is rebound and its columns laid out, then shown again.
        grdBinLevels.Visible = False
        setupGridStyles()
        setupGridColumns()
        grdBinLevels.Visible = True

        ' If the last row already names a bin, a blank row is added for new entry; setupGridStyles
        ' has already added one when the list was empty.
        If grdBinLevels.GetRow(Infragistics.Win.UltraWinGrid.ChildRow.Last).Cells("Bin Name").Text.Trim.Length > 0 Then
            AddNewRow()
        End If
        ' Runs after the grid rebuild so the total covers every level in the list.
        calcCurrentLevel()

        ' The decimal-place and price controls get the same stock object; StockDP1 loads its
        ' settings from it.
        StockDP1.setStockBO = mStockBObject
        StockDP1.LoadStockDP()

        StockPrices1.setStockBO = mStockBObject

        ChangesMade = False
    End Sub
    ''' <summary>
    ''' Sums CurrentLevel over every level in the list into txtCurrentLevel; for example bins
    ''' holding 5 and 2.5 give 7.5. An empty list gives 0.
    ''' </summary>
    Private Sub calcCurrentLevel()
        Dim i, noOfLevels As Integer
        Dim level As New cStockLevel(connectionString)
        Dim totLevel As Double
        noOfLevels = mStockLevelBObject.Count

        For i = 0 To noOfLevels - 1
            level = mStockLevelBObject.Item(i)
            totLevel = totLevel + level.CurrentLevel
        Next
        txtCurrentLevel.Value = totLevel
    End Sub
    ''' <summary>
    ''' Replaces the stock and level objects with new, empty ones and refills the screen and
    ''' turnover table from them.
    ''' </summary>
    Private Sub resetForm()
        ' fits form to default value
        Dim stock As New cStock(connectionString)
        Dim stockLevels As New cStockLevelList

        formLoading = True

        setStockBO = stock
        setStockLevelBO = stockLevels

        PopulateTurnoverGrid()

        populateFields()

        formLoading = False
    End Sub
    ''' <summary>
    ''' Switches the screen to another stock item: its levels are read from the database by StockID,
    ''' and both the turnover grid and the fields are rebuilt with change tracking off.
    ''' </summary>
    Private Sub loadNewStockItem(ByVal StockItem As cStock)
        Dim stockLevels As New cStockLevelList

        formLoading = True

        mStockBObject = StockItem
        stockLevels.PopulateByItem(connectionString, mStockBObject.StockID)
        mStockLevelBObject = stockLevels

        PopulateTurnoverGrid()
        SetupTurnoverGrid()
        populateFields()

        formLoading = False

    End Sub
    ''' <summary>
    ''' With bTestExists True nothing is saved and the result is saveBinBalance. Otherwise the
    ''' function value is not set, and the outcome is reported through errorSaving: validation stops
    ''' at the first failure, then levels are checked for a bin and for duplicates before the stock
    ''' record and each level with a bin are saved.
    ''' </summary>
    Public Function SaveData(ByVal bTestExists As Boolean) As BRAROZO.SME.SaveReturnEnum
        ' saves the data away into database
        Dim i, maxIndex, binCount As Integer
        Dim dupAlert As Boolean
        Dim binMissing As Boolean
        Dim bError As Boolean

        ' A new cStockLevel is made here only to give the variable a value; the loops below
        ' replace it with list items.
        If bTestExists = False Then
            Dim stocklevel As New cStockLevel(connectionString)
            errorSaving = False
            Try
                ' form validation
                If StockCodeDesc1.txtCode.Text.Length = 0 Then
                    MessageBox.Show("You have not entered a Stock Code.", "Save Stock", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    errorSaving = True
                    Exit Function
                End If
                If StockCodeDesc1.txtDesc.Text.Length = 0 Then
                    MessageBox.Show("You have not entered a Stock Description.", "Save Stock", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    errorSaving = True
                    Exit Function
                End If
                ' A blank unit is allowed, but text that names no stock unit known to the app
                ' engine blocks the save.
                If StockUnitsCombo1.cmbUnits.Text.Trim.Length > 0 Then
                    If appFinancials.GetStockUnit(StockUnitsCombo1.cmbUnits.Text.Trim) Is Nothing Then
                        MessageBox.Show("The stock unit you have entered is not valid", "Save Stock", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        bError = True
                        errorSaving = True
                    End If
                End If
                If bError Then
                    Exit Function
                End If
                ' invalidCell is cleared, then the active cell is deactivated, which commits its
                ' pending edit and runs BeforeCellUpdate; if a validator sets invalidCell the save
                ' stops and the user is returned to that cell.
                invalidCell = Nothing
                ' stock levels validation
                grdBinLevels.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.DeactivateCell)
                If invalidCell Is Nothing Then
                    ' The count comes from the bin drop-down's rows, that is, the bins defined in
                    ' the code tables, not from the grid.
                    binCount = BinDropDown1.cmbBin.Rows.Count

                    ' an error has occured because no bins have been entered in code tables
                    ' inform the user of this and give them the option of entering a new bin
                    If binCount = 0 Then
                        MessageBox.Show("A Bin is required for each Stock Item." & vbCrLf & "No Bins have been entered, so please add one in Stock Code Tables.", "No Bin Entered", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                        ' open a code table form to enter the bin
                        Dim frmStockCodes As New StockCodes
                        ' With no bins defined the code tables screen is opened on its second tab
                        ' so the user can add one; nothing is saved on this path.
                        If m_oForms Is Nothing Then m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
                        frmStockCodes.Dock = DockStyle.Fill
                        frmStockCodes.WindowsManager = m_oForms
                        frmStockCodes.setAppEngine = appFinancials
                        m_oForms.CreateForm(frmStockCodes, "Stock", "View Stock Codes", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "Code Tables", DuplicateFormTypes.Normal)
                        frmStockCodes.tabCodeTables.ActiveTab = frmStockCodes.tabCodeTables.Tabs(1)

                    Else
                        ' maxIndex is the number of levels in the list, including any blank
                        ' trailing row.
                        maxIndex = mStockLevelBObject.Count
                        ' the stock level list is not populated with anything
                        ' therefore we can assume that no new therefore stock levels have been entered
                        ' simply validate and add a stocklevel

                        If maxIndex = 0 Then
                            ' With an empty list a level is added and given the only bin when
                            ' exactly one exists; with two or more bins the user is warned and
                            ' binMissing stops the save.
                            binMissing = validateStockLevelList(binCount, True)
                            maxIndex = mStockLevelBObject.Count
                        Else

                            ' loop through grid to check for specified data
                            i = 0
                            ' Walks the levels until all are seen or one reports a missing bin.
                            ' Item i of the list is paired with grid row i.
                            While Not ((i = maxIndex) Or (binMissing))

                                stocklevel = mStockLevelBObject.Item(i)
                                If stocklevel.Bin.BinID = 0 Then
                                    ' A level without a bin is only an error when it is the sole
                                    ' level or not the last row; for example, with three rows
                                    ' where the third is blank, only the third has no next
                                    ' sibling, so it is skipped as the entry row.
                                    If maxIndex = 1 Or grdBinLevels.Rows(i).HasNextSibling Then
                                        binMissing = validateStockLevelList(binCount, False)
                                    End If
                                Else
                                    ' DuplicateBins scans the whole list, so one flag covers any
                                    ' bin used twice; the loop still continues to the end.
                                    If DuplicateBins(stocklevel.Bin.BinID) Then dupAlert = True
                                End If

                                i = i + 1
                            End While
                        End If
                        ' A duplicate blocks the save before anything is written, and the user
                        ' must remove the extra row.
                        If dupAlert Then
                            ' a duplicate bin has been entered in the grid
                            ' inform the user of this
                            errorSaving = True
                            MessageBox.Show("A duplicate Bin has been entered, this needs to be removed.", "Duplicate Bin", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Else
                            If binMissing = False Then
                                ' The stock record is saved first; each level then takes the stock
                                ' object's StockID before its own save.
                                mStockBObject.Save()

                                For i = 0 To maxIndex - 1

                                    stocklevel = mStockLevelBObject.Item(i)

                                    stocklevel.ConnectionBroker = connectionString
                                    ' Levels without a bin, such as the blank entry row, are never
                                    ' saved.
                                    If stocklevel.Bin.BinID > 0 Then
                                        stocklevel.StockID = mStockBObject.StockID
                                        If isNew Then
                                            stocklevel.NewRecord = False
                                        End If
                                        stocklevel.Save()
                                    End If

                                Next

                                ' Other screens hear of the save through the shared event before
                                ' ChangesMade is cleared here.
                                m_Events.FireStockItemChangeEvent()
                                ChangesMade = False

                            Else
                                errorSaving = True
                                Exit Function

                            End If
                        End If
                    End If
                Else
                    ' The invalid cell recorded during deactivation is made active again and put
                    ' into edit mode so the user can correct it.
                    grdBinLevels.ActiveCell = invalidCell
                    grdBinLevels.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
                    errorSaving = True
                    Exit Function
                End If
            Catch exp As System.Exception
                ' Any exception from validation, the drop-down, the late-bound calls or the saves
                ' ends here with a message naming the stock code and errorSaving set.
                MessageBox.Show("Stock Record: " & mStockBObject.Code & vbCrLf & "Has not been saved because of an invalid value.", "Stock Save Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                errorSaving = True
            End Try
        Else
            SaveData = BRAROZO.SME.SaveReturnEnum.saveBinBalance
        End If
    End Function
    ''' <summary>
    ''' Drops the business objects, disposes the level grid and removes every shared handler the
    ''' constructor added, in the same order.
    ''' </summary>
    Private Sub StockDetailsExisting_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        mStockLevelBObject = Nothing
        mStockBObject = Nothing
        grdBinLevels.Dispose()

        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockBinSelectedEvent, AddressOf StockBinSelectedHandler
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockQtyDPChangeEvent, AddressOf StockQtyDPChangeHandler
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockPriceDPChangeEvent, AddressOf StockPriceDPChangeHandler
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnVATCodeSelectedEvent, AddressOf VATCodeModified
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNomAccountSelectedEvent, AddressOf NomCodeModified
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockUnitSelectedEvent, AddressOf UnitModified
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockCategorySelectedEvent, AddressOf StockCatModified
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockItemSelectedChangeEvent, AddressOf StockSelectionChanged
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockSaveItemEvent, AddressOf saveStockItem
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockSaveAndCloseEvent, AddressOf saveStockItemClose
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockSaveAndNewEvent, AddressOf saveStockItemOpenNew
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnCloseSavedFormEvent, AddressOf CloseSavedForm
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockItemRefreshEvent, AddressOf RefreshStockBinLevels
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnChangeMadeEvent, AddressOf MadeChanges
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnCancelSave, AddressOf CancelChanges
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockCodeTablesChangeEvent, AddressOf UpdateCodes
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockTurnoverChangeEvent, AddressOf UpdateTurnover
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf FormActivate
    End Sub
    ''' <summary>
    ''' Used when a level lacks a bin. With exactly one bin defined, that bin is read from the
    ''' drop-down's cBinList, refreshed, and set on list item 0, after first adding a level when
    ''' addItem is True. With zero or several bins the user is warned and True is returned to stop
    ''' the save.
    ''' </summary>
    Private Function validateStockLevelList(ByVal binCount As Integer, ByVal addItem As Boolean) As Boolean
        Dim mainbin As cBin
        Select Case binCount
            Case 1
                mainbin = New cBin
                ' The row's Index selects the matching cBin from the drop-down's data source list;
                ' the preceding New cBin is replaced at once.
                mainbin = CType(CType(BinDropDown1.cmbBin.DataSource, cBinList)(BinDropDown1.cmbBin.Rows(0).Index), cBin)
                mainbin.Refresh()

                If addItem Then
                    Dim newLevel As New cStockLevel
                    newLevel.Bin = mainbin
                    mStockLevelBObject.Add(newLevel)
                End If

                ' Item 0 is set whichever level triggered the call; when addItem is True the list
                ' was empty, so the added level is item 0.
                mStockLevelBObject.Item(0).Bin = mainbin
                Return False
            Case Else
                MessageBox.Show("A Bin is required for each Stock Item." & vbCrLf & "This Stock Item has not been saved.", "No Bin Entered", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return True
        End Select
    End Function
    ''' <summary>
    ''' Clears any stored appearances, sets border and back colours, and rebinds the grid to the
    ''' level list inside BeginUpdate and EndUpdate so it repaints once.
    ''' </summary>
    Private Sub setupGridStyles()
        ' sets the style for grid
        If grdBinLevels.DisplayLayout.Appearances.Count > 0 Then
            grdBinLevels.DisplayLayout.Appearances.Clear()
        End If

        grdBinLevels.BeginUpdate()

        grdBinLevels.DisplayLayout.Override.CellAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
        grdBinLevels.DisplayLayout.Override.RowAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
        grdBinLevels.DisplayLayout.Appearance.BackColor = System.Drawing.SystemColors.Window

        ' Setting the source to Nothing first makes the grid bind afresh even when the same list
        ' object is assigned again.
        grdBinLevels.DataSource = Nothing
        grdBinLevels.DataSource = mStockLevelBObject

        ' An empty list gets one blank level so the user always has a row to type into.
        If mStockLevelBObject.Count = 0 Then
            AddNewRow()
        End If

        grdBinLevels.EndUpdate()
    End Sub
    ''' <summary>
    ''' Lays out the level columns by upper-cased header caption: Bin Name, Lead Time, Reorder
    ''' Level, Min Level, Current Level and Max Level in that visible order, with every other column
    ''' hidden.
    ''' </summary>
    Private Sub setupGridColumns()
        ' sets the format of the grid

        Dim upperCaption As String
        Dim i, maxIndex As Integer

        ' Band 0 holds the bound level properties plus the unbound Bin Name column added in
        ' InitializeLayout.
        Dim Band As Infragistics.Win.UltraWinGrid.UltraGridBand = grdBinLevels.DisplayLayout.Bands(0)
        maxIndex = Band.Columns.Count
        For i = 0 To maxIndex - 1
            upperCaption = UCase(Band.Columns(i).Header.Caption)
            If upperCaption = "BIN NAME" Then
                Band.Columns(i).Width = 250
                Band.Columns(i).Header.Caption = "Bin Name"
                Band.Columns(i).Header.VisiblePosition = 0
                ' DropDownValidate with the bin drop-down as value list means typed text must
                ' match a listed bin, otherwise the grid raises its Error event, handled in
                ' grdBinLevels_Error.
                Band.Columns(i).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate
                Band.Columns(i).ValueList = BinDropDown1.cmbBin
            Else
                If upperCaption = "LEADTIME" Then
                    Band.Columns(i).Width = 100
                    Band.Columns(i).Header.Caption = "Lead Time"
                    Band.Columns(i).Format = "0"
                    Band.Columns(i).Header.VisiblePosition = 1
                    Band.Columns(i).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                Else
                    If upperCaption = "REORDERLEVEL" Then
                        Band.Columns(i).Width = 100
                        Band.Columns(i).Header.Caption = "Reorder Level"
                        Band.Columns(i).Format = "0.00"
                        Band.Columns(i).Header.VisiblePosition = 2
                        Band.Columns(i).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                    Else
                        If upperCaption = "MINLEVEL" Then
                            Band.Columns(i).Width = 100
                            Band.Columns(i).Header.Caption = "Min Level"
                            Band.Columns(i).Format = "0.00"
                            Band.Columns(i).Header.VisiblePosition = 3
                            Band.Columns(i).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                        Else
                            If upperCaption = "MAXLEVEL" Then
                                Band.Columns(i).Width = 100
                                Band.Columns(i).Header.Caption = "Max level"
                                Band.Columns(i).Format = "0.00"
                                Band.Columns(i).Header.VisiblePosition = 5
                                Band.Columns(i).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                            Else
                                If upperCaption = "CURRENTLEVEL" Then
                                    Band.Columns(i).Format = "0.00"
                                    Band.Columns(i).Header.Caption = "Current Level"
                                    ' Current level is shown but not editable; it only changes
                                    ' through stock movements.
                                    Band.Columns(i).CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
                                    Band.Columns(i).Width = 100
                                    Band.Columns(i).Header.VisiblePosition = 4
                                    Band.Columns(i).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                                Else
                                    ' Includes the bound Bin column and NewRecord, which are still
                                    ' set from code even though hidden.
                                    Band.Columns(i).Hidden = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        Band = Nothing

    End Sub
    ''' <summary>
    ''' For each row: a level with a bin shows that bin's description in Bin Name, a level without
    ''' one gets NewRecord set to True, and a level whose StockID is above 0 has its bin name
    ''' locked. If reading the level throws, the message goes to the console and the row is treated
    ''' as having no bin.
    ''' </summary>
    Private Sub grdBinLevels_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdBinLevels.InitializeRow
        ' set the bin details
        Dim i As Integer

        Try
            ' The row's ListIndex finds its level in the bound cStockLevelList; i stays 0 if the
            ' cast or lookup fails.
            i = CType(CType(grdBinLevels.DataSource, cStockLevelList)(e.Row.ListIndex), cStockLevel).Bin.BinID
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try

        If i > 0 Then
            e.Row.Cells("Bin Name").Value = appFinancials.GetBin(i).Description
        Else
            e.Row.Cells("NewRecord").Value = True
        End If
        Try
            ' A level that already belongs to a stock item cannot have its bin changed; only new
            ' rows can pick a bin.
            If CType(CType(grdBinLevels.DataSource, cStockLevelList)(e.Row.ListIndex), cStockLevel).StockID > 0 Then
                e.Row.Cells("Bin Name").Activation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
            End If
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Adds the unbound Bin Name string column at the end of band 0 and shows it first, turns on
    ''' single-column header sorting and fits columns to the grid width.
    ''' </summary>
    Private Sub grdBinLevels_InitializeLayout1(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdBinLevels.InitializeLayout

        e.Layout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle

        Dim Band As Infragistics.Win.UltraWinGrid.UltraGridBand = grdBinLevels.DisplayLayout.Bands(0)
        Band.Columns.Insert(Band.Columns.Count, "Bin Name")
        Band.Columns("Bin Name").DataType = GetType(String)
        Band.Columns("Bin Name").Header.VisiblePosition = 0
        Band = Nothing

        grdBinLevels.DisplayLayout.AutoFitColumns = True

    End Sub
    ''' <summary>
    ''' Shift with Tab or Enter on the first row's lead time moves focus back to the cost price box
    ''' on the prices control.
    ''' </summary>
    Private Sub grdBinLevels_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdBinLevels.KeyDown
        If Not grdBinLevels.ActiveCell Is Nothing Then
            Select Case e.KeyValue
                Case Keys.Tab, Keys.Enter
                    If e.Shift Then
                        ' The Shift case only acts on list index 0 and the LEADTIME column;
                        ' elsewhere the grid's own navigation runs.
                        If grdBinLevels.ActiveRow.ListIndex = 0 And grdBinLevels.ActiveCell.Column.Key.ToUpper = "LEADTIME" Then
                            StockPrices1.txtCostPrice.Focus()
                        End If
                    Else
                        ' Tab or Enter in MaxLevel on the last row adds a new row once that row
                        ' has a bin.
                        If grdBinLevels.ActiveCell.Row.HasNextSibling() = False And UCase(grdBinLevels.ActiveCell.Column.Key) = "MAXLEVEL" And CType(grdBinLevels.ActiveRow.Cells("Bin").Value, cBin).Description.Length > 0 Then
                            AddNewRow()
                        End If
                    End If
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Appends an empty cStockLevel to the list, then reloads the grid and reruns InitializeRow for
    ''' every row so the new row gets NewRecord and the others keep their bin names.
    ''' </summary>
    Private Sub AddNewRow()
        Dim newLevel As New cStockLevel
        mStockLevelBObject.Add(newLevel)
        grdBinLevels.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.ReloadData)
        grdBinLevels.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.FireInitializeRow)
    End Sub
    ''' <summary>
    ''' Reloads the rows first so Rows.Count and the last row reflect the deletion before the
    ''' blank-row check.
    ''' </summary>
    Private Sub grdBinLevels_AfterRowsDeleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdBinLevels.AfterRowsDeleted
        grdBinLevels.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.ReloadData)
        grdBinLevels.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.FireInitializeRow)
        ' Keeps a blank trailing row for entry after a delete if no rows remain or the last
        ' remaining row already has a bin.
        If grdBinLevels.Rows.Count = 0 OrElse grdBinLevels.GetRow(Infragistics.Win.UltraWinGrid.ChildRow.Last).Cells("Bin Name").Text.Trim.Length > 0 Then
            AddNewRow()
        End If
    End Sub
    ''' <summary>
    ''' Any key typed while the screen is not loading marks the item as changed. Lead time accepts
    ''' only integer characters and the four level columns numeric ones; setting Handled to True
    ''' drops the typed character.
    ''' </summary>
    Private Sub grdBinLevels_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles grdBinLevels.KeyPress
        If Not formLoading Then
            ChangesMade = True
            If Not grdBinLevels.ActiveCell Is Nothing Then
                Select Case grdBinLevels.ActiveCell.Column.Key.Trim.ToUpper
                    Case "LEADTIME"
                        e.Handled = m_oFuncs.ValidateIntegerInputChar(e.KeyChar, False)
                    Case "MAXLEVEL", "MINLEVEL", "CURRENTLEVEL", "REORDERLEVEL"
                        e.Handled = m_oFuncs.ValidateNumericInputChar(e.KeyChar, False)
                End Select
            End If
        End If
    End Sub
    ''' <summary>
    ''' Handles an unknown bin typed into Bin Name, matched by the grid's exact error text. Yes adds
    ''' a bin with that description, saves the list, tells other screens and reloads the app's bin
    ''' lookup; No or Cancel clears the cell. In both cases the grid's own error message is
    ''' cancelled.
    ''' </summary>
    Private Sub grdBinLevels_Error(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ErrorEventArgs) Handles grdBinLevels.Error
        Dim dialogAnswer As Integer

        If e.ErrorText = "Unable to update the data value: Value in the editor is not valid." And grdBinLevels.ActiveCell.Column.Key = "Bin Name" Then

            dialogAnswer = MessageBox.Show("The bin: '" & grdBinLevels.ActiveCell.Text & "' does not exist." & vbCrLf & "Would you like to add this bin?", "Unknown Bin Name", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If dialogAnswer = DialogResult.Yes Then

                ' loop through bin list and compare name
                Dim bin As New cBin(connectionString)
                ' A fresh list is loaded from the database so Update saves the new bin alongside
                ' the stored ones; HasChanged marks it for saving.
                Dim binList As New cBinList
                binList.Populate(connectionString)

                bin.Description = grdBinLevels.ActiveCell.Text
                bin.HasChanged = True
                binList.Add(bin)
                binList.Update()
                ' The code-tables event runs UpdateCodes on each open screen, which repopulates
                ' the bin drop-down used as the column's value list.
                m_Events.FireStockCodeTablesChangeEvent()

                appFinancials.LookupCodes.Bins.Clear()
                appFinancials.LookupCodes.Bins.Populate(connectionString)
            Else
                ' A blank cell leaves the row without a bin, which SaveData later checks.
                grdBinLevels.ActiveCell.Value = ""
            End If
            e.Cancel = True
        End If
    End Sub
    ''' <summary>
    ''' Stops the grid's own error dialog for bad cell data. Other columns get their earlier value
    ''' back.
    ''' </summary>
    Private Sub grdBinLevels_CellDataError(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellDataErrorEventArgs) Handles grdBinLevels.CellDataError
        ' setsthe cell value to nothing to avoid an error
        ' if the lead time is numeric, round the value, falling back to 365 if it cannot be converted
        e.RaiseErrorEvent = False

        If grdBinLevels.ActiveCell.Column.Key.ToUpper = "LEADTIME" Then
            If IsNumeric(grdBinLevels.ActiveCell.Text) Then
                Try
                    ' The text is first converted to Integer, which already rounds: "12.6" becomes
                    ' 13. Numeric text outside the Integer range, such as "99999999999", throws,
                    ' and the cell then gets 365. Leaving and re-entering edit mode shows the
                    ' corrected value.
                    grdBinLevels.ActiveCell.Value = Math.Round(CDec(CType(grdBinLevels.ActiveCell.Text, Integer)))
                Catch
                    grdBinLevels.ActiveCell.Value = 365
                End Try
                grdBinLevels.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)
                grdBinLevels.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
            End If
        Else
            e.RestoreOriginalValue = True
        End If
    End Sub
    ''' <summary>
    ''' On first focus the cursor goes to the first cell of the band in edit mode, so typing starts
    ''' there without a click.
    ''' </summary>
    Private Sub grdBinLevels_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdBinLevels.GotFocus
        If Not gridGotFocus Then
            grdBinLevels.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.FirstCellInBand)
            grdBinLevels.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ActivateCell)
            grdBinLevels.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
            gridGotFocus = True
        End If
    End Sub
    ''' <summary>
    ''' Clearing the flag lets the next GotFocus repeat the first-cell placement.
    ''' </summary>
    Private Sub grdBinLevels_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdBinLevels.Leave
        gridGotFocus = False
    End Sub
    ''' <summary>
    ''' Builds a four-row table of quantity and turnover excluding VAT, rebuilt each time and bound
    ''' to grdTurnover. With no level data only the period names are filled.
    ''' </summary>
    Private Sub PopulateTurnoverGrid()
        ' populates the turnover grid
        Dim ds As DataSet = New DataSet("Turnover Dataset")
        Dim dt As DataTable = New DataTable("Turnover")
        Dim periodColumn As DataColumn = New DataColumn("Period")
        ' Both figures are Doubles; Period is an untyped column that holds the row label.
        Dim vatColumn As DataColumn = New DataColumn("TOVat", GetType(Double))
        Dim qtyColumn As DataColumn = New DataColumn("TOQty", GetType(Double))

        Dim dr As DataRow
        Dim maxIndex As Integer
        Dim dblQtyAT, dblQtyLY, dblQtyTP, dblQtyTY As Double
        Dim dblToAT, dblToLY, dblToTP, dblToTY As Double
        Dim stocklevel As New cStockLevel(connectionString)

        ' clear data from grid
        grdTurnover.DataSource = Nothing

        ' set the table up
        dt.Columns.Add(periodColumn)
        dt.Columns.Add(vatColumn)
        dt.Columns.Add(qtyColumn)

        ' Rows are added in the order This Period, This Year, Last Year, All Time, and the code
        ' below writes to them by those positions 0 to 3.
        ds.Tables.Add(dt)

        ' add the table rows to data table
        dr = dt.NewRow : dr("Period") = "This Period" : dt.Rows.Add(dr)
        dr = dt.NewRow : dr("Period") = "This Year" : dt.Rows.Add(dr)
        dr = dt.NewRow : dr("Period") = "Last Year" : dt.Rows.Add(dr)
        dr = dt.NewRow : dr("Period") = "All Time" : dt.Rows.Add(dr)

        ' With no level data the figure cells stay empty.
        If Not mStockLevelBObject Is Nothing Then
            ' A single cStockLevel is read directly; any other object is treated as a list and
            ' summed per field.
            If UCase(mStockLevelBObject.GetType.Name) = "CSTOCKLEVEL" Then
                ' Each figure is stored unrounded in a Double column, so the column format alone
                ' sets the precision shown. For example, 1.2345 shows as 1.2345 at four-decimal
                ' precision.
                dt.Rows(0)("TOQty") = mStockLevelBObject.QtyTP
                dt.Rows(1)("TOQty") = mStockLevelBObject.QtyTY
                dt.Rows(2)("TOQty") = mStockLevelBObject.QtyLY
                dt.Rows(3)("TOQty") = mStockLevelBObject.QtyAT

                ' DataRow lookup by name falls back to a case-insensitive match, so "TOVAT"
                ' reaches the TOVat column.
                dt.Rows(0)("TOVAT") = mStockLevelBObject.ToTP
                dt.Rows(1)("TOVAT") = mStockLevelBObject.ToTY
                dt.Rows(2)("TOVAT") = mStockLevelBObject.ToLY
                dt.Rows(3)("TOVAT") = mStockLevelBObject.ToAT

            Else
                dblQtyAT = 0
                dblQtyLY = 0
                dblQtyTP = 0
                dblQtyTY = 0
                dblToAT = 0
                dblToLY = 0
                dblToTP = 0
                dblToTY = 0

                ' Each of the eight totals sums one field over every level; for example bins with
                ' QtyTY 3 and 4.5 give 7.5 in the This Year quantity cell.
                maxIndex = mStockLevelBObject.Count

                ' The loop bound is evaluated once before the loop starts, so reusing maxIndex as
                ' the counter still visits each level.
                For maxIndex = 0 To maxIndex - 1
                    stocklevel = mStockLevelBObject.Item(maxIndex)
                    dblQtyAT = dblQtyAT + stocklevel.QtyAT
                    dblQtyLY = dblQtyLY + stocklevel.QtyLY
                    dblQtyTP = dblQtyTP + stocklevel.QtyTP
                    dblQtyTY = dblQtyTY + stocklevel.QtyTY
                    dblToAT = dblToAT + stocklevel.ToAT
                    dblToLY = dblToLY + stocklevel.ToLY
                    dblToTP = dblToTP + stocklevel.ToTP
                    dblToTY = dblToTY + stocklevel.ToTY
                Next

                dt.Rows(0)("TOQty") = dblQtyTP
                dt.Rows(1)("TOQty") = dblQtyTY
                dt.Rows(2)("TOQty") = dblQtyLY
                dt.Rows(3)("TOQty") = dblQtyAT

                dt.Rows(0)("TOVat") = dblToTP
                dt.Rows(1)("TOVat") = dblToTY
                dt.Rows(2)("TOVat") = dblToLY
                dt.Rows(3)("TOVat") = dblToAT
            End If
        End If
        ' Binding happens after all rows are filled, and InitializeRow is fired again for the new
        ' rows.
        grdTurnover.DataSource = ds

        grdTurnover.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.FireInitializeRow)

    End Sub
    ''' <summary>
    ''' Formats turnover columns by position, so the order they were added in PopulateTurnoverGrid
    ''' must stay Period, TOVat, TOQty.
    ''' </summary>
    Private Sub SetupTurnoverGrid()
        ' sets the format of the turnover grid
        grdTurnover.DisplayLayout.Override.CellAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
        grdTurnover.DisplayLayout.Override.RowAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
        grdTurnover.DisplayLayout.Appearance.BackColor = System.Drawing.SystemColors.Window

        ' Column 0 is the period label, 1 the turnover excluding VAT and 2 the quantity; the DP
        ' handlers later replace the formats of 1 and 2.
        Dim Band As Infragistics.Win.UltraWinGrid.UltraGridBand = grdTurnover.DisplayLayout.Bands(0)
        Band.Columns(0).Header.Caption = ""
        Band.Columns(0).Width = 50
        Band.Columns(0).Format = "0.00"
        Band.Columns(1).Header.Caption = "T/O - Exc. VAT"
        Band.Columns(1).Width = 70
        Band.Columns(1).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
        Band.Columns(1).Format = "0.00"
        Band.Columns(2).Header.Caption = "T/O - Quantity"
        Band.Columns(2).Width = 70
        Band.Columns(2).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
        Band.Columns(2).Format = "0.00"
        Band = Nothing

        grdTurnover.DisplayLayout.AutoFitColumns = True

        ' Clicking selects the whole row, and row selectors are hidden; the grid is for display.
        grdTurnover.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        grdTurnover.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False

    End Sub
    ''' <summary>
    ''' Counts levels in the list whose BinID equals binID and returns True when more than one does;
    ''' for example bins 4, 7, 4 checked for 4 give a count of 2.
    ''' </summary>
    Private Function DuplicateBins(ByVal binID As Integer) As Boolean
        Dim counter As Integer
        Dim dupeAlert As Boolean
        Dim localstocklev As cStockLevel
        Dim stocklevelList As cStockLevelList = mStockLevelBObject

        For Each localstocklev In stocklevelList
            If localstocklev.Bin.BinID = binID Then
                counter = counter + 1
            End If
        Next

        ' A single match is the level being checked, so only a second match marks a duplicate.
        If counter > 1 Then
            dupeAlert = True
        End If
        Return dupeAlert
    End Function
    ''' <summary>
    ''' Save from the toolbar for the active screen; after a clean save the grid is rebound and laid
    ''' out again so it shows the saved levels.
    ''' </summary>
    Protected Sub saveStockItem()
        If Not Me.ParentForm Is Nothing Then
            If m_oForms Is Nothing Then m_oForms = New WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                ' The value SaveData returns is not used; errorSaving carries the result.
                SaveData(False)
                If Not errorSaving Then
                    ' Clearing the source here and again in setupGridStyles forces a fresh
                    ' binding.
                    grdBinLevels.DataSource = Nothing
                    grdBinLevels.Visible = False
                    setupGridStyles()
                    setupGridColumns()
                    grdBinLevels.Visible = True
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Saves the active item and, when that succeeds, raises the new-item event and closes this
    ''' screen.
    ''' </summary>
    Protected Sub saveStockItemOpenNew()
        If Not Me.ParentForm Is Nothing Then
            If m_oForms Is Nothing Then m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                SaveData(False)
                If Not errorSaving Then
                    ' The event is raised before the form closes.
                    m_Events.FireStockNewItemEvent()
                    Me.ParentForm.Close()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only prepares for a close: CloseSavedForm does the actual closing once closeForm is True.
    ''' When nothing has changed, closeForm is set without the active-form check.
    ''' </summary>
    Protected Sub saveStockItemClose()
        ' With changes, the save must succeed before closeForm is set; a failed save leaves the
        ' screen open with its edits.
        If ChangesMade Then
            If Not Me.ParentForm Is Nothing Then
                If m_oForms Is Nothing Then m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
                If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then

                    SaveData(False)
                    If Not errorSaving Then
                        closeForm = True
                        ChangesMade = False
                    End If
                End If
            End If
        Else
            closeForm = True
        End If
    End Sub
    ''' <summary>
    ''' Closes the parent form only for the active screen and only after saveStockItemClose has set
    ''' closeForm.
    ''' </summary>
    Protected Sub CloseSavedForm()
        If Not Me.ParentForm Is Nothing Then
            If m_oForms Is Nothing Then m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                If closeForm Then
                    Me.ParentForm.Close()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shared change event: only the screen passing checkIfActive marks itself as changed.
    ''' </summary>
    Protected Sub MadeChanges()
        If Not Me.ParentForm Is Nothing Then
            If m_oForms Is Nothing Then m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                ChangesMade = True
            End If
        End If
    End Sub
    Protected Sub CancelChanges()
        ' Only the active instance reloads its stock object from storage. The controls are not
        ' repopulated here.
        If Not Me.ParentForm Is Nothing Then
            If m_oForms Is Nothing Then m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                If Not mStockBObject Is Nothing Then
                    mStockBObject.Refresh()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Opens a per-bin details screen for the active row, passing the stock object and that row's
    ''' level. The last CreateForm argument is StockID and BinID joined by a slash, for example
    ''' 12/3.
    ''' </summary>
    Private Sub grdBinLevels_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdBinLevels.DoubleClick
        If Not Me.ParentForm Is Nothing Then

            If m_oForms Is Nothing Then m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)

            ' The per-bin control is created before the active-row check, so a double-click with
            ' no row still builds it but opens nothing.
            Dim oStockBin As StockDetailsPerBin = New StockDetailsPerBin(connectionString)
            Dim stocklevel As cStockLevel = New cStockLevel

            If grdBinLevels.ActiveRow Is Nothing Then Exit Sub
            ' The level comes from the bound list by the row's ListIndex, the same object the grid
            ' edits.
            stocklevel = CType(CType(grdBinLevels.DataSource, cStockLevelList)(grdBinLevels.ActiveRow.ListIndex), cStockLevel)


            oStockBin.WindowsManager = m_oForms
            oStockBin.setAppEngine = appFinancials
            oStockBin.setStockBO = mStockBObject
            oStockBin.setStockLevelBO = stocklevel

            oStockBin.Dock = DockStyle.Fill
            m_oForms.CreateForm(oStockBin, "Stock", "Stock Item: " & mStockBObject.Code & " Bin: " & stocklevel.Bin.Description, GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, mStockBObject.StockID & "/" & stocklevel.Bin.BinID, DuplicateFormTypes.Normal)

        End If

    End Sub
    ''' <summary>
    ''' Copies the VAT combo into the stock object for the active screen. A value of Nothing or 0
    ''' clears the VAT code; otherwise the code is looked up by the combo's text. The description
    ''' label follows the combo.
    ''' </summary>
    Protected Sub VATCodeModified()
        If Not Me.ParentForm Is Nothing Then

            If m_oForms Is Nothing Then m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)

            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                ' procedure to update a value in the BO when the VAT combo is modified
                If Not mStockBObject Is Nothing Then
                    If Not formLoading Then ChangesMade = True
                    If Not VatCombo1.cmbVAT.Value Is Nothing And Not VatCombo1.cmbVAT.Value = 0 Then

                        mStockBObject.VatCode = appFinancials.GetVatCode(VatCombo1.cmbVAT.Text)
                    Else
                        mStockBObject.VatCode = Nothing
                    End If
                    lblVATDesc.Text = VatCombo1.VATDescription
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Copies the nominal combo into the stock object: an empty value clears the account, otherwise
    ''' it is looked up by its text.
    ''' </summary>
    Protected Sub NomCodeModified()
        If Not Me.ParentForm Is Nothing Then
            If m_oForms Is Nothing Then m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then


                ' procedure to update a value in the BO when the nom combo is modified
                If Not mStockBObject Is Nothing Then
                    If Not formLoading Then ChangesMade = True
                    If Not NomCodeCombo1.cmbNomCodes.Value Is Nothing Then

                        mStockBObject.NominalAccount = appFinancials.GetNominalAccount(NomCodeCombo1.cmbNomCodes.Text)
                    Else
                        mStockBObject.NominalAccount = Nothing
                    End If
                    lblNomDesc.Text = NomCodeCombo1.NomDescription
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies the unit combo into the stock object, but only when there is text and a value; a
    ''' blank combo leaves the object's unit as it was.
    ''' </summary>
    Protected Sub UnitModified()
        If Not Me.ParentForm Is Nothing Then
            If m_oForms Is Nothing Then m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then

                ' procedure to update a value in the BO when the unit combo is modified
                If Not mStockBObject Is Nothing Then
                    If Not formLoading Then ChangesMade = True
                    If StockUnitsCombo1.cmbUnits.Text.Trim.Length > 0 And Not StockUnitsCombo1.cmbUnits.Value Is Nothing Then
                        mStockBObject.UnitCode = appFinancials.GetStockUnit(StockUnitsCombo1.cmbUnits.Text)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies the category combo into the stock object, clearing it when the combo has no value,
    ''' and updates the category description.
    ''' </summary>
    Protected Sub StockCatModified()
        If Not Me.ParentForm Is Nothing Then
            If m_oForms Is Nothing Then m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then

                ' procedure to update a value in the BO when the category combo is modified
                If Not mStockBObject Is Nothing Then
                    If Not formLoading Then ChangesMade = True
                    If Not StockCategoryCombo1.cmbStockCats.Value Is Nothing Then
                        mStockBObject.Category = appFinancials.GetStockCategory(StockCategoryCombo1.cmbStockCats.Text)
                    Else
                        mStockBObject.Category = Nothing
                    End If
                    lblCategoryDesc.Text = StockCategoryCombo1.StockCatDescription
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' When a bin is picked in the shared bin drop-down, the chosen bin object goes into the hidden
    ''' Bin cell of the active grid row. It only acts when this control is its form's active
    ''' control, on the active screen.
    ''' </summary>
    Protected Sub StockBinSelectedHandler()
        Dim currentBin As New cBin
        If Not Me.ParentForm Is Nothing Then
            If m_oForms Is Nothing Then m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                If Me.ParentForm.ActiveControl Is Me Then

                    currentBin = BinDropDown1.setBinBO
                    grdBinLevels.ActiveRow.Cells("Bin").Value = currentBin
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Applies the quantity decimal places, 0 to 4, to the total box, the four level columns and
    ''' the turnover quantity column; for example 3 gives "#0.000", so 2.5 shows as 2.500. Any other
    ''' value leaves the formats as they are.
    ''' </summary>
    Protected Sub StockQtyDPChangeHandler()
        Dim selectedDP As Integer
        If Not Me.ParentForm Is Nothing Then
            If m_oForms Is Nothing Then m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                selectedDP = Convert.ToInt32(StockDP1.nudQty.Value)
                Select Case selectedDP
                    Case 0

                        txtCurrentLevel.FormatString = "#0"
                        grdBinLevels.DisplayLayout.Bands(0).Columns("ReorderLevel").Format = "#0"
                        grdBinLevels.DisplayLayout.Bands(0).Columns("MinLevel").Format = "#0"
                        grdBinLevels.DisplayLayout.Bands(0).Columns("MaxLevel").Format = "#0"
                        grdBinLevels.DisplayLayout.Bands(0).Columns("CurrentLevel").Format = "#0"

                        grdTurnover.DisplayLayout.Bands(0).Columns("TOQty").Format = "#0"

                    Case 1
                        txtCurrentLevel.FormatString = "#0.0"
                        grdBinLevels.DisplayLayout.Bands(0).Columns("ReorderLevel").Format = "#0.0"
                        grdBinLevels.DisplayLayout.Bands(0).Columns("MinLevel").Format = "#0.0"
                        grdBinLevels.DisplayLayout.Bands(0).Columns("MaxLevel").Format = "#0.0"
                        grdBinLevels.DisplayLayout.Bands(0).Columns("CurrentLevel").Format = "#0.0"

                        grdTurnover.DisplayLayout.Bands(0).Columns("TOQty").Format = "#0.0"

                    Case 2
                        txtCurrentLevel.FormatString = "#0.00"
                        grdBinLevels.DisplayLayout.Bands(0).Columns("ReorderLevel").Format = "#0.00"
                        grdBinLevels.DisplayLayout.Bands(0).Columns("MinLevel").Format = "#0.00"
                        grdBinLevels.DisplayLayout.Bands(0).Columns("MaxLevel").Format = "#0.00"
                        grdBinLevels.DisplayLayout.Bands(0).Columns("CurrentLevel").Format = "#0.00"
                        grdTurnover.DisplayLayout.Bands(0).Columns("TOQty").Format = "#0.00"

                    Case 3
                        txtCurrentLevel.FormatString = "#0.000"
                        grdBinLevels.DisplayLayout.Bands(0).Columns("ReorderLevel").Format = "#0.000"
                        grdBinLevels.DisplayLayout.Bands(0).Columns("MinLevel").Format = "#0.000"
                        grdBinLevels.DisplayLayout.Bands(0).Columns("MaxLevel").Format = "#0.000"
                        grdBinLevels.DisplayLayout.Bands(0).Columns("CurrentLevel").Format = "#0.000"
                        grdTurnover.DisplayLayout.Bands(0).Columns("TOQty").Format = "#0.000"

                    Case 4
                        txtCurrentLevel.FormatString = "#0.0000"
                        grdBinLevels.DisplayLayout.Bands(0).Columns("ReorderLevel").Format = "#0.0000"
                        grdBinLevels.DisplayLayout.Bands(0).Columns("MinLevel").Format = "#0.0000"
                        grdBinLevels.DisplayLayout.Bands(0).Columns("MaxLevel").Format = "#0.0000"
                        grdBinLevels.DisplayLayout.Bands(0).Columns("CurrentLevel").Format = "#0.0000"
                        grdTurnover.DisplayLayout.Bands(0).Columns("TOQty").Format = "#0.0000"

                End Select
            End If
        End If
    End Sub
    ''' <summary>
    ''' Passes the price decimal places to the prices control and applies them to the turnover
    ''' column excluding VAT, again only for 0 to 4.
    ''' </summary>
    Protected Sub StockPriceDPChangeHandler()
        Dim selectedDP As Integer
        If Not Me.ParentForm Is Nothing Then
            If m_oForms Is Nothing Then m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                selectedDP = Convert.ToInt32(StockDP1.nudPrices.Value)
                StockPrices1.setDPPrice = selectedDP
                Select Case selectedDP
                    Case 0
                        grdTurnover.DisplayLayout.Bands(0).Columns("TOVat").Format = "#0"
                    Case 1
                        grdTurnover.DisplayLayout.Bands(0).Columns("TOVat").Format = "#0.0"
                    Case 2
                        grdTurnover.DisplayLayout.Bands(0).Columns("TOVat").Format = "#0.00"
                    Case 3
                        grdTurnover.DisplayLayout.Bands(0).Columns("TOVat").Format = "#0.000"
                    Case 4
                        grdTurnover.DisplayLayout.Bands(0).Columns("TOVat").Format = "#0.0000"
                End Select
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads the selected stock item into the active screen and stores its StockID as the parent
    ''' form's GUID.
    ''' </summary>
    Protected Sub StockSelectionChanged(ByVal StockItem As Object)
        If Not Me.ParentForm Is Nothing Then
            If m_oForms Is Nothing Then m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                ' The cast result goes back into the Object parameter, so StockID below is read
                ' late-bound.
                StockItem = CType(StockItem, cStock)
                loadNewStockItem(StockItem)
                CType(Me.ParentForm, GenericForm).GUID = StockItem.StockID
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reloads the levels only when the event's StockID is this screen's item, clearing and
    ''' refilling the same list object before rebinding the grid and totalling again.
    ''' </summary>
    Protected Sub RefreshStockBinLevels(ByVal StockID As Integer)

        ' There is no active-form check, so every open screen showing this item refreshes.
        If mStockBObject.StockID = StockID Then
            mStockLevelBObject.Clear()
            mStockLevelBObject.PopulateByItem(connectionString, mStockBObject.StockID)
            grdBinLevels.Visible = False
            setupGridStyles()
            setupGridColumns()
            grdBinLevels.Visible = True
            calcCurrentLevel()
        End If

    End Sub
    ''' <summary>
    ''' Repopulates the bin, category and unit lists after code tables change; the VAT and nominal
    ''' combos are not touched here.
    ''' </summary>
    Protected Sub UpdateCodes()
        BinDropDown1.Populate()
        StockCategoryCombo1.Populate()
        StockUnitsCombo1.Populate()
    End Sub
    Protected Sub UpdateTurnover()
        ' This has no stock or active-form check, so every open instance reads its levels again.
        ' Only the stored current level and turnover, which goods in and out and invoices move,
        ' are taken into the levels shown, so unsaved edits of the other fields and unsaved rows
        ' stay.
        Dim storedLevels As New cStockLevelList
        storedLevels.PopulateByItem(connectionString, mStockBObject.StockID)
        ' Levels are matched by BinID, and each stored level is merged into every shown level with
        ' the same bin. Shown levels with no stored match, such as a new row, are left alone.
        For Each stored As cStockLevel In storedLevels
            For Each shown As cStockLevel In mStockLevelBObject
                If shown.Bin.BinID = stored.Bin.BinID Then
                    CommonStockFuncs.TakePostedFigures(shown, stored)
                End If
            Next
        Next

        ' Only the turnover table is rebuilt here; the bin grid stays as it is.
        PopulateTurnoverGrid()

    End Sub

    ''' <summary>
    ''' Runs only when the activated form is this control's parent. The first activation loads the
    ''' stock toolbar and keeps its tool collections; later ones rebuild the toolbar from those
    ''' saved collections.
    ''' </summary>
    Protected Sub FormActivate(ByVal ActiveForm As Form)
        Dim activeLoad As CommonStockFuncs = New CommonStockFuncs(appFinancials)
        If Not Me.ParentForm Is Nothing Then
            If ActiveForm Is Me.ParentForm Then

                If localToolbarCreated Then
                    activeLoad.CreateSpecificToolbar(ToolsToInsert, Nothing, NewPopupButtonsToInsert, CommonStockFuncs.stockToolbar, CommonStockFuncs.stockToolbarManager)
                Else
                    activeLoad.LoadStockToolbar(CommonStockFuncs.stockToolbar, CommonStockFuncs.stockToolbarManager, CommonStockFuncs.FormType.StockItemExisting)
                    ' The DP handlers skip a screen whose form is not yet active, and Mono activates it only
                    ' after Load, so the decimal places loaded then are applied here.
                    StockPriceDPChangeHandler()
                    StockQtyDPChangeHandler()
                    ToolsToInsert = activeLoad.collToolsToInsert
                    NewPopupButtonsToInsert = activeLoad.collPopupButtonsToInsert

                    localToolbarCreated = True
                End If

            End If
        End If
        ' The helper object is only needed during this call.
        activeLoad = Nothing
    End Sub
    ''' <summary>
    ''' Maps the typed alternative supplier code to a supplier in suppList by exact, trimmed match.
    ''' Blank text clears the supplier, while a code with no match leaves the previous supplier in
    ''' place.
    ''' </summary>
    Private Sub cmbAltSupp_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAltSupp.TextChanged
        Dim i As Integer

        If Not mStockBObject Is Nothing Then
            If Not formLoading Then ChangesMade = True
            If Len(cmbAltSupp.Text) > 0 Then
                For i = 0 To suppList.Count - 1
                    If suppList(i).Code = Trim(cmbAltSupp.Text) Then
                        mStockBObject.AlternativeSupplier = suppList(i)
                        Exit For
                    End If
                Next
            Else
                mStockBObject.AlternativeSupplier = Nothing
            End If
        End If

    End Sub
    ''' <summary>
    ''' Shows the chosen supplier's name beside the combo, or blanks it when no row is selected.
    ''' </summary>
    Private Sub cmbAltSupp_RowSelected(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowSelectedEventArgs) Handles cmbAltSupp.RowSelected
        If Not e.Row Is Nothing Then
            lblAltSuppName.Text = e.Row.Cells("Name").Text
        Else
            lblAltSuppName.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Sizes the code and name columns to the visible rows and resets the combo to show codes
    ''' before the list opens.
    ''' </summary>
    Private Sub cmbAltSupp_BeforeDropDown(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmbAltSupp.BeforeDropDown
        cmbAltSupp.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns("Code").PerformAutoResize(Infragistics.Win.UltraWinGrid.PerformAutoSizeType.VisibleRows)
        cmbAltSupp.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns("Name").PerformAutoResize(Infragistics.Win.UltraWinGrid.PerformAutoSizeType.VisibleRows)
        SetDisplayMember(cmbAltSupp, "CODE")
    End Sub
    ''' <summary>
    ''' A width of -1 lets the drop-down size itself, and DropDownList style allows only listed
    ''' suppliers.
    ''' </summary>
    Private Sub cmbAltSupp_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles cmbAltSupp.InitializeLayout
        cmbAltSupp.DropDownWidth = -1
        cmbAltSupp.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDownList
    End Sub
    Private Sub cmbMainSupp_BeforeDropDown(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmbMainSupp.BeforeDropDown
        cmbMainSupp.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns("Code").PerformAutoResize(Infragistics.Win.UltraWinGrid.PerformAutoSizeType.VisibleRows)
        cmbMainSupp.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns("Name").PerformAutoResize(Infragistics.Win.UltraWinGrid.PerformAutoSizeType.VisibleRows)
        SetDisplayMember(cmbMainSupp, "CODE")
    End Sub
    Private Sub cmbMainSupp_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles cmbMainSupp.InitializeLayout
        cmbMainSupp.DropDownWidth = -1
        cmbMainSupp.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDownList
    End Sub
    Private Sub cmbMainSupp_RowSelected(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowSelectedEventArgs) Handles cmbMainSupp.RowSelected
        ' display the appropriate data in the name field upon a selection in the combo
        If Not e.Row Is Nothing Then
            lblMainSuppName.Text = e.Row.Cells("Name").Text
        Else
            lblMainSuppName.Text = ""
        End If
    End Sub
    Private Sub cmbMainSupp_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMainSupp.TextChanged
        Dim i As Integer

        If Not mStockBObject Is Nothing Then
            If Not formLoading Then ChangesMade = True
            If Len(cmbMainSupp.Text) > 0 Then
                For i = 0 To suppList.Count - 1
                    If suppList(i).Code = Trim(cmbMainSupp.Text) Then
                        mStockBObject.MainSupplier = suppList(i)
                        Exit For
                    End If
                Next
            Else
                mStockBObject.MainSupplier = Nothing
            End If
        End If
    End Sub
    Private Sub cmbMainSupp_AfterCloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMainSupp.AfterCloseUp
        SetDisplayMember(cmbMainSupp, "CODE")
    End Sub
    ''' <summary>
    ''' F8 toggles whether the combo displays the supplier's code or its name.
    ''' </summary>
    Private Sub cmbMainSupp_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbMainSupp.KeyDown
        If e.KeyCode = Keys.F8 Then
            If cmbMainSupp.DisplayMember = "CODE" Then
                SetDisplayMember(cmbMainSupp, "NAME")
            Else
                SetDisplayMember(cmbMainSupp, "CODE")
            End If
        End If
    End Sub
    ''' <summary>
    ''' The display always goes back to codes on leaving, so cmbMainSupp_TextChanged sees a code.
    ''' </summary>
    Private Sub cmbMainSupp_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMainSupp.Leave
        SetDisplayMember(cmbMainSupp, "CODE")
    End Sub
    Private Sub cmbAltSupp_AfterCloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAltSupp.AfterCloseUp
        SetDisplayMember(cmbAltSupp, "CODE")
    End Sub
    Private Sub cmbAltSupp_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbAltSupp.KeyDown
        If e.KeyCode = Keys.F8 Then
            If cmbAltSupp.DisplayMember = "CODE" Then
                SetDisplayMember(cmbAltSupp, "NAME")
            Else
                SetDisplayMember(cmbAltSupp, "CODE")
            End If
        End If
    End Sub
    Private Sub cmbAltSupp_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAltSupp.Leave
        SetDisplayMember(cmbAltSupp, "CODE")
    End Sub
    ''' <summary>
    ''' Sets the combo's display member and marks the shown column as sorted ascending, clearing the
    ''' mark on the other. Any key other than "CODE" is treated as NAME.
    ''' </summary>
    Private Sub SetDisplayMember(ByVal comboBox As Infragistics.Win.UltraWinGrid.UltraCombo, ByVal columnKey As String)
        If columnKey = "CODE" Then
            comboBox.DisplayMember = "CODE"
            comboBox.DisplayLayout.Bands(0).Columns("CODE").SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
            comboBox.DisplayLayout.Bands(0).Columns("NAME").SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.None
        Else
            comboBox.DisplayMember = "NAME"
            comboBox.DisplayLayout.Bands(0).Columns("NAME").SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
            comboBox.DisplayLayout.Bands(0).Columns("CODE").SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.None
        End If
    End Sub
    ''' <summary>
    ''' Checks min, max and reorder levels against each other before a cell keeps its new value.
    ''' When the user opts to edit again the update is cancelled and the cell is kept in invalidCell
    ''' for SaveData and the focus handlers.
    ''' </summary>
    Private Sub grdBinLevels_BeforeCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeCellUpdateEventArgs) Handles grdBinLevels.BeforeCellUpdate
        Select Case UCase(e.Cell.Column.Key)
            Case "MINLEVEL"
                If Not ValidateMinLevel(e) Then
                    invalidCell = e.Cell
                End If
            Case "MAXLEVEL"
                If Not ValidateMaxLevel(e) Then
                    invalidCell = e.Cell
                End If
            Case "REORDERLEVEL"
                If Not ValidateReorderLevel(e) Then
                    invalidCell = e.Cell
                End If

        End Select
    End Sub
    ''' <summary>
    ''' If a cell has been flagged invalid, this cancels leaving it, makes it active again in edit
    ''' mode, and clears the flag.
    ''' </summary>
    Private Sub grdBinLevels_BeforeCellDeactivate(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        If Not invalidCell Is Nothing Then
            e.Cancel = True
            grdBinLevels.ActiveCell = invalidCell
            grdBinLevels.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
            invalidCell = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Same return to the flagged cell as on deactivation, triggered on key release with the key
    ''' marked as handled.
    ''' </summary>
    Private Sub grdBinLevels_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If Not invalidCell Is Nothing Then
            e.Handled = True
            grdBinLevels.ActiveCell = invalidCell
            grdBinLevels.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
            invalidCell = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Same return to the flagged cell, triggered on mouse release.
    ''' </summary>
    Private Sub grdBinLevels_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Not invalidCell Is Nothing Then
            grdBinLevels.ActiveCell = invalidCell
            grdBinLevels.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
            invalidCell = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Warns when the new minimum exceeds the row's reorder level; for example min 10 with reorder
    ''' 5. Yes cancels the update and returns False; No keeps the value and returns True.
    ''' </summary>
    Private Function ValidateMinLevel(ByVal e As Infragistics.Win.UltraWinGrid.BeforeCellUpdateEventArgs) As Boolean
        If e.NewValue > grdBinLevels.ActiveRow.Cells("ReorderLevel").Value Then
            If MessageBox.Show("The reorder level is less than the Minimum Level." & vbCrLf & "Do you wish to edit this value?", "Stock Levels", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                e.Cancel = True
                Return False
            Else
                Return True
            End If
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Checks the new maximum first against the reorder level, then against the minimum; for
    ''' example max 4 with reorder 5 warns on the first test. Only one warning can show per edit.
    ''' </summary>
    Private Function ValidateMaxLevel(ByVal e As Infragistics.Win.UltraWinGrid.BeforeCellUpdateEventArgs) As Boolean
        If e.NewValue < grdBinLevels.ActiveRow.Cells("ReorderLevel").Value Then
            If MessageBox.Show("The reorder level is greater than the Maximum Level." & vbCrLf & "Do you wish to edit this value?", "Stock Levels", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                e.Cancel = True
                Return False
            Else
                Return True
            End If
        Else
            If e.NewValue < grdBinLevels.ActiveRow.Cells("MinLevel").Value Then
                If MessageBox.Show("The Maximum level is less than the Minimum Level." & vbCrLf & "Do you wish to edit this value?", "Stock Levels", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                    e.Cancel = True
                    Return False
                Else
                    Return True
                End If
            Else
                Return True
            End If
        End If
    End Function
    ''' <summary>
    ''' Checks the new reorder level only when min and max are both nonzero; for example min 2, max
    ''' 10 and reorder 12 warns that it is above the maximum.
    ''' </summary>
    Private Function ValidateReorderLevel(ByVal e As Infragistics.Win.UltraWinGrid.BeforeCellUpdateEventArgs) As Boolean
        If grdBinLevels.ActiveRow.Cells("MinLevel").Value <> 0 And grdBinLevels.ActiveRow.Cells("MaxLevel").Value <> 0 Then
            If e.NewValue > grdBinLevels.ActiveRow.Cells("MaxLevel").Value Then
                If MessageBox.Show("The reorder level is greater than the Maximum Level." & vbCrLf & "Do you wish to edit this value?", "Stock Levels", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                    e.Cancel = True
                    Return False
                Else
                    Return True
                End If
            Else
                If e.NewValue < grdBinLevels.ActiveRow.Cells("MinLevel").Value Then
                    If MessageBox.Show("The reorder level is less than the Minimum Level." & vbCrLf & "Do you wish to edit this value?", "Stock Levels", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                        e.Cancel = True
                        Return False
                    Else
                        Return True
                    End If
                Else
                    Return True
                End If
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' MyBase.OnLoad raises Load, so StockDetailsExisting_Load finishes its grid setup before the
    ''' shared grid style is applied.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(grdBinLevels)
    End Sub
End Class
