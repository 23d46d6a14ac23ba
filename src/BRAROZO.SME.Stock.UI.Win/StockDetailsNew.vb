' Edits a new stock item. The item and its list of bin stock levels are bound to child controls
' and an editable bin grid, with defaults taken from the app engine. The caller must set
' setAppEngine, setStockBO and setStockLevelBO before Load, because Load reads the connection
' string, the defaults and both objects. Selection and save events are shared across the
' application, so each handler first asks checkIfActive whether this screen's form is the active
' one before it updates the stock object. SaveData validates the code, the description, pending
' grid edits and the bins, then saves the stock item and each level that has a bin. invalidCell is
' shared between BeforeCellUpdate and the deactivate, key and mouse handlers, which send the user
' back to a rejected cell.
Imports Infragistics.Win.UltraWinGrid
Imports BRAROZO.SME.Financials.Win.WinManager

''' <summary>
''' The stock and stock-level objects are held as Object, so members such as Save, Code, StockID,
''' Count and Item are resolved late, at run time.
''' </summary>
Public Class StockDetailsNew

#Region " Class Members "
  ''' <summary>
  ''' The stock item being created. The child controls, the change handlers and SaveData all read or
  ''' write this one instance; resetForm replaces it with a fresh object.
  ''' </summary>
  Private mStockBObject As Object
  ''' <summary>
  ''' The stock-level list bound to grdBinLevels. AddNewRow appends a blank level to it,
  ''' DuplicateBins casts it to cStockLevelList, and SaveData saves the levels in it by index.
  ''' </summary>
  Private mStockLevelBObject As Object
  ''' <summary>
  ''' One supplier list serves as the DataSource of both supplier combos. Load fills it once, and
  ''' the TextChanged handlers search it by code.
  ''' </summary>
  Private suppList As New BRAROZO.SME.Contact.cSupplierList
  ''' <summary>
  ''' Copied from the engine's ConnectionBroker when setAppEngine is assigned; stays unset until
  ''' then, and Load passes it on to child controls and lists.
  ''' </summary>
  Private connectionString As String
  Private appFinancials As BRAROZO.SME.Financials.BusinessLogic.appEngine
  ''' <summary>
  ''' Used only to raise events through FireStockItemChangeEvent and FireStockCodeTablesChangeEvent;
  ''' this screen receives events through the AddHandler calls in New.
  ''' </summary>
  Private WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events
  ''' <summary>
  ''' Set by the change handlers once loading has finished, and cleared after Load, after a
  ''' successful save and after the toolbar's first activation; callers read it to find unsaved
  ''' edits.
  ''' </summary>
  Public ChangesMade As Boolean

  ''' <summary>
  ''' The stock defaults are read once by LoadStockDefaults and written to the controls by
  ''' PopulateFieldsWithDefaults; defaultBin is also written into any grid row whose Bin Name is
  ''' empty.
  ''' </summary>
  Private defaultNomCode As String
  Private defaultVATCode As Integer
  Private defaultDPQty As Integer
  Private defaultDPPrice As Integer
  Private defaultCat As String
  Private defaultUnit As String
  Private defaultBin As String
  Private m_oForms As finWindowsManager
  ''' <summary>
  ''' Set by saveStockItemClose after a successful save; CloseSavedForm closes the parent form only
  ''' while it is True.
  ''' </summary>
  Private closeForm As Boolean
  Private m_oFuncs As New BRAROZO.SME.Functions.Functions
  ''' <summary>
  ''' Carries SaveData's outcome: callers run SaveData(False), then read this flag to decide whether
  ''' to close, reopen or reset the form.
  ''' </summary>
  Public errorSaving As Boolean
  ''' <summary>
  ''' False until the first activation of the parent form loads the toolbar; after that, activations
  ''' rebuild the toolbar from the two collections below.
  ''' </summary>
  Private localToolbarCreated As Boolean

  ''' <summary>
  ''' Filled from CommonStockFuncs on the first activation and passed back to CreateSpecificToolbar
  ''' on later ones.
  ''' </summary>
  Private ToolsToInsert As New Collection
  Private NewPopupButtonsToInsert As New Collection

  ''' <summary>
  ''' True while the form is built, so value changes raised during construction and population do
  ''' not mark ChangesMade; New clears it, and Load sets it again while it fills the controls.
  ''' </summary>
  Private formLoading As Boolean = True
  ''' <summary>
  ''' Lets grdBinLevels_GotFocus jump to the first cell only once per visit; grdBinLevels_Leave
  ''' clears it.
  ''' </summary>
  Private gridGotFocus As Boolean
