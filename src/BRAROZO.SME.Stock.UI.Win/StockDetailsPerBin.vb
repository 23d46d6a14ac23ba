' Shows and edits one stock item and its level for a bin, with a grid of turnover totals by
' period. It does this by handing two late-bound business objects to child controls and reacting
' to events raised on one shared event hub. The host sets the engine, the stock object and the
' level object before the control loads; Load then fills the grid, styles it and copies the
' objects into the fields. Edits come back through the hub's handlers, which write into the level
' object and set ChangesMade, and a save event writes the stock item and then the level. The save,
' save-and-close, close and change-made handlers act only in the instance whose parent form is
' active, and every handler is detached again when the control is disposed.
Option Explicit On

Imports System.ComponentModel
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.Win
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.Win.Tools
Imports Infragistics.Win.UltraWinGrid
Imports BRAROZO.SME.Codes.UI.Win
Imports BRAROZO.SME.Functions
Imports WinUiExtensions = BRAROZO.SME.UI.Win.ExtendedControlsVB
Partial Public Class StockDetailsPerBin

    ''' <summary>
    ''' Late-bound stock item: its members are resolved at run time, so every property name read
    ''' below must exist on whatever object the host assigns.
    ''' </summary>
    Dim mStockBObject As Object
    ''' <summary>
    ''' Holds either a single cStockLevel or a collection with Count and Item; PopulateTurnoverGrid
    ''' tells the two apart by type name.
    ''' </summary>
    Dim mStockLevelBObject As Object

    Private binList As New cBinList
    Private suppList As New cSupplierList
    Dim connectionString As String
    Dim appFinancials As BRAROZO.SME.Financials.BusinessLogic.appEngine
    Private m_oForms As WinManager.finWindowsManager
    ''' <summary>
    ''' Set by saveStockItemClose only when the save raised no error, and read later by
    ''' CloseSavedForm, so the form closes only after a successful save.
    ''' </summary>
    Dim closeForm As Boolean
    Private m_oFuncs As New Functions.Functions

    ''' <summary>
    ''' True while Load fills the fields, so the level change handlers ignore any events that the
    ''' filling raises.
    ''' </summary>
    Dim formLoading As Boolean
    Public ChangesMade As Boolean
    Public errorSaving As Boolean

    ''' <summary>
    ''' Shared by every instance: once one form has built the stock toolbar, later activations
    ''' rebuild it from the two cached collections below.
    ''' </summary>
    Private Shared localToolbarCreated As Boolean
    Private Shared ToolsToInsert As New Collection
    Private Shared NewPopupButtonsToInsert As New Collection

    ''' <summary>
    ''' One event hub serves all instances in the process, so every open copy of this control
    ''' receives every event; several handlers therefore first check that their own form is active.
    ''' </summary>
    Public Shared WithEvents m_Events As New Financials.Win.Events.Events


    Public Property WindowsManager() As WinManager.finWindowsManager
        Get
            WindowsManager = m_oForms
        End Get
        Set(ByVal Value As WinManager.finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    ''' <summary>
    ''' Handlers attach to the shared hub here and are removed in the Disposed handler; without that
    ''' removal the shared object would keep calling into disposed instances.
    ''' </summary>
    Public Sub New(ByVal connectString As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        AddHandler m_Events.OnStockQtyDPChangeEvent, AddressOf StockQtyDPChangeHandler
        AddHandler m_Events.OnStockPriceDPChangeEvent, AddressOf StockPriceDPChangeHandler
        AddHandler m_Events.OnStockSaveItemEvent, AddressOf saveStockItem
        AddHandler m_Events.OnStockSaveAndCloseEvent, AddressOf saveStockItemClose
        AddHandler m_Events.OnCloseSavedFormEvent, AddressOf CloseSavedForm
        AddHandler m_Events.OnStockLeadTimeChangeEvent, AddressOf LeadTimeChange
        AddHandler m_Events.OnStockReorderLevelChangeEvent, AddressOf ReorderLevelChanged
        AddHandler m_Events.OnStockMinLevelChangeEvent, AddressOf MinLevelChange
        AddHandler m_Events.OnStockMaxLevelChangeEvent, AddressOf MaxLevelChange
        AddHandler m_Events.OnChangeMadeEvent, AddressOf MadeChanges
        AddHandler m_Events.OnStockTurnoverChangeEvent, AddressOf UpdateTurnover
        AddHandler m_Events.OnGenericFormActivateEvent, AddressOf FormActivate

        'set connection string
        connectionString = connectString

    End Sub

#Region "Property Procedures"

    Public Property setAppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine
        Get
            setAppEngine = appFinancials
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
            appFinancials = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before the control loads, because populateFields reads StockID and other members
    ''' from it with no null check.
    ''' </summary>
    Public Property setStockBO() As Object
        Get
            setStockBO = mStockBObject
        End Get
        Set(ByVal vNewValue As Object)
            mStockBObject = vNewValue
        End Set
    End Property

    ''' <summary>
    ''' Also needed before load, since both populateFields and PopulateTurnoverGrid read it.
    ''' </summary>
    Public Property setStockLevelBO() As Object
        Get
            'set the value returned when requested
            setStockLevelBO = mStockLevelBObject
        End Get
        Set(ByVal vNewValue As Object)
            'sets the property value
            mStockLevelBObject = vNewValue
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Raised from inside MyBase.OnLoad, so this runs before the grid style in the OnLoad override
    ''' is applied.
    ''' </summary>
    Private Sub StockDetailsPerBin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        formLoading = True
        'fill turnover grid
        PopulateTurnoverGrid()
        ' Runs after PopulateTurnoverGrid because the band columns it formats by index exist only
        ' once the grid has a data source.
        SetupTurnoverGrid()

        'populate all fields
        populateFields()
        ' The code, the description, the decimal places and both prices are shown here but cannot
        ' be edited.
        StockCodeDesc1.txtCode.Enabled = False
        StockCodeDesc1.txtDesc.Enabled = False
        StockDP1.nudPrices.Enabled = False
        StockDP1.nudQty.Enabled = False
        StockPrices1.txtCostPrice.Enabled = False
        StockPrices1.txtSalePrice.Enabled = False

        ' Both flags are cleared last, so changes flagged while the fields were being filled do
        ' not count as user edits.
        formLoading = False
        ChangesMade = False

    End Sub

    ''' <summary>
    ''' Pushes the business objects into each child control and fills the lookups. A StockID of zero
    ''' or less counts as a new record and leaves the category, VAT, unit, nominal and supplier
    ''' fields untouched.
    ''' </summary>
    Private Sub populateFields()
        Dim bin As New cBin(connectionString)
        Dim nomCode As New cNominalAccount(connectionString)
        Dim stkLevel As New cStockLevel(connectionString)
        Dim supplier As New cSupplier(connectionString)

        'load stock code and desc
        StockCodeDesc1.setStockBO = mStockBObject
        StockCodeDesc1.LoadStockCode()

        'set up the decimal precision, which the level boxes format their values to
        StockDP1.setStockBO = mStockBObject
        StockDP1.LoadStockDP()

        'load stock levels
        StockLevels1.setStockLevelBO = mStockLevelBObject
        StockLevels1.LoadStockLevels()

        'load stock pricing
        StockPrices1.setStockBO = mStockBObject

        'only do this bit if this isn't a new record
        If mStockBObject.StockID > 0 Then

            'Get the category details
            StockCategoryCombo1.cmbStockCats.Text = mStockBObject.Category.Code()
            lblCategoryDesc.Text = mStockBObject.Category.Category()

            'pricing fields finished off here
            VatCombo1.cmbVAT.Text = mStockBObject.VatCode.Code
            lblVATDesc.Text = mStockBObject.VATCode.Description
            'update unit code of stock to ensure correct unit fields shown
            mStockBObject.UnitCode.Refresh()
            StockUnitsCombo1.cmbUnits.Text = mStockBObject.UnitCode.Unit()

            'nominal code
            If mStockBObject.NominalAccount.AccountID <> 0 Then
                'refresh all the properties
                nomCode = appFinancials.GetNominalAccount(mStockBObject.NominalAccount.AccountID)
                NomCodeCombo1.cmbNomCodes.Text = nomCode.AnalysisCode
                lblNomDesc.Text = nomCode.Description
            End If

            'Main supplier population
            If mStockBObject.MainSupplier.ContactID <> 0 Then
                ' One supplier object is reused for the main and the alternative supplier, and it
                ' is refreshed by ContactID before each code and name is read.
                supplier.ContactID = mStockBObject.MainSupplier.ContactID
                supplier.Refresh()
                cmbMainSupp.Text = supplier.Code
                lblMainSuppName.Text = supplier.Name
            End If

            'alternative supplier population
            If mStockBObject.AlternativeSupplier.ContactID <> 0 Then
                supplier.ContactID = mStockBObject.AlternativeSupplier.ContactID
                supplier.Refresh()
                cmbAltSupp.Text = supplier.Code
                lblAltSuppName.Text = supplier.Name
            End If


            'End if stockBo is for an existing record
        End If

        'load up bin number
        If mStockLevelBObject.StockID > 0 Then
            bin.BinID = mStockLevelBObject.Bin.BinID
            bin.Refresh()
            txtBin.Text = bin.Description
        End If

    End Sub


    ''' <summary>
    ''' Swaps in an empty stock item and an empty level collection, so the grid sums over no levels
    ''' and shows zero for every period.
    ''' </summary>
    Private Sub resetForm()
        Dim stkAdd As New cStock(connectionString)
        Dim stkLevelList As New cStockLevelList

        'reset bos
        setStockBO = stkAdd
        setStockLevelBO = stkLevelList

        'repopulate lists etc
        PopulateTurnoverGrid()
        populateFields()

    End Sub



    ''' <summary>
    ''' Only a False argument saves; True returns NoChangesMade without touching either object.
    ''' </summary>
    Public Function SaveData(ByVal bTestExists As Boolean) As SaveReturnEnum

        If bTestExists = False Then
            ' Reset on each save, so an earlier failure does not block a later save-and-close.
            errorSaving = False
            Try
                'check to ensure the levels fields are filled in correctly
                If StockLevels1.validateLevels() = True Then
                    ' The stock item is written before its level. If the level save throws, the
                    ' stock save has already happened, yet the catch below still reports the
                    ' record as not saved.
                    mStockBObject.Save()
                    mStockLevelBObject.NewRecord = False
                    mStockLevelBObject.Save()
                    ChangesMade = False
                Else
                    errorSaving = True
                End If

            Catch e As Exception
                MessageBox.Show("Stock Record: " & mStockBObject.Code & vbNewLine & "Has not been saved.", "Stock Save Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                errorSaving = True
                ChangesMade = True
            End Try
            ' Fired after both success and failure, carrying the item's ID, whenever a save was
            ' attempted.
            m_Events.FireStockItemRefreshEvent(mStockBObject.StockID)
        Else
            Return SaveReturnEnum.NoChangesMade
        End If
    End Function

    ''' <summary>
    ''' Handles the hub's save event. The window manager is built on first use from the parent
    ''' form's own parent, and checkIfActive lets only the active form's copy save.
    ''' </summary>
    Protected Sub saveStockItem()
        ' Only the instance whose parent form is active saves.
        If Me.ParentForm IsNot Nothing Then
            If m_oForms Is Nothing Then
                m_oForms = New WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            End If

            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) = True Then
                SaveData(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves and records whether the form may close; the close itself waits for the separate close
    ''' event handled by CloseSavedForm.
    ''' </summary>
    Protected Sub saveStockItemClose()
        If Me.ParentForm IsNot Nothing Then
            If m_oForms Is Nothing Then
                m_oForms = New WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            End If

            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) = True Then
                SaveData(False)

                If Not errorSaving Then
                    closeForm = True
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Closes the parent form only if an earlier save-and-close on this instance set closeForm.
    ''' </summary>
    Protected Sub CloseSavedForm()
        If Me.ParentForm IsNot Nothing Then
            If m_oForms Is Nothing Then
                m_oForms = New WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            End If

            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) = True Then
                'close the form
                If closeForm = True Then Me.ParentForm.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Marks unsaved changes only on the active form's copy, unlike the level handlers below, which
    ''' act in every instance that is not loading.
    ''' </summary>
    Protected Sub MadeChanges()
        If Me.ParentForm IsNot Nothing Then
            If m_oForms Is Nothing Then
                m_oForms = New WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            End If

            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) = True Then
                ChangesMade = True
            End If

        End If
    End Sub


    ' kit stuff ---------------------------------------------------------

    Protected Sub StockQtyDPChangeHandler()

        ' Passes the chosen decimal places for quantities to the levels control and to the grid's
        ' quantity column. For example, 2 selects "#0.00", so 3.14159 shows as 3.14; a value
        ' outside 0 to 4 leaves the column format as it was.
        Dim selectedDP As Integer = Convert.ToInt32(StockDP1.nudQty.Value)

        StockLevels1.setDPQuantity = selectedDP

        Select Case selectedDP

            Case 0 ' formats grid cell up to selected DP
                grdTurnover.DisplayLayout.Bands(0).Columns("TOQty").Format = "#0"

            Case 1
                grdTurnover.DisplayLayout.Bands(0).Columns("TOQty").Format = "#0.0"

            Case 2
                grdTurnover.DisplayLayout.Bands(0).Columns("TOQty").Format = "#0.00"

            Case 3
                grdTurnover.DisplayLayout.Bands(0).Columns("TOQty").Format = "#0.000"

            Case 4
                grdTurnover.DisplayLayout.Bands(0).Columns("TOQty").Format = "#0.0000"

        End Select

    End Sub

    Protected Sub StockPriceDPChangeHandler()

        ' Does the same for prices and the turnover value column TOVat, the column headed T/O -
        ' Exc. VAT.
        Dim selectedDP As Integer = Convert.ToInt32(StockDP1.nudPrices.Value)

        StockPrices1.setDPPrice = selectedDP

        Select Case selectedDP

            Case 0 ' formats grid cell up to selected DP
                grdTurnover.DisplayLayout.Bands(0).Columns("TOVat").Format = "#0"

            Case 1 ' formats grid cell up to selected DP
                grdTurnover.DisplayLayout.Bands(0).Columns("TOVat").Format = "#0.0"

            Case 2 ' formats grid cell up to selected DP
                grdTurnover.DisplayLayout.Bands(0).Columns("TOVat").Format = "#0.00"

            Case 3 ' formats grid cell up to selected DP
                grdTurnover.DisplayLayout.Bands(0).Columns("TOVat").Format = "#0.000"

            Case 4 ' formats grid cell up to selected DP
                grdTurnover.DisplayLayout.Bands(0).Columns("TOVat").Format = "#0.0000"

        End Select

    End Sub
    ''' <summary>
    ''' Empty text is stored as zero. Non-numeric text makes CType throw, and fractional text is
    ''' rounded to a whole number.
    ''' </summary>
    Protected Sub LeadTimeChange()
        If formLoading = False Then
            'indicate a change has been made
            ChangesMade = True

            'set the lead time change
            If Len(StockLevels1.txtLeadTime.Text) > 0 Then
                mStockLevelBObject.LeadTime = CType(StockLevels1.txtLeadTime.Text, Integer)
            Else
                mStockLevelBObject.LeadTime = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' Follows the same rules as lead time, but the value is stored as a Double, so fractional
    ''' levels keep their fraction.
    ''' </summary>
    Protected Sub ReorderLevelChanged()
        If formLoading = False Then
            'indicate a change has been made
            ChangesMade = True

            'set the reorder level
            If Len(StockLevels1.txtReorderLevel.Text) > 0 Then
                mStockLevelBObject.ReorderLevel = CType(StockLevels1.txtReorderLevel.Text, Double)
            Else
                mStockLevelBObject.ReorderLevel = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Empty text stores zero; non-numeric text makes CType throw.
    ''' </summary>
    Protected Sub MinLevelChange()
        If formLoading = False Then
            'indicate a change has been made
            ChangesMade = True

            'change min level
            If Len(StockLevels1.txtMinLevel.Text) > 0 Then
                mStockLevelBObject.MinLevel = CType(StockLevels1.txtMinLevel.Text, Double)
            Else
                mStockLevelBObject.MinLevel = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Empty text stores zero; non-numeric text makes CType throw.
    ''' </summary>
    Protected Sub MaxLevelChange()
        If formLoading = False Then
            'indicate a change has been made
            ChangesMade = True

            'change max level
            If Len(StockLevels1.txtMaxLevel.Text) > 0 Then
                mStockLevelBObject.MaxLevel = CType(StockLevels1.txtMaxLevel.Text, Double)
            Else
                mStockLevelBObject.MaxLevel = 0
            End If
        End If
    End Sub

    Protected Sub UpdateTurnover()
        ' The stored level is read into an object of its own, and only its current level and
        ' turnover, which goods in and out and invoices move, are taken into the level shown, so
        ' unsaved edits of the other fields stay.
        Dim stored As New cStockLevel(connectionString)
        ' The stored copy is located by the bin and stock ID of the level being shown.
        stored.Bin = mStockLevelBObject.Bin
        stored.StockID = mStockLevelBObject.StockID
        stored.Refresh()
        CommonStockFuncs.TakePostedFigures(mStockLevelBObject, stored)

        'fill turnover grid with new object
        PopulateTurnoverGrid()
    End Sub

    ''' <summary>
    ''' Rebuilds the stock toolbar when this control's parent form becomes active. The first time in
    ''' the process, it loads the full toolbar and caches its tools and popup buttons in the shared
    ''' fields; every later activation, from any instance, recreates the toolbar from those caches.
    ''' </summary>
    Protected Sub FormActivate(ByVal ActiveForm As Form)
        Dim clsToolbars As New CommonStockFuncs(appFinancials)
        If Me.ParentForm IsNot Nothing Then
            If m_oForms Is Nothing Then
                m_oForms = New WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            End If

            If ActiveForm Is Me.ParentForm Then
                If (localToolbarCreated = True) Then
                    clsToolbars.CreateSpecificToolbar(ToolsToInsert, Nothing, NewPopupButtonsToInsert, CommonStockFuncs.stockToolbar, CommonStockFuncs.stockToolbarManager)
                Else

                    clsToolbars.LoadStockToolbar(CommonStockFuncs.stockToolbar, CommonStockFuncs.stockToolbarManager, CommonStockFuncs.FormType.StockItemExisting)
                    ToolsToInsert = clsToolbars.collToolsToInsert
                    NewPopupButtonsToInsert = clsToolbars.collPopupButtonsToInsert
                    localToolbarCreated = True
                End If
            End If
        End If

        clsToolbars = Nothing
    End Sub

    ''' <summary>
    ''' Detaches every handler attached in the constructor; because the hub is shared, any handler
    ''' left in place would keep this instance reachable and answering events after disposal.
    ''' </summary>
    Private Sub StockDetailsPerBin_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        RemoveHandler m_Events.OnStockQtyDPChangeEvent, AddressOf StockQtyDPChangeHandler
        RemoveHandler m_Events.OnStockPriceDPChangeEvent, AddressOf StockPriceDPChangeHandler
        RemoveHandler m_Events.OnStockSaveItemEvent, AddressOf saveStockItem
        RemoveHandler m_Events.OnStockSaveAndCloseEvent, AddressOf saveStockItemClose
        RemoveHandler m_Events.OnCloseSavedFormEvent, AddressOf CloseSavedForm
        RemoveHandler m_Events.OnStockLeadTimeChangeEvent, AddressOf LeadTimeChange
        RemoveHandler m_Events.OnStockReorderLevelChangeEvent, AddressOf ReorderLevelChanged
        RemoveHandler m_Events.OnStockMinLevelChangeEvent, AddressOf MinLevelChange
        RemoveHandler m_Events.OnStockMaxLevelChangeEvent, AddressOf MaxLevelChange
        RemoveHandler m_Events.OnChangeMadeEvent, AddressOf MadeChanges
        RemoveHandler m_Events.OnStockTurnoverChangeEvent, AddressOf UpdateTurnover
        RemoveHandler m_Events.OnGenericFormActivateEvent, AddressOf FormActivate
    End Sub

    ' ----------------------------------------------------------------------------------------

    'populate the turnover grid
    Private Sub PopulateTurnoverGrid()
        ' Builds a fresh one-table dataset with four rows at fixed positions (0 This Period, 1
        ' This Year, 2 Last Year, 3 All Time) and fills the TOVat and TOQty columns from the level
        ' object. With no level object, the rows keep only their labels.
        Dim pColumn As DataColumn
        Dim qColumn As DataColumn
        Dim vColumn As DataColumn
        Dim sRow As DataRow
        Dim totalAT As Double
        Dim totalLY As Double
        Dim totalTP As Double
        Dim totalTY As Double
        Dim toAT As Double
        Dim toLY As Double
        Dim toTP As Double
        Dim toTY As Double
        Dim count As Integer
        Dim oStockBO As cStockLevel

        Dim sData As New DataSet("Turnover Dataset")
        Dim dSource As New DataTable("Turnover")


        'set default values for all totals fields
        totalAT = 0
        totalLY = 0
        totalTP = 0
        totalTY = 0
        toAT = 0
        toLY = 0
        toTP = 0
        toTY = 0

        'create the pref column
        pColumn = New DataColumn("Period")

        'create the value column
        vColumn = New DataColumn("TOVat", GetType(System.Double))

        'create the quantity column
        qColumn = New DataColumn("TOQty", GetType(System.Double))

        'instantiate new stock business object
        oStockBO = New cStockLevel(connectionString)

        ' The grid is unbound before the new dataset is built and is bound again at the end.
        grdTurnover.DataSource = Nothing

        'add the columns
        dSource.Columns.Add(pColumn)
        dSource.Columns.Add(vColumn)
        dSource.Columns.Add(qColumn)

        'build the table
        sData.Tables.Add(dSource)

        'add the rows
        'This Period row
        sRow = dSource.NewRow
        sRow.Item("Period") = "This Period"
        dSource.Rows.Add(sRow)

        'This Year row
        sRow = dSource.NewRow
        sRow.Item("Period") = "This Year"
        dSource.Rows.Add(sRow)

        'Last year row
        sRow = dSource.NewRow
        sRow.Item("Period") = "Last Year"
        dSource.Rows.Add(sRow)

        'All Time Row
        sRow = dSource.NewRow
        sRow.Item("Period") = "All Time"
        dSource.Rows.Add(sRow)

        If Not mStockLevelBObject Is Nothing Then
            ' This is for a single stockLevel object
            If UCase(mStockLevelBObject.GetType.Name) = "CSTOCKLEVEL" Then

                ' The quantity is stored unrounded in the Double column; the column format sets
                ' the shown precision.
                dSource.Rows.Item(0).Item("TOQty") = mStockLevelBObject.QtyTP()
                dSource.Rows.Item(1).Item("TOQty") = mStockLevelBObject.QtyTY()
                dSource.Rows.Item(2).Item("TOQty") = mStockLevelBObject.QtyLY()
                dSource.Rows.Item(3).Item("TOQty") = mStockLevelBObject.QtyAT()

                ' The column was created as TOVat; DataRow lookup by name ignores case when only
                ' one column matches, so TOVAT reaches the same column.
                dSource.Rows.Item(0).Item("TOVAT") = mStockLevelBObject.ToTP()
                dSource.Rows.Item(1).Item("TOVAT") = mStockLevelBObject.ToTY()
                dSource.Rows.Item(2).Item("TOVAT") = mStockLevelBObject.ToLY()
                dSource.Rows.Item(3).Item("TOVAT") = mStockLevelBObject.ToAT()

            Else
                ' This is for a collection of stock objects
                For count = 0 To mStockLevelBObject.Count - 1
                    oStockBO = mStockLevelBObject.Item(count)
                    totalAT += oStockBO.QtyAT
                    totalLY += oStockBO.QtyLY
                    totalTP += oStockBO.QtyTP
                    totalTY += oStockBO.QtyTY

                    toAT += oStockBO.ToAT
                    toLY += oStockBO.ToLY
                    toTP += oStockBO.ToTP
                    toTY += oStockBO.ToTY
                Next

                'set all totals fields in the turnover control
                dSource.Rows.Item(0).Item("TOQty") = totalTP
                dSource.Rows.Item(1).Item("TOQty") = totalTY
                dSource.Rows.Item(2).Item("TOQty") = totalLY
                dSource.Rows.Item(3).Item("TOQty") = totalAT


                dSource.Rows.Item(0).Item("TOVat") = toTP
                dSource.Rows.Item(1).Item("TOVat") = toTY
                dSource.Rows.Item(2).Item("TOVat") = toLY
                dSource.Rows.Item(3).Item("TOVat") = toAT
            End If
        End If

        grdTurnover.DataSource = sData
        ' FireInitializeRow makes the grid raise InitializeRow again for every row after the
        ' rebind.
        grdTurnover.Rows.Refresh(RefreshRow.FireInitializeRow)
    End Sub

    'setup the turnover grid once
    Private Sub SetupTurnoverGrid()
        ' Columns are styled by index in the order PopulateTurnoverGrid adds them: 0 Period, 1
        ' TOVat, 2 TOQty. The "0.00" formats hold until a decimal-places event replaces those of
        ' TOVat and TOQty.
        grdTurnover.DisplayLayout.Override.CellAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
        grdTurnover.DisplayLayout.Override.RowAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
        grdTurnover.DisplayLayout.Appearance.BackColor = System.Drawing.SystemColors.Window
        With grdTurnover.DisplayLayout.Bands(0)
            .Columns(0).Header.Caption = ""
            .Columns(0).Width = 50
            .Columns(0).Format = "0.00"
            .Columns(1).Header.Caption = "T/O - Exc. VAT"
            .Columns(1).Width = 70
            .Columns(1).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Columns(1).Format = "0.00"
            .Columns(2).Header.Caption = "T/O - Quantity"
            .Columns(2).Width = 70
            .Columns(2).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Columns(2).Format = "0.00"
        End With
        grdTurnover.DisplayLayout.AutoFitColumns = True
        grdTurnover.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        grdTurnover.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
    End Sub

    ''' <summary>
    ''' MyBase.OnLoad raises Load, so the shared grid style is applied after StockDetailsPerBin_Load
    ''' has filled and set up the grid.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)

        WinUiExtensions.VisualStyles.Colors.SetGridStyle(grdTurnover)
    End Sub
End Class