#End Region

  ''' <summary>
  ''' The events are shared, so every open stock screen receives each of them; that is why the
  ''' handlers test checkIfActive. The Disposed handler removes the same delegates, and the two
  ''' lists must be kept in step, or a disposed control keeps receiving events.
  ''' </summary>
  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockBinSelectedEvent, AddressOf StockBinSelectedHandler
    AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockQtyDPChangeEvent, AddressOf StockQtyDPChangeHandler
    AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockPriceDPChangeEvent, AddressOf StockPriceDPChangeHandler
    AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnVATCodeSelectedEvent, AddressOf VATCodeModified
    AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNomAccountSelectedEvent, AddressOf NomCodeModified
    AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockUnitSelectedEvent, AddressOf UnitModified
    AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockCategorySelectedEvent, AddressOf StockCatModified
    AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockSaveItemEvent, AddressOf saveStockItem
    AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockSaveAndCloseEvent, AddressOf saveStockItemClose
    AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockSaveAndNewEvent, AddressOf saveStockItemOpenNew
    AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCloseSavedFormEvent, AddressOf CloseSavedForm
    AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnChangeMadeEvent, AddressOf MadeChanges
    AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockCodeTablesChangeEvent, AddressOf UpdateCodes
    AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf FormActivate

    ' Cleared so that handlers fired by user edits before Load can mark changes; Load raises it
    ' again around its own population.
    formLoading = False

  End Sub

  ''' <summary>
  ''' The window manager used to open forms. The handlers create one from the grandparent form when
  ''' this is still Nothing.
  ''' </summary>
  Public Property WindowsManager() As finWindowsManager
    Get
      Return m_oForms
    End Get
    Set(ByVal Value As finWindowsManager)
      m_oForms = Value
    End Set
  End Property

  ''' <summary>
  ''' Assigning a non-Nothing engine also caches its connection string and hands the engine to the
  ''' four code combos; assigning Nothing only clears the field and leaves the combos and the
  ''' connection string as they were.
  ''' </summary>
  Public Property setAppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine
    Get
      Return appFinancials
    End Get
    Set(ByVal Value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
      appFinancials = Value
      If Not appFinancials Is Nothing Then
        connectionString = appFinancials.ConnectionBroker
        StockCategoryCombo1.setAppEngine = appFinancials     'setting the user control combos
        VatCombo1.setAppEngine = appFinancials
        NomCodeCombo1.setAppEngine = appFinancials
        StockUnitsCombo1.setAppEngine = appFinancials
      End If
    End Set
  End Property

  ''' <summary>
  ''' Stores the reference it is given. Load and populateFields read this field, so it must be set
  ''' before Load.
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
  ''' The list assigned here becomes the grid's DataSource in setupGridStyles, and AddNewRow calls
  ''' its Add, so it must be set before Load.
  ''' </summary>
  Public Property setStockLevelBO() As Object
    Get
      Return mStockLevelBObject
    End Get
    Set(ByVal Value As Object)
      mStockLevelBObject = Value
    End Set
  End Property

#Region " Events "

  ''' <summary>
  ''' The order matters. Defaults are loaded before PopulateFieldsWithDefaults writes them. The
  ''' turnover table is built before SetupTurnoverGrid indexes its columns. setupGridStyles binds
  ''' the level list and adds a blank row before setupGridColumns styles the columns and before the
  ''' default bin is written into the first row.
  ''' </summary>
  Private Sub StockDetails_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
    Dim oCtrl As Control
    Dim intCol As Integer
    Dim strColKey As String

    'Link to help file
    Me.HelpProvider1.HelpNamespace = Application.StartupPath + "\bkhelp.chm"
    ' Only the direct child controls get the help keyword; controls nested inside them are not
    ' visited.
    For Each oCtrl In Controls
      'Setting Help file keyword for this control
      Me.HelpProvider1.SetHelpKeyword(oCtrl, "stock_record.htm")
      Me.HelpProvider1.SetHelpNavigator(oCtrl, HelpNavigator.Topic)
    Next

    ' Suppresses ChangesMade in the handlers that fire while the controls below are filled; it is
    ' cleared again just before ChangesMade is reset.
    formLoading = True
    LoadStockDefaults()
    BinDropDown1.setAppEngine = appFinancials
    StockCodeDesc1.connectString = connectionString

    'Suppliers
    suppList.Populate(connectionString)
    cmbMainSupp.DataSource = suppList
    cmbMainSupp.ValueMember = "Code"
    With cmbMainSupp.DisplayLayout.Bands(0)
      ' Column keys are compared in upper case, so "Code" and "NAME" both match. Code is shown
      ' first at width 100, Name second at width 300, and every other supplier column is hidden.
      For intCol = 0 To .Columns.Count - 1
        strColKey = UCase(.Columns(intCol).Key)
        Select Case strColKey
          Case "CODE"
            .Columns(intCol).Width = 100
            .Columns(intCol).Header.VisiblePosition = 0
          Case "NAME"
            .Columns(intCol).Width = 300
            .Columns(intCol).Header.VisiblePosition = 1
          Case Else
            .Columns(intCol).Hidden = True
        End Select
      Next
    End With

    ' The alternative supplier combo gets the same list instance and the same column layout as the
    ' main one.
    cmbAltSupp.DataSource = suppList
    cmbAltSupp.ValueMember = "Code"
    With cmbAltSupp.DisplayLayout.Bands(0)
      For intCol = 0 To .Columns.Count - 1
        strColKey = UCase(.Columns(intCol).Key)
        Select Case strColKey
          Case "CODE"
            .Columns(intCol).Width = 100
            .Columns(intCol).Header.VisiblePosition = 0
          Case "NAME"
            .Columns(intCol).Width = 300
            .Columns(intCol).Header.VisiblePosition = 1
          Case Else
            .Columns(intCol).Hidden = True
        End Select
      Next
    End With

    ' Both grids are populated and styled while formLoading is still True.
    PopulateTurnoverGrid()
    SetupTurnoverGrid()
    populateFields()
    setupGridStyles()
    setupGridColumns()
    PopulateFieldsWithDefaults()
    ' Cleared after population so that values written during Load do not count as user edits.
    formLoading = False
    ChangesMade = False

  End Sub

  ''' <summary>
  ''' Passes the same stock object to the code, prices and decimal-places controls, and tells each
  ''' one to load its fields from it.
  ''' </summary>
  Private Sub populateFields()
    StockCodeDesc1.setStockBO = mStockBObject
    StockCodeDesc1.LoadStockCode()
    StockPrices1.setStockBO = mStockBObject
    StockPrices1.LoadStockPrices()
    StockDP1.setStockBO = mStockBObject
    StockDP1.LoadStockDP()
  End Sub

  ''' <summary>
  ''' Prepares the screen for a further new item after a save. It binds new empty stock and level
  ''' objects, clears the combo texts, rebinds the grid (which adds a fresh blank row) and reapplies
  ''' the defaults. formLoading is not raised here, so saveStockItemOpenNew clears ChangesMade
  ''' afterwards.
  ''' </summary>
  Private Sub resetForm()

    ' The new stock object gets the connection string, but the new level list is created without
    ' one; SaveData sets ConnectionBroker on each level before it saves it.
    Dim tmpStock As New BRAROZO.SME.Stock.cStock(connectionString)
    Dim tmpStockLevels As New BRAROZO.SME.Stock.cStockLevelList
    Dim tmpSupp As New BRAROZO.SME.Contact.cSupplier

    setStockBO = tmpStock
    setStockLevelBO = tmpStockLevels

    StockCategoryCombo1.cmbStockCats.ResetText()
    VatCombo1.cmbVAT.ResetText()
    NomCodeCombo1.cmbNomCodes.ResetText()
    StockUnitsCombo1.cmbUnits.ResetText()
    cmbMainSupp.ResetText()
    ' Setting Value to DBNull clears the selection as well as the text, so TextChanged sets the
    ' supplier to Nothing on the new stock object.
    cmbMainSupp.Value = DBNull.Value
    cmbAltSupp.ResetText()
    cmbAltSupp.Value = DBNull.Value
    setupGridStyles()
    setupGridColumns()
    populateFields()
    PopulateFieldsWithDefaults()

  End Sub

#End Region

#Region " Public Procedures "
  ''' <summary>
  ''' With bTestExists True, it saves nothing and returns OpenExisting. With False, it validates,
  ''' saves and reports the result only through errorSaving. The checks run in order: code present,
  ''' description present, no duplicate code, pending grid edit accepted, at least one bin defined,
  ''' bins valid and not repeated. The first failure stops the save.
  ''' </summary>
  Public Function SaveData(ByVal bTestExists As Boolean) As BRAROZO.SME.SaveReturnEnum
    Dim binCount As Integer
    Dim n As Integer
    Dim bDuplicateBin As Boolean
    Dim intListCount As Integer
    Dim oTempLevel As BRAROZO.SME.Stock.cStockLevel
    Dim binMissing As Boolean

    If bTestExists = False Then

      ' This level object is replaced by the list items in the loops below before it is used.
      oTempLevel = New BRAROZO.SME.Stock.cStockLevel(connectionString)
      errorSaving = False
      Try
        If StockCodeDesc1.txtCode.Text.Length = 0 Then
          System.Windows.Forms.MessageBox.Show("You have not entered a Stock Code.", "Save Stock", MessageBoxButtons.OK, MessageBoxIcon.Error)
          errorSaving = True
        ElseIf StockCodeDesc1.txtDesc.Text.Length = 0 Then
          System.Windows.Forms.MessageBox.Show("You have not entered a Stock Description.", "Save Stock", MessageBoxButtons.OK, MessageBoxIcon.Error)
          errorSaving = True
        ElseIf StockCodeDesc1.CheckForDuplicates = True Then
          errorSaving = True
        Else
          ' Cleared first so that only a rejection raised when the pending edit is committed
          ' counts. ExitEditMode commits the edit, and BeforeCellUpdate sets invalidCell if a
          ' level validator refuses it.
          invalidCell = Nothing
          'end the current edit operation
          grdBinLevels.PerformAction(UltraGridAction.ExitEditMode)
          'if we have errors then do not save
          If invalidCell Is Nothing Then
            ' The rows of the bin drop-down are the bins defined in the code tables, so zero rows
            ' means no bin can be assigned at all.
            binCount = BinDropDown1.cmbBin.Rows.Count
            If binCount = 0 Then
              System.Windows.Forms.MessageBox.Show("A Bin is required for each Stock Item." & vbCrLf & "No Bins have been entered, so please add one in Stock Code Tables.", "No Bin Entered", MessageBoxButtons.OK, MessageBoxIcon.Warning)
              ' With no bins defined, the save is blocked and the stock code tables are opened, so
              ' the user can add a bin before saving again.
              Dim CodeTables As New StockCodes

              ' Use current window manager if app has a Windows Interface
              If m_oForms Is Nothing Then
                ' The grandparent form is passed to the window manager, as in every handler here;
                ' this assumes the control sits on a form that itself has a parent form.
                m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
              End If
              errorSaving = True
              CodeTables.Dock = DockStyle.Fill
              CodeTables.WindowsManager = m_oForms
              CodeTables.setAppEngine = appFinancials
              m_oForms.CreateForm(CodeTables, "Stock", "View Stock Codes", GenericForm.genTabs.Advanced, GenericForm.genTabs.ShowAllTabs, "Code Tables", BRAROZO.SME.DuplicateFormTypes.None)
              ' Tabs(1) is the second tab of the code tables screen, chosen so the user lands
              ' directly on it.
              CodeTables.tabCodeTables.ActiveTab = CodeTables.tabCodeTables.Tabs(1)

            Else
              ' Count is read late-bound from the level list and converted to Integer for the
              ' loops below.
              intListCount = CType(mStockLevelBObject.Count, Integer)
              ' An empty level list gets a level created for it when exactly one bin exists
              ' (addItem True). The count is then read again, because validateStockLevelList may
              ' have added an item.
              If intListCount = 0 Then
                binMissing = validateStockLevelList(binCount, True)
                intListCount = CType(mStockLevelBObject.Count, Integer)
              Else
                n = 0

                ' Stops at the first row that settles the outcome: the list is exhausted, a
                ' blank-bin row fails the bin check, or a bin is found twice. binMissing set to
                ' True here means the save must be blocked.
                Do Until (n = intListCount Or binMissing = True Or bDuplicateBin = True)
                  ' Example: levels with bins 5 and 0, where the second is the trailing blank row.
                  ' At n=0, DuplicateBins(5) finds one match and returns False. At n=1, the BinID
                  ' is 0, but the count is 2 and the last grid row has no next sibling, so it is
                  ' skipped. The loop ends at n=2 and the save proceeds.
                  oTempLevel = mStockLevelBObject.Item(n)

                  If oTempLevel.Bin.BinID = 0 Then
                    ' A blank bin counts as missing only when it is the sole level or is not the
                    ' last grid row; the last row is the blank entry row that AddNewRow adds.
                    If intListCount = 1 Or grdBinLevels.Rows(n).HasNextSibling Then
                      binMissing = validateStockLevelList(binCount, False)
                    End If
                  Else
                    bDuplicateBin = DuplicateBins(oTempLevel.Bin.BinID)
                  End If
                  n = n + 1
                Loop
              End If
              ' A repeated bin blocks the save even when the other checks passed.
              If bDuplicateBin = True Then
                errorSaving = True
                System.Windows.Forms.MessageBox.Show("A duplicate Bin has been entered, this needs to be removed.", "Duplicate Bin", MessageBoxButtons.OK, MessageBoxIcon.Error)
              Else
                If binMissing = False Then
                  ' The stock item is saved first so that its StockID can be written into each
                  ' level below.
                  mStockBObject.Save()
                  For n = 0 To intListCount - 1

                    oTempLevel = mStockLevelBObject.Item(n)
                    oTempLevel.ConnectionBroker = connectionString
                    ' Levels with an empty bin description, such as the trailing blank row, are
                    ' skipped and never saved.
                    If oTempLevel.Bin.Description.Trim.Length > 0 Then
                      oTempLevel.StockID = mStockBObject.StockID
                      ' Every level saved here is flagged as a new record, since this screen only
                      ' creates stock items.
                      oTempLevel.NewRecord = True
                      oTempLevel.Save()
                    End If
                  Next

                  ' Notifies other open screens that stock items have changed; ChangesMade is then
                  ' cleared, because the edits are stored.
                  m_Events.FireStockItemChangeEvent()
                  ChangesMade = False
                Else
                  errorSaving = True
                End If
              End If

            End If
          Else
            ' A level validator refused the pending edit, so the grid returns to that cell in edit
            ' mode and the save is abandoned.
            grdBinLevels.ActiveCell = invalidCell
            grdBinLevels.PerformAction(UltraGridAction.EnterEditMode)
            errorSaving = True
          End If
        End If
      Catch ex As Exception
        ' Any exception from validation or saving shows the stock code in a generic message; the
        ' exception details are not shown or kept.
        System.Windows.Forms.MessageBox.Show("Stock Record: " & mStockBObject.Code & vbCrLf & "Has not been saved.", "Stock Save Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        errorSaving = True
      End Try
    Else
      ' The function sets its return value only on this branch.
      SaveData = BRAROZO.SME.SaveReturnEnum.OpenExisting
    End If

  End Function

  ''' <summary>
  ''' Requires appFinancials to be set before Load. A blank VAT default leaves defaultVATCode at 0.
  ''' A blank quantity or price setting falls back to 2 decimal places. A blank unit leaves
  ''' defaultUnit Nothing, which PopulateFieldsWithDefaults checks for. The VAT and decimal-place
  ''' settings are stored as text and converted with CType.
  ''' </summary>
  Private Sub LoadStockDefaults()
    Dim strText As String

    'Set default VAT Code
    strText = appFinancials.GetDefault(BRAROZO.SME.DefaultsType.STK, BRAROZO.SME.DefaultsSubType.STKVAT).DefaultValue
    ' The VAT default is kept as an integer and written to the VAT combo's Value, not to its text.
    If strText.Trim.Length > 0 Then defaultVATCode = CType(strText, Integer)

    'Set default Nominal Code
    defaultNomCode = appFinancials.GetDefault(BRAROZO.SME.DefaultsType.STK, BRAROZO.SME.DefaultsSubType.STKACCT).DefaultValue

    'Set default DP for quantity
    strText = appFinancials.GetDefault(BRAROZO.SME.DefaultsType.STK, BRAROZO.SME.DefaultsSubType.STKQTYDP).DefaultValue
    ' Example: a blank setting gives 2, which StockQtyDPChangeHandler later turns into the "#0.00"
    ' format for the level and quantity columns.
    If strText.Trim.Length > 0 Then defaultDPQty = CType(strText, Integer) Else defaultDPQty = 2

    'Set default DP for price
    strText = appFinancials.GetDefault(BRAROZO.SME.DefaultsType.STK, BRAROZO.SME.DefaultsSubType.STKVALDP).DefaultValue
    If strText.Trim.Length > 0 Then defaultDPPrice = CType(strText, Integer) Else defaultDPPrice = 2

    'Set default Stock Category
    defaultCat = appFinancials.GetDefault(BRAROZO.SME.DefaultsType.STK, BRAROZO.SME.DefaultsSubType.STKCAT).DefaultValue

    'Set default Stock Unit
    strText = appFinancials.GetDefault(BRAROZO.SME.DefaultsType.STK, BRAROZO.SME.DefaultsSubType.STKUNIT).DefaultValue
    ' Only a non-blank unit replaces the field, so defaultUnit stays Nothing when no unit default
    ' is set.
    If strText.Trim.Length > 0 Then defaultUnit = strText

    'Set default Bin
    defaultBin = appFinancials.GetDefault(BRAROZO.SME.DefaultsType.STK, BRAROZO.SME.DefaultsSubType.STKBIN).DefaultValue
  End Sub

  ''' <summary>
  ''' Writes the cached defaults into the child controls, which raises the selection events whose
  ''' handlers copy the values onto the stock object. The VAT value is written even when it is 0;
  ''' the nominal code and unit are written only when non-blank.
  ''' </summary>
  Private Sub PopulateFieldsWithDefaults()
    'Default VAT
    VatCombo1.cmbVAT.Value = defaultVATCode

    ' A blank nominal default leaves the combo as it was rather than clearing it.
    If defaultNomCode.Trim.Length > 0 Then NomCodeCombo1.cmbNomCodes.Value = defaultNomCode

    ' The decimal-place spinners receive the defaults; their change events reformat the grid
    ' columns through the DP handlers.
    StockDP1.nudQty.Value = defaultDPQty
    StockDP1.nudPrices.Value = defaultDPPrice

    StockCategoryCombo1.cmbStockCats.Value = defaultCat

    If Not defaultUnit Is Nothing Then
      ' The unit default is a code; the matching unit object is looked up so the combo receives
      ' its Unit value.
      If defaultUnit.Length > 0 Then StockUnitsCombo1.cmbUnits.Value = appFinancials.GetStockUnit(defaultUnit).Unit
    End If

    'Bin
    If grdBinLevels.Rows.Count > 0 Then
      ' GetRow(ChildRow.First) returns the first row, and its Index locates that row in the Rows
      ' collection; the default bin name goes into its unbound Bin Name cell.
      grdBinLevels.Rows(grdBinLevels.GetRow(ChildRow.First).Index).Cells("Bin Name").Value = defaultBin
    End If
  End Sub

#Region "OnDisposing commands"
  ''' <summary>
  ''' Removes exactly the delegates added in New, so the shared events stop calling into this
  ''' disposed control. The bin grid is disposed first.
  ''' </summary>
  Private Sub StockDetailsNew_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
    grdBinLevels.Dispose()

    RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockBinSelectedEvent, AddressOf StockBinSelectedHandler
    RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockQtyDPChangeEvent, AddressOf StockQtyDPChangeHandler
    RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockPriceDPChangeEvent, AddressOf StockPriceDPChangeHandler
    RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnVATCodeSelectedEvent, AddressOf VATCodeModified
    RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNomAccountSelectedEvent, AddressOf NomCodeModified
    RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockUnitSelectedEvent, AddressOf UnitModified
    RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockCategorySelectedEvent, AddressOf StockCatModified
    RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockSaveItemEvent, AddressOf saveStockItem
    RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockSaveAndCloseEvent, AddressOf saveStockItemClose
    RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockSaveAndNewEvent, AddressOf saveStockItemOpenNew
    RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnCloseSavedFormEvent, AddressOf CloseSavedForm
    RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnChangeMadeEvent, AddressOf MadeChanges
    RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockCodeTablesChangeEvent, AddressOf UpdateCodes
    RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf FormActivate

  End Sub
#End Region

  ''' <summary>
  ''' This is the pattern every shared-event handler here follows. Without a parent form it does
  ''' nothing. It creates the window manager if needed, then acts only when checkIfActive confirms
  ''' this screen's form is the active one, since all open stock screens receive the event. An empty
  ''' VAT combo clears VatCode; otherwise, the VAT code is looked up from the combo's displayed
  ''' text.
  ''' </summary>
  Protected Sub VATCodeModified()

    If Not Me.ParentForm Is Nothing Then
      ' Use current window manager if App has a Windows Interface
      ' Otherwise, use global form references collection
      If m_oForms Is Nothing Then
        ' The window manager is built from the grandparent form the first time any handler needs
        ' it, then kept for later calls.
        m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
      End If

      ' If an event has been raised and we are the active control
      ' update the BO
      If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) = True Then
        ' The stock object is checked because the event can arrive before it has been assigned.
        If Not mStockBObject Is Nothing Then
          If Not formLoading Then ChangesMade = True
          If Not VatCombo1.cmbVAT.Value Is Nothing Then
            mStockBObject.VatCode = appFinancials.GetVatCode(VatCombo1.cmbVAT.Text)
          Else
            mStockBObject.VatCode = Nothing
          End If
          ' The description label follows the combo even when the code was cleared.
          lblVATDesc.Text = VatCombo1.VATDescription
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Same pattern as VATCodeModified: the nominal account is looked up by the combo's text, and an
  ''' empty combo sets it to Nothing.
  ''' </summary>
  Protected Sub NomCodeModified()
    If Not Me.ParentForm Is Nothing Then
      ' Use current window manager if App has a Windows Interface
      ' Otherwise, use global form references collection
      If m_oForms Is Nothing Then
        m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
      End If

      ' If an event has been raised and we are the active control
      ' update the BO
      If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) = True Then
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
  ''' Same pattern, but the unit is looked up by the combo's Value rather than its text. The stock
  ''' object is updated only when both text and value are present, so clearing the combo leaves the
  ''' previous UnitCode on the stock object.
  ''' </summary>
  Protected Sub UnitModified()
    If Not Me.ParentForm Is Nothing Then
      ' Use current window manager if App has a Windows Interface
      ' Otherwise, use global form references collection
      If m_oForms Is Nothing Then
        m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
      End If

      ' If an event has been raised and we are the active control
      ' update the BO
      If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) = True Then
        If Not mStockBObject Is Nothing Then
          If Not formLoading Then ChangesMade = True
          If StockUnitsCombo1.cmbUnits.Text.Trim.Length > 0 And Not StockUnitsCombo1.cmbUnits.Value Is Nothing Then
            mStockBObject.UnitCode = appFinancials.GetStockUnit(StockUnitsCombo1.cmbUnits.Value)
          End If
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Same pattern: the category is looked up by the combo's Value converted to a string, an empty
  ''' combo sets it to Nothing, and the description label is refreshed in both cases.
  ''' </summary>
  Protected Sub StockCatModified()
    If Not Me.ParentForm Is Nothing Then
      ' Use current window manager if App has a Windows Interface
      ' Otherwise, use global form references collection
      If m_oForms Is Nothing Then
        m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
      End If

      ' If an event has been raised and we are the active control
      ' update the BO
      If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) = True Then
        If Not mStockBObject Is Nothing Then
          If Not formLoading Then ChangesMade = True
          If Not StockCategoryCombo1.cmbStockCats.Value Is Nothing Then
            mStockBObject.Category = appFinancials.GetStockCategory(CType(StockCategoryCombo1.cmbStockCats.Value, String))
          Else
            mStockBObject.Category = Nothing
          End If

          lblCategoryDesc.Text = StockCategoryCombo1.StockCatDescription
        End If
      End If
    End If

  End Sub

  ''' <summary>
  ''' Save: on success, this new-item form closes and a StockDetailsExisting screen opens on the
  ''' same stock and level objects, keyed by the new StockID. It is marked isNew once the form has
  ''' been created and the stock change event has fired.
  ''' </summary>
  Protected Sub saveStockItem()

    If Not Me.ParentForm Is Nothing Then
      ' Use current window manager if App has a Windows Interface
      ' Otherwise, use global form references collection
      If m_oForms Is Nothing Then
        m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
      End If

      If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) = True Then

        SaveData(False)
        If errorSaving = False Then
          Dim tmpExistingStock As New StockDetailsExisting
          ' The parent form closes before the replacement is created; the objects it needs are
          ' still held in this control's fields.
          Me.ParentForm.Close()
          tmpExistingStock.WindowsManager = m_oForms
          tmpExistingStock.setStockBO = mStockBObject
          tmpExistingStock.setStockLevelBO = mStockLevelBObject
          tmpExistingStock.setAppEngine = appFinancials
          tmpExistingStock.Dock = DockStyle.Fill

          ' The StockID is passed to CreateForm along with the "Stock Item:" caption built from
          ' the saved code.
          m_oForms.CreateForm(tmpExistingStock, "Stock", "Stock Item: " & mStockBObject.Code, GenericForm.genTabs.Advanced, GenericForm.genTabs.ShowAllTabs, mStockBObject.StockID, BRAROZO.SME.DuplicateFormTypes.None)
          m_Events.FireStockItemChangeEvent()
          tmpExistingStock.isNew = True
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Save and close: on success, it only sets closeForm. The form closes when OnCloseSavedFormEvent
  ''' reaches CloseSavedForm.
  ''' </summary>
  Protected Sub saveStockItemClose()
    If Not Me.ParentForm Is Nothing Then
      ' Use current window manager if App has a Windows Interface
      ' Otherwise, use global form references collection
      If m_oForms Is Nothing Then
        m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
      End If

      If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) = True Then

        SaveData(False)
        If errorSaving = False Then
          m_Events.FireStockItemChangeEvent()
          closeForm = True
        End If
      End If
    End If

  End Sub

  ''' <summary>
  ''' Save and new: on success, it resets the screen to empty objects with defaults, then clears
  ''' ChangesMade, because the reset itself raises change handlers, and puts the cursor in the code
  ''' box.
  ''' </summary>
  Protected Sub saveStockItemOpenNew()
    If Not Me.ParentForm Is Nothing Then
      ' Use current window manager if App has a Windows Interface
      ' Otherwise, use global form references collection
      If m_oForms Is Nothing Then
        m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
      End If

      If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) = True Then

        SaveData(False)
        If errorSaving = False Then
          resetForm()
          m_Events.FireStockItemChangeEvent()
          ChangesMade = False
          StockCodeDesc1.txtCode.Focus()
        End If
      End If
    End If

  End Sub

  ''' <summary>
  ''' Closes the parent form only for the active screen, and only after saveStockItemClose has
  ''' recorded a successful save.
  ''' </summary>
  Protected Sub CloseSavedForm()

    If Not Me.ParentForm Is Nothing Then
      ' Use current window manager if App has a Windows Interface
      ' Otherwise, use global form references collection
      If m_oForms Is Nothing Then
        m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
      End If

      If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) = True Then
        If closeForm = True Then
          Me.ParentForm.Close()
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Marks unsaved changes only for the screen whose form is active; unlike the field handlers, it
  ''' does not check formLoading.
  ''' </summary>
  Protected Sub MadeChanges()

    If Not Me.ParentForm Is Nothing Then
      If m_oForms Is Nothing Then
        m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
      End If

      If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) = True Then
        ChangesMade = True
      End If
    End If

  End Sub

  ''' <summary>
  ''' Also requires this control to be its parent form's active control, then puts the bin object
  ''' chosen in the bin drop-down into the hidden Bin cell of the active grid row. That cell is the
  ''' one SaveData and DuplicateBins read.
  ''' </summary>
  Protected Sub StockBinSelectedHandler()
    Dim currentBin As New cBin

    If Not Me.ParentForm Is Nothing Then
      ' Use current window manager if App has a Windows Interface
      ' Otherwise, use global form references collection
      If m_oForms Is Nothing Then
        m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
      End If

      If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) = True Then
        If Me.ParentForm.ActiveControl Is Me Then
          currentBin = BinDropDown1.setBinBO
          grdBinLevels.ActiveRow.Cells("Bin").Value = currentBin
        End If
      End If
    End If

  End Sub

  ''' <summary>
  ''' Maps the quantity decimal places to a display format for the four level columns and the
  ''' turnover quantity column. Example: 3 gives "#0.000", so 12.5 displays as 12.500. Only values 0
  ''' to 4 are handled; any other value leaves the current formats unchanged.
  ''' </summary>
  Protected Sub StockQtyDPChangeHandler()

    If Not Me.ParentForm Is Nothing Then
      ' Use current window manager if App has a Windows Interface
      ' Otherwise, use global form references collection
      If m_oForms Is Nothing Then
        m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
      End If

      If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) = True Then
        Select Case Convert.ToInt32(StockDP1.nudQty.Value)

          Case 0
            grdBinLevels.DisplayLayout.Bands(0).Columns("ReorderLevel").Format = "#0"
            grdBinLevels.DisplayLayout.Bands(0).Columns("MinLevel").Format = "#0"
            grdBinLevels.DisplayLayout.Bands(0).Columns("MaxLevel").Format = "#0"
            grdBinLevels.DisplayLayout.Bands(0).Columns("CurrentLevel").Format = "#0"
            grdTurnover.DisplayLayout.Bands(0).Columns("TOQty").Format = "#0"
          Case 1
            grdBinLevels.DisplayLayout.Bands(0).Columns("ReorderLevel").Format = "#0.0"
            grdBinLevels.DisplayLayout.Bands(0).Columns("MinLevel").Format = "#0.0"
            grdBinLevels.DisplayLayout.Bands(0).Columns("MaxLevel").Format = "#0.0"
            grdBinLevels.DisplayLayout.Bands(0).Columns("CurrentLevel").Format = "#0.0"
            grdTurnover.DisplayLayout.Bands(0).Columns("TOQty").Format = "#0.0"
          Case 2
            grdBinLevels.DisplayLayout.Bands(0).Columns("ReorderLevel").Format = "#0.00"
            grdBinLevels.DisplayLayout.Bands(0).Columns("MinLevel").Format = "#0.00"
            grdBinLevels.DisplayLayout.Bands(0).Columns("MaxLevel").Format = "#0.00"
            grdBinLevels.DisplayLayout.Bands(0).Columns("CurrentLevel").Format = "#0.00"
            grdTurnover.DisplayLayout.Bands(0).Columns("TOQty").Format = "#0.00"
          Case 3
            grdBinLevels.DisplayLayout.Bands(0).Columns("ReorderLevel").Format = "#0.000"
            grdBinLevels.DisplayLayout.Bands(0).Columns("MinLevel").Format = "#0.000"
            grdBinLevels.DisplayLayout.Bands(0).Columns("MaxLevel").Format = "#0.000"
            grdBinLevels.DisplayLayout.Bands(0).Columns("CurrentLevel").Format = "#0.000"
            grdTurnover.DisplayLayout.Bands(0).Columns("TOQty").Format = "#0.000"
          Case 4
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
  ''' Passes the price decimal places to the prices control and formats the turnover value column
  ''' with the same count. As with quantities, only 0 to 4 change the format.
  ''' </summary>
  Protected Sub StockPriceDPChangeHandler()
    Dim selectedDP As Integer
    If Not Me.ParentForm Is Nothing Then
      ' Use current window manager if App has a Windows Interface
      ' Otherwise, use global form references collection
      If m_oForms Is Nothing Then
        m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
      End If

      If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) = True Then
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
  ''' Not gated by checkIfActive, so every open stock screen refreshes its bin, category and unit
  ''' lists when the code tables change, including after a bin is added from this screen's grid.
  ''' </summary>
  Protected Sub UpdateCodes()

    BinDropDown1.Populate()
    StockCategoryCombo1.Populate()
    StockUnitsCombo1.Populate()
  End Sub

  ''' <summary>
  ''' Acts only when the activated form is this control's parent form. The first time, it loads the
  ''' toolbar and replays the decimal-place and code handlers. Each later time, it rebuilds the
  ''' specific toolbar from the collections saved on that first visit.
  ''' </summary>
  Protected Sub FormActivate(ByVal ActiveForm As Form)
    Dim oComFuncs As New CommonStockFuncs(appFinancials)
    If Not Me.ParentForm Is Nothing Then
      If ActiveForm Is Me.ParentForm Then
        If localToolbarCreated = True Then
          ' Later activations reuse the tool and popup collections captured after the first
          ' toolbar load.
          oComFuncs.CreateSpecificToolbar(ToolsToInsert, Nothing, NewPopupButtonsToInsert, CommonStockFuncs.stockToolbar, CommonStockFuncs.stockToolbarManager)
        Else

          oComFuncs.LoadStockToolbar(CommonStockFuncs.stockToolbar, CommonStockFuncs.stockToolbarManager, CommonStockFuncs.FormType.StockItemNew)
          ' The DP and code handlers skip a screen whose form is not yet active, and Mono activates
          ' it only after Load, so the decimal places and defaults loaded then are applied here.
          StockPriceDPChangeHandler()
          StockQtyDPChangeHandler()
          VATCodeModified()
          NomCodeModified()
          StockCatModified()
          UnitModified()
          ' The replayed handlers mark ChangesMade, so it is cleared; these are not user edits.
          ChangesMade = False
          ' The collections are kept so that the next activation can rebuild the same toolbar.
          ToolsToInsert = oComFuncs.collToolsToInsert
          NewPopupButtonsToInsert = oComFuncs.collPopupButtonsToInsert
          localToolbarCreated = True
        End If
      End If
    End If
    ' The helper is created on every activation and released at the end.
    oComFuncs = Nothing
  End Sub

  ''' <summary>
  ''' Finds the supplier whose Code equals the trimmed combo text and puts it on the stock object as
  ''' the main supplier. Empty text sets it to Nothing. If no code matches, the previous supplier
  ''' stays in place.
  ''' </summary>
  Private Sub cmbMainSupp_TextChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMainSupp.TextChanged
    Dim count As Integer
    If Not mStockBObject Is Nothing Then
      If Not formLoading Then ChangesMade = True
      If Len(cmbMainSupp.Text) > 0 Then
        For count = 0 To suppList.Count - 1
          If CType(suppList(count), BRAROZO.SME.Contact.cContact).Code = Trim(cmbMainSupp.Text) Then
            mStockBObject.MainSupplier = suppList(count)
            Exit For
          End If
        Next
      Else
        mStockBObject.MainSupplier = Nothing
      End If
    End If
  End Sub

  ''' <summary>
  ''' Same as the main supplier handler, but it sets AlternativeSupplier.
  ''' </summary>
  Private Sub cmbAltSupp_TextChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAltSupp.TextChanged
    Dim count As Integer
    If Not mStockBObject Is Nothing Then
      If Not formLoading Then ChangesMade = True
      If Len(cmbAltSupp.Text) > 0 Then
        For count = 0 To suppList.Count - 1
          If CType(suppList(count), BRAROZO.SME.Contact.cContact).Code = Trim(cmbAltSupp.Text) Then
            mStockBObject.AlternativeSupplier = suppList(count)
            Exit For
          End If
        Next
      Else
        mStockBObject.AlternativeSupplier = Nothing
      End If
    End If
  End Sub

  ''' <summary>
  ''' Before the list opens, the code and name columns are sized to the visible rows, and the
  ''' display switches back to codes.
  ''' </summary>
  Private Sub cmbAltSupp_BeforeDropDown(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmbAltSupp.BeforeDropDown

    cmbAltSupp.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns("Code").PerformAutoResize(PerformAutoSizeType.VisibleRows)
    cmbAltSupp.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns("Name").PerformAutoResize(PerformAutoSizeType.VisibleRows)

    SetDisplayMember(cmbAltSupp, "CODE")

  End Sub

  Private Sub cmbAltSupp_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles cmbAltSupp.InitializeLayout
    ' DropDownList style limits the combo to the suppliers in the list; free text cannot be typed.
    cmbAltSupp.DropDownWidth = -1
    cmbAltSupp.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDownList
  End Sub

  Private Sub cmbMainSupp_BeforeDropDown(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmbMainSupp.BeforeDropDown

    cmbMainSupp.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns("Code").PerformAutoResize(PerformAutoSizeType.VisibleRows)
    cmbMainSupp.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns("Name").PerformAutoResize(PerformAutoSizeType.VisibleRows)

    SetDisplayMember(cmbMainSupp, "CODE")

  End Sub

  ''' <summary>
  ''' Same layout settings as the alternative supplier combo.
  ''' </summary>
  Private Sub cmbMainSupp_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles cmbMainSupp.InitializeLayout
    cmbMainSupp.DropDownWidth = -1
    cmbMainSupp.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDownList
  End Sub

  ''' <summary>
  ''' Shows the selected supplier's name beside the combo; a cleared selection empties the label.
  ''' </summary>
  Private Sub cmbAltSupp_RowSelected(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowSelectedEventArgs) Handles cmbAltSupp.RowSelected
    If Not e.Row Is Nothing Then
      Me.lblAltSuppName.Text = e.Row.Cells("Name").Text

    Else
      Me.lblAltSuppName.Text = ""

    End If
  End Sub

  ''' <summary>
  ''' Same as the alternative supplier: the name label follows the selected row.
  ''' </summary>
  Private Sub cmbMainSupp_RowSelected(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowSelectedEventArgs) Handles cmbMainSupp.RowSelected
    If Not e.Row Is Nothing Then
      Me.lblMainSuppName.Text = e.Row.Cells("Name").Text

    Else
      Me.lblMainSuppName.Text = ""

    End If
  End Sub

  ''' <summary>
  ''' Closing the list returns the display to supplier codes.
  ''' </summary>
  Private Sub cmbMainSupp_AfterCloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMainSupp.AfterCloseUp
    SetDisplayMember(cmbMainSupp, "CODE")

  End Sub

  ''' <summary>
  ''' F8 switches the combo between showing codes and names; any other key is left to the combo.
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
  ''' Leaving the combo restores code display, so the text that TextChanged compares with supplier
  ''' codes is a code again.
  ''' </summary>
  Private Sub cmbMainSupp_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMainSupp.Leave
    SetDisplayMember(cmbMainSupp, "CODE")

  End Sub

  Private Sub cmbAltSupp_AfterCloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAltSupp.AfterCloseUp
    SetDisplayMember(cmbAltSupp, "CODE")

  End Sub

  ''' <summary>
  ''' Same F8 switch for the alternative supplier combo.
  ''' </summary>
  Private Sub cmbAltSupp_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbAltSupp.KeyDown

    If e.KeyCode = Keys.F8 Then
      If cmbAltSupp.DisplayMember = "CODE" Then
        SetDisplayMember(cmbAltSupp, "NAME")
      Else
        SetDisplayMember(cmbAltSupp, "CODE")
      End If
    End If
  End Sub

  ''' <summary>
  ''' Same as the main combo: leaving restores code display.
  ''' </summary>
  Private Sub cmbAltSupp_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAltSupp.Leave
    SetDisplayMember(cmbAltSupp, "CODE")

  End Sub

  ''' <summary>
  ''' Any key other than "CODE" selects name display. The displayed column gets the ascending sort
  ''' indicator and the other column gets none.
  ''' </summary>
  Private Sub SetDisplayMember(ByVal comboBox As UltraCombo, ByVal columnKey As String)
    ' Set the DisplayMember and update the column sort indicators
    If columnKey = "CODE" Then
      comboBox.DisplayMember = "CODE"
      comboBox.DisplayLayout.Bands(0).Columns("CODE").SortIndicator = SortIndicator.Ascending
      comboBox.DisplayLayout.Bands(0).Columns("NAME").SortIndicator = SortIndicator.None
    Else
      comboBox.DisplayMember = "NAME"
      comboBox.DisplayLayout.Bands(0).Columns("NAME").SortIndicator = SortIndicator.Ascending
      comboBox.DisplayLayout.Bands(0).Columns("CODE").SortIndicator = SortIndicator.None
    End If

  End Sub
#End Region

#Region " Class Methods "

  ''' <summary>
  ''' Clears any stored appearances and sets border and background colours. It then rebinds the grid
  ''' to the current level list and adds a blank entry row. BeginUpdate and EndUpdate keep the grid
  ''' from repainting between these steps.
  ''' </summary>
  Private Sub setupGridStyles()

    If grdBinLevels.DisplayLayout.Appearances.Count > 0 Then
      grdBinLevels.DisplayLayout.Appearances.Clear()
    End If

    ' Hide the cell borders by setting the border colour to the default window color.
    ' We shall also set the grid background color to be the same as the default window colour.
    grdBinLevels.BeginUpdate()
    grdBinLevels.DisplayLayout.Override.CellAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
    grdBinLevels.DisplayLayout.Override.RowAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
    grdBinLevels.DisplayLayout.Appearance.BackColor = System.Drawing.SystemColors.Window

    ' Set the grids data source
    grdBinLevels.DataSource = Nothing
    ' Resetting the DataSource to Nothing first makes the grid rebind even when the same list
    ' object is assigned again, such as after resetForm.
    grdBinLevels.DataSource = mStockLevelBObject

    ' Every bind therefore ends with a blank level in the list; SaveData skips it when checking
    ' and saving bins.
    AddNewRow()

    grdBinLevels.EndUpdate()

  End Sub

  ''' <summary>
  ''' Configures the visible columns. Bin Name is first, as a drop-down list fed by the bin combo.
  ''' Lead Time is at position 1, Reorder Level at 2, Min Level at 3, the read-only Current Level at
  ''' 4 and Max Level at 5. Every other column is hidden. The "0" formats set here are replaced by
  ''' StockQtyDPChangeHandler for the four level columns.
  ''' </summary>
  Private Sub setupGridColumns()
    Dim grdBand As UltraGridBand
    Dim intNoOfColumns As Integer
    Dim intCount As Integer
    Dim strColKey As String

    grdBand = grdBinLevels.DisplayLayout.Bands(0)
    ' Loop through each column setting its attributes as required
    intNoOfColumns = grdBand.Columns.Count

    For intCount = 0 To intNoOfColumns - 1
      strColKey = UCase(grdBand.Columns(intCount).Key)

      Select Case strColKey
        Case "BIN NAME"
          grdBand.Columns(intCount).Width = 250
          grdBand.Columns(intCount).Header.Caption = "Bin"
          grdBand.Columns(intCount).Style = ColumnStyle.DropDownList
          ' The cell's choices come from the bin drop-down's rows, so a typed name that is not in
          ' that list raises the grid's Error event, which offers to add the bin.
          grdBand.Columns(intCount).ValueList = BinDropDown1.cmbBin

        Case "LEADTIME"
          grdBand.Columns(intCount).Width = 100
          grdBand.Columns(intCount).Header.Caption = "Lead Time"
          grdBand.Columns(intCount).Format = "0"
          grdBand.Columns(intCount).Header.VisiblePosition = 1
          grdBand.Columns(intCount).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right

        Case "REORDERLEVEL"
          grdBand.Columns(intCount).Width = 100
          grdBand.Columns(intCount).Header.Caption = "Reorder Level"
          grdBand.Columns(intCount).Format = "0"
          grdBand.Columns(intCount).Header.VisiblePosition = 2

          grdBand.Columns(intCount).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right

        Case "MINLEVEL"
          grdBand.Columns(intCount).Width = 100
          grdBand.Columns(intCount).Header.Caption = "Min Level"
          grdBand.Columns(intCount).Format = "0"
          grdBand.Columns(intCount).Header.VisiblePosition = 3
          grdBand.Columns(intCount).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right

        Case "MAXLEVEL"
          grdBand.Columns(intCount).Width = 100
          grdBand.Columns(intCount).Header.Caption = "Max level"

          grdBand.Columns(intCount).Format = "0"
          grdBand.Columns(intCount).Header.VisiblePosition = 5
          grdBand.Columns(intCount).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right

        Case "CURRENTLEVEL"
          grdBand.Columns(intCount).Format = "0"
          grdBand.Columns(intCount).Header.Caption = "Current Level"
          ' Current level is display only; it is disabled rather than edited.
          grdBand.Columns(intCount).CellActivation = Activation.Disabled

          grdBand.Columns(intCount).Width = 100
          grdBand.Columns(intCount).Header.VisiblePosition = 4
          grdBand.Columns(intCount).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right

        Case Else
          ' This hides the bound Bin object column among others; StockBinSelectedHandler and the
          ' save checks still use it.
          grdBand.Columns(intCount).Hidden = True
      End Select

    Next
    grdBand = Nothing

  End Sub

  ''' <summary>
  ''' Besides the existing notes, a new row is added only from MaxLevel, which is the last visible
  ''' column at position 5, and only when the row's bin object has a non-empty description.
  ''' </summary>
  Private Sub grdBinLevels_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdBinLevels.KeyDown

    If Not grdBinLevels.ActiveCell Is Nothing Then
      'moving out of the grid or saving the data
      If e.KeyValue = Keys.Tab Or e.KeyValue = Keys.Enter Then
        'moving back up the grid
        If e.Shift = True Then
          'if we are the first row
          If grdBinLevels.ActiveRow.ListIndex = 0 And grdBinLevels.ActiveCell.Column.Key.ToUpper = "BIN NAME" Then
            'move to the last column of the header tabcontrol                     
            StockPrices1.txtCostPrice.Focus()
          Else
            'standard move back up the grid, so let the grid control handle it
          End If
        Else
          'if we are on the last row, last column, if there is data then add a new line
          If grdBinLevels.ActiveCell.Row.HasNextSibling = False And UCase(grdBinLevels.ActiveCell.Column.Key) = "MAXLEVEL" _
             And CType(grdBinLevels.ActiveRow.Cells("Bin").Value, cBin).Description.Length > 0 Then
            'add a new row then
            AddNewRow()

          End If
        End If

      End If
    End If

  End Sub

  ''' <summary>
  ''' Adds an unbound string column "Bin Name" at the end of the band and shows it first; the user
  ''' types and picks in it, while the bound Bin column holds the bin object.
  ''' </summary>
  Private Sub grdBinLevels_InitializeLayout1(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdBinLevels.InitializeLayout
    Dim band As Infragistics.Win.UltraWinGrid.UltraGridBand

    ' Get the DisplayLayout object from the grid.
    band = grdBinLevels.DisplayLayout.Bands(0)

    ' Add an unbound column.
    band.Columns.Insert(band.Columns.Count, "Bin Name")

    ' Now that you've created an unbound column,
    ' set up this column's settings as required.
    band.Columns("Bin Name").DataType = GetType(String)
    ' Visible position 0 puts the unbound column ahead of the bound columns that setupGridColumns
    ' orders from position 1.
    band.Columns("Bin Name").Header.VisiblePosition = 0

    band = Nothing
    ' AutoFitColumns makes the columns share the grid's width.
    grdBinLevels.DisplayLayout.AutoFitColumns = True

  End Sub

  ''' <summary>
  ''' Appends a blank level to the bound list itself, then reloads the rows so the grid shows it.
  ''' The level is created without a connection string; SaveData sets one before saving.
  ''' </summary>
  Private Sub AddNewRow()
    Dim oTempLevel As New BRAROZO.SME.Stock.cStockLevel
    mStockLevelBObject.Add(oTempLevel)
    ' ReloadData re-reads the list so the appended level appears as a new grid row.
    grdBinLevels.Rows.Refresh(RefreshRow.ReloadData)
  End Sub

  ''' <summary>
  ''' Reloads after a deletion so the grid rows match the level list again.
  ''' </summary>
  Private Sub grdBinLevels_AfterRowsDeleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdBinLevels.AfterRowsDeleted
    grdBinLevels.Rows.Refresh(RefreshRow.ReloadData)
  End Sub

  ''' <summary>
  ''' After loading, any key pressed in the grid marks changes. Lead Time accepts integer characters
  ''' only, and level columns accept numeric characters only. Setting Handled to True discards the
  ''' character.
  ''' </summary>
  Private Sub grdBinLevels_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles grdBinLevels.KeyPress
    Dim blnNotNumeric As Boolean
    Dim strColumn As String
    If formLoading = False Then
      'in the same way as the initial loading of the control calls the ExpChange event
      'on textbox control so pressing a key here also cause an expchange event, of which
      'we want to ignore the first, to prevent the form thinking that the record has changed unnecessarily
      ChangesMade = True
      If Not grdBinLevels.ActiveCell Is Nothing Then
        strColumn = grdBinLevels.ActiveCell.Column.Key.Trim.ToUpper
        Select Case strColumn
          Case "LEADTIME"
            ' ValidateIntegerInputChar returns True for a character to reject, which is why its
            ' result is named blnNotNumeric and assigned to Handled.
            blnNotNumeric = m_oFuncs.ValidateIntegerInputChar(e.KeyChar, False)

            ' A digit typed at the end of the text must leave it within the maximum.
            If IsNumeric(grdBinLevels.ActiveCell.Text & e.KeyChar) AndAlso grdBinLevels.ActiveCell.SelStart = grdBinLevels.ActiveCell.Text.Length Then
              ' Example: with text "9999" and the caret at the end, typing 1 gives 99991, which is
              ' checked against 9999; a failed check rejects the key. A key typed elsewhere in the
              ' text is not checked this way.
              If Not m_oFuncs.IsWithinMaximumIntegerValue(grdBinLevels.ActiveCell.Text & e.KeyChar, 9999) Then
                blnNotNumeric = True
              End If
            End If

            e.Handled = blnNotNumeric

          Case "MAXLEVEL", "MINLEVEL", "CURRENTLEVEL", "REORDERLEVEL"
            ' The four level columns use the numeric check, which passes decimal characters that
            ' the integer check would reject.
            e.Handled = m_oFuncs.ValidateNumericInputChar(e.KeyChar, False)

        End Select

      End If
    End If
  End Sub

  ''' <summary>
  ''' Runs for each row as it is initialised, including the blank row from AddNewRow, so an empty
  ''' bin name shows the default bin.
  ''' </summary>
  Private Sub grdBinLevels_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdBinLevels.InitializeRow

    ' Only an empty Bin Name is filled, so names already present are kept.
    If e.Row.Cells("Bin Name").Text.Length = 0 Then
      e.Row.Cells("Bin Name").Value = defaultBin
    End If
  End Sub

  ''' <summary>
  ''' Handles only the grid's exact invalid-value message raised in the Bin Name column. On Yes, a
  ''' bin with the typed name is added to a freshly loaded bin list and updated. The code-tables
  ''' event makes every open screen repopulate its drop-downs, and the engine's cached bin lookup is
  ''' reloaded.
  ''' </summary>
  Private Sub grdBinLevels_Error(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ErrorEventArgs) Handles grdBinLevels.Error
    'Infragistics will not return a value to the cell unless a next or previous row is added, therefore we have to check for this error and deal with it here
    If e.ErrorText = "Unable to update the data value: Value in the editor is not valid." And grdBinLevels.ActiveCell.Column.Key = "Bin Name" Then
      If MessageBox.Show("The bin: '" & grdBinLevels.ActiveCell.Text & "' does not exist." & vbCrLf & "Would you like to add this bin?", "Unknown Bin Name", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) = DialogResult.Yes Then
        'if this a new bin
        Dim bin As New cBin(connectionString)
        Dim binList As New cBinList

        ' update the actual BO and update it
        binList.Populate(connectionString)
        bin.Description = grdBinLevels.ActiveCell.Text
        ' The bin is marked as changed before it is added to the list whose Update is called next.
        bin.HasChanged = True

        binList.Add(bin)
        binList.Update()
        ' This raises OnStockCodeTablesChangeEvent, which reaches UpdateCodes on every open stock
        ' screen, this one included.
        m_Events.FireStockCodeTablesChangeEvent()
        appFinancials.LookupCodes.Bins.Clear()
        appFinancials.LookupCodes.Bins.Populate(connectionString)
      Else
        'no so we need to set the text in the cell to a blank string
        grdBinLevels.ActiveCell.Value = ""
      End If
      ' Cancel stops the grid from showing its own message after this handler has dealt with the
      ' error.
      e.Cancel = True
    End If
  End Sub

  ''' <summary>
  ''' Handles bad cell values without the Error event. Numeric Lead Time text is rounded to a whole
  ''' number, written back, and the cell is left and re-entered. Example: "2.6" becomes 3, and "2.5"
  ''' becomes 2, because Math.Round rounds halves to even by default. Any other column reverts to
  ''' its original value.
  ''' </summary>
  Private Sub grdBinLevels_CellDataError(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellDataErrorEventArgs) Handles grdBinLevels.CellDataError
    'Infragistics uses the local settings to convert the string typed into cells

    'setting raiseerror event to false as we handle all errors with the cell data error
    e.RaiseErrorEvent = False
    If grdBinLevels.ActiveCell.Column.Key.ToUpper = "LEADTIME" Then
      If IsNumeric(grdBinLevels.ActiveCell.Text) Then
        ' Writing the rounded Double into the cell replaces the rejected text with a value the
        ' column can store.
        grdBinLevels.ActiveCell.Value = Math.Round(CDbl(grdBinLevels.ActiveCell.Text))
        grdBinLevels.PerformAction(UltraGridAction.DeactivateCell)
        grdBinLevels.PerformAction(UltraGridAction.EnterEditMode)
      End If

    Else
      ' Every column other than Lead Time simply gets its previous value back.
      e.RestoreOriginalValue = True
    End If
  End Sub

  ''' <summary>
  ''' On the first focus after entering the grid, it moves to the first cell of the first row and
  ''' starts editing. grdBinLevels_Leave clears the flag, so the next visit does the same.
  ''' </summary>
  Private Sub grdBinLevels_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdBinLevels.GotFocus

    If gridGotFocus = False Then
      grdBinLevels.PerformAction(UltraGridAction.FirstCellInGrid)
      grdBinLevels.PerformAction(UltraGridAction.FirstRowInGrid)
      grdBinLevels.PerformAction(UltraGridAction.EnterEditMode)
      gridGotFocus = True
    End If
  End Sub

  Private Sub grdBinLevels_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdBinLevels.Leave
    gridGotFocus = False
  End Sub

#End Region

#Region " Turnover Grid "
  ''' <summary>
  ''' Builds a four-row table: This Period, This Year, Last Year and All Time, with zero values. It
  ''' is not read from the stock object. The Period column has no type given, so it defaults to
  ''' String.
  ''' </summary>
  Private Sub PopulateTurnoverGrid()
    'here we need to populate the datasource of the turnover grid as we have no BO to bind to

    Dim ds As New DataSet("Turnover Dataset")

    'create a new table for the dataset
    Dim dtTurnover As New DataTable("Turnover")

    'add the data columns to the datatable
    Dim dcPeriod As New DataColumn("Period")
    ' The value and quantity columns are typed as Double, so the string zeros assigned below are
    ' converted to 0 when stored.
    Dim dcTOVat As New DataColumn("TOVat", GetType(Double))
    Dim dcTOQty As New DataColumn("TOQty", GetType(Double))
    '== we now have a table showing various periods
    dtTurnover.Columns.Add(dcPeriod)
    dtTurnover.Columns.Add(dcTOVat)
    dtTurnover.Columns.Add(dcTOQty)

    ds.Tables.Add(dtTurnover)
    'add the rows to the table
    Dim drTurnover As DataRow

    'add a row for this period ...

    drTurnover = dtTurnover.NewRow
    drTurnover.Item("Period") = "This Period"
    dtTurnover.Rows.Add(drTurnover)

    'add a row for this year ...
    drTurnover = dtTurnover.NewRow
    drTurnover.Item("Period") = "This Year"
    dtTurnover.Rows.Add(drTurnover)

    'add a row for last year ...
    drTurnover = dtTurnover.NewRow
    drTurnover.Item("Period") = "Last Year"
    dtTurnover.Rows.Add(drTurnover)

    'add a row for all time ... 
    drTurnover = dtTurnover.NewRow
    drTurnover.Item("Period") = "All Time"
    dtTurnover.Rows.Add(drTurnover)

    ' Every row starts at zero for both value and quantity; nothing on this screen changes them
    ' later.
    dtTurnover.Rows(0)("TOVat") = "0.00"
    dtTurnover.Rows(0)("TOQty") = "0"
    dtTurnover.Rows(1)("TOVat") = "0.00"
    dtTurnover.Rows(1)("TOQty") = "0"
    dtTurnover.Rows(2)("TOVat") = "0.00"
    dtTurnover.Rows(2)("TOQty") = "0"
    dtTurnover.Rows(3)("TOVat") = "0.00"
    dtTurnover.Rows(3)("TOQty") = "0"

    ' Set the grids data source
    grdTurnover.DataSource = ds

  End Sub

  ''' <summary>
  ''' Refers to columns by index, so it depends on PopulateTurnoverGrid adding Period, TOVat and
  ''' TOQty in that order, and must run after it. The DP handlers later change the TOVat and TOQty
  ''' formats by key.
  ''' </summary>
  Private Sub SetupTurnoverGrid()
    ' Hide the cell borders by setting the border colour to the default window color.
    ' We shall also set the grid background color to be the same as the default window colour.
    grdTurnover.DisplayLayout.Override.CellAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
    grdTurnover.DisplayLayout.Override.RowAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
    grdTurnover.DisplayLayout.Appearance.BackColor = System.Drawing.SystemColors.Window

    With grdTurnover.DisplayLayout.Bands(0)

      ' Specify column header captions and widths
      ' and specify alignment for text boxes they are right aligned

      .Columns(0).Header.Caption = ""
      ' Column 0 is the period label column; its caption is left blank.
      .Columns(0).Width = 50
      .Columns(0).Format = "0.00"

      ' Column 1 is TOVat, the turnover value excluding VAT; its "0.00" format is replaced when
      ' the price decimal places change.
      .Columns(1).Header.Caption = "T/O - Exc. VAT"
      .Columns(1).Width = 70
      .Columns(1).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
      .Columns(1).Format = "0.00"

      ' Column 2 is TOQty; its "0" format is replaced when the quantity decimal places change.
      .Columns(2).Header.Caption = "T/O - Quantity"
      .Columns(2).Width = 70
      .Columns(2).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
      .Columns(2).Format = "0"

    End With

    ' Clicking any cell selects the whole row, and row selectors are hidden, so the grid is not
    ' edited in place.
    grdTurnover.DisplayLayout.AutoFitColumns = True
    ' Specify cell activation options 
    grdTurnover.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
    ' Disable row selectors
    grdTurnover.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False

  End Sub
#End Region

#Region " Bins/Stock Levels"

  ''' <summary>
  ''' Counts the levels whose bin has the given BinID and returns True when there are two or more.
  ''' Example: bins 5, 7 and 5 give a count of 2 for 5, so the result is True. The level list must
  ''' be a cStockLevelList for the cast to succeed.
  ''' </summary>
  Private Function DuplicateBins(ByVal binID As Integer) As Boolean
    Dim count As Integer
    Dim tmpLevlBO As cStockLevel
    Dim returnValue As Boolean
    Dim levels As cStockLevelList
    ' The late-bound field is cast once so the loop can use typed cStockLevel items.
    levels = CType(mStockLevelBObject, cStockLevelList)
    For Each tmpLevlBO In levels
      If tmpLevlBO.Bin.BinID = binID Then
        count = count + 1
      End If
    Next
    If count > 1 Then returnValue = True
    Return returnValue
  End Function

  ''' <summary>
  ''' Runs the matching validator before a level cell is committed. A refused value cancels the
  ''' update, and the cell is recorded in invalidCell so the deactivate, key and mouse handlers, and
  ''' SaveData, can return the user to it.
  ''' </summary>
  Private Sub grdBinLevels_BeforeCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeCellUpdateEventArgs) Handles grdBinLevels.BeforeCellUpdate
    Select Case UCase(e.Cell.Column.Key)
      Case "MINLEVEL"
        If ValidateMinLevel(e) = False Then
          invalidCell = e.Cell
        End If
      Case "MAXLEVEL"
        If ValidateMaxLevel(e) = False Then
          invalidCell = e.Cell
        End If
      Case "REORDERLEVEL"
        If ValidateReorderLevel(e) = False Then
          invalidCell = e.Cell
        End If
    End Select

  End Sub

  ''' <summary>
  ''' Set only by grdBinLevels_BeforeCellUpdate. SaveData clears it before committing an edit, and
  ''' each redirect handler clears it after sending the user back, so the return happens once.
  ''' </summary>
  Private invalidCell As Infragistics.Win.UltraWinGrid.UltraGridCell

  ''' <summary>
  ''' Stops the user from leaving a refused cell, reactivates it and restarts editing.
  ''' </summary>
  Private Sub grdBinLevels_BeforeCellDeactivate(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles grdBinLevels.BeforeCellDeactivate
    If Not invalidCell Is Nothing Then
      e.Cancel = True
      grdBinLevels.ActiveCell = invalidCell
      grdBinLevels.PerformAction(UltraGridAction.EnterEditMode, False, False)
      invalidCell = Nothing
    End If

  End Sub

  ''' <summary>
  ''' The same redirect on key release, so keyboard navigation away from a refused cell also brings
  ''' the user back.
  ''' </summary>
  Private Sub grdBinLevels_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdBinLevels.KeyUp
    If Not invalidCell Is Nothing Then
      e.Handled = True
      grdBinLevels.ActiveCell = invalidCell
      grdBinLevels.PerformAction(UltraGridAction.EnterEditMode, False, False)
      invalidCell = Nothing
    End If

  End Sub

  ''' <summary>
  ''' The same redirect on mouse release, for clicks on other cells.
  ''' </summary>
  Private Sub grdBinLevels_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdBinLevels.MouseUp
    If Not invalidCell Is Nothing Then
      grdBinLevels.ActiveCell = invalidCell
      grdBinLevels.PerformAction(UltraGridAction.EnterEditMode, False, False)
      invalidCell = Nothing
    End If
  End Sub

  ''' <summary>
  ''' A new minimum above the row's reorder level prompts the user. Yes cancels the update and
  ''' returns False; No keeps the value and returns True. An equal value passes. Example: reorder 10
  ''' and minimum 12 prompts; minimum 10 does not. The cell values are compared late-bound.
  ''' </summary>
  Private Function ValidateMinLevel(ByVal e As Infragistics.Win.UltraWinGrid.BeforeCellUpdateEventArgs) As Boolean
    ' Check the new minimum level against the reorder level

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
  ''' A new maximum is checked against the reorder level first, then against the minimum. Example:
  ''' reorder 10 and maximum 8 gives the first prompt; reorder 3, minimum 5 and maximum 4 gives the
  ''' second. On each prompt, Yes cancels the update and returns False.
  ''' </summary>
  Private Function ValidateMaxLevel(ByVal e As Infragistics.Win.UltraWinGrid.BeforeCellUpdateEventArgs) As Boolean
    ' Check the new maximum level against the reorder and minimum levels
    If e.NewValue < grdBinLevels.ActiveRow.Cells("ReorderLevel").Value Then
      If MessageBox.Show("The reorder level is greater than the maximum level." & vbCrLf & "Do you wish to edit this value?", "Stock Levels", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
        e.Cancel = True
        Return False
      Else
        Return True
      End If
    Else
      If e.NewValue < grdBinLevels.ActiveRow.Cells("MinLevel").Value Then
        If MessageBox.Show("The maximum level is less than the minimum level." & vbCrLf & "Do you wish to edit this value?", "Stock Levels", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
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
  ''' The reorder level is checked only when both minimum and maximum are non-zero; if either is 0,
  ''' any value passes. Example: minimum 5 and maximum 20 with reorder 25 gives the
  ''' greater-than-maximum prompt, and reorder 3 gives the less-than-minimum prompt.
  ''' </summary>
  Private Function ValidateReorderLevel(ByVal e As Infragistics.Win.UltraWinGrid.BeforeCellUpdateEventArgs) As Boolean
    ' Zero minimum or maximum is treated as not yet set, so the range checks are skipped.
    If Not CBool(grdBinLevels.ActiveRow.Cells("MinLevel").Value = 0) And Not CBool(grdBinLevels.ActiveRow.Cells("MaxLevel").Value = 0) Then
      If e.NewValue > grdBinLevels.ActiveRow.Cells("MaxLevel").Value Then
        If MessageBox.Show("The reorder level is greater than the maximum level." & vbCrLf & "Do you wish to edit this value?", "Stock Levels", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
          e.Cancel = True
          Return False
        Else
          Return True
        End If
      Else
        If e.NewValue < grdBinLevels.ActiveRow.Cells("MinLevel").Value Then
          If MessageBox.Show("The reorder level is less than the minimum level." & vbCrLf & "Do you wish to edit this value?", "Stock Levels", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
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
  ''' Returns True when the save must be blocked. With exactly one bin, it takes that bin from the
  ''' drop-down's data source, refreshes it, and assigns it to the first level, first adding a level
  ''' when addItem is True. With any other count, it shows the message and returns True.
  ''' </summary>
  Private Function validateStockLevelList(ByVal binCount As Integer, ByVal addItem As Boolean) As Boolean
    ' If a Stock Item is created but no Bin is entered set a default Bin according to the following rules:
    '** if exactly one bin exists, it is assigned to the first stock level
    '** otherwise the user is told that a Bin is required and the item is not saved

    Dim tmpBin As BRAROZO.SME.Stock.cBin
    Dim tmpLevel As BRAROZO.SME.Stock.cStockLevel
    Select Case binCount
      Case 1
        ' This object is replaced on the next line by the bin from the drop-down's data source.
        tmpBin = New cBin()

        ' The index of the drop-down's first row locates the single bin in the cBinList behind it.
        tmpBin = CType(CType(BinDropDown1.cmbBin.DataSource, cBinList).Item(BinDropDown1.cmbBin.Rows(0).Index), cBin)
        tmpBin.Refresh()

        If addItem = True Then
          tmpLevel = New cStockLevel
          tmpLevel.Bin = tmpBin
          mStockLevelBObject.Add(tmpLevel)
        End If

        ' When addItem is True and the list was empty, item 0 is the level just added; otherwise,
        ' it is the existing first level.
        mStockLevelBObject.Item(0).Bin = tmpBin

      ' SaveData blocks the zero-bin case before calling here, so from there this branch is
      ' reached with two or more bins.
      Case Else
        MessageBox.Show("A Bin is required for each Stock Item." & vbCrLf & "This Stock Item has not been saved.", "No Bin Entered", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Return True

    End Select
    Return False

  End Function
#End Region

#Region " Grid appearance "

  ''' <summary>
  ''' The base OnLoad raises the Load event, so StockDetails_Load has bound and configured the grid
  ''' before the shared grid style is applied.
  ''' </summary>
  Protected Overrides Sub OnLoad(ByVal e As EventArgs)
    MyBase.OnLoad(e)

    ' tidy up the appearance of the grid
    BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(grdBinLevels)
  End Sub

#End Region

End Class
