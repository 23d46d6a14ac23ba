' Edits company-wide default values, each keyed by a Type and SubType pair; the code's own
' comments name the types as 1 customer, 2 supplier, 3 stock and 4 invoice. On load, each entry in
' the engine's CompanyDefaultsList is copied into its matching control while formLoading stops
' change tracking. Later edits reach addDefaultChanged, either from the form's own control
' handlers or from shared events raised by the child combos. addDefaultChanged records each
' distinct pair once in arrDefaultsChanged. On Save, saveDefaults reads the current control value
' for every recorded pair, saves it, and then clears and repopulates the engine's list.
' setAppEngine must be assigned before the form loads, because the Load handler reads
' appFinancials.CompanyDefaultsList.
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Codes
Imports System.Windows.Forms

Public Class CompanyDefaults
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Engine that supplies the defaults list and is passed on to the child combos; it stays
    ''' Nothing until setAppEngine is assigned.
    ''' </summary>
    Private appFinancials As appEngine
    Private connectionString As String
    ''' <summary>
    ''' Starts as an empty list and is replaced by the engine's CompanyDefaultsList in Load and
    ''' again after a save.
    ''' </summary>
    Private companyDefaults As cDefaultsList = New cDefaultsList

    ''' <summary>
    ''' Two rows by n columns: row 0 holds Type and row 1 holds SubType, one column per changed
    ''' default. Example: a customer nominal code change followed by a stock bin change gives
    ''' (0,0)=1, (1,0)=2, (0,1)=3, (1,1)=14. The array stays Nothing until the first recorded
    ''' change.
    ''' </summary>
    Private arrDefaultsChanged(,) As Integer
    ''' <summary>
    ''' Set by getPanel to 1-4 from the selected tab, so the tab position doubles as the default
    ''' Type in handlers whose event does not say which combo fired.
    ''' </summary>
    Private panel As Integer
    ''' <summary>
    ''' True while Load pushes stored values into controls, so the change events those assignments
    ''' raise are not recorded as user edits.
    ''' </summary>
    Private formLoading As Boolean

#Region "Variable Declarations"

    ''' <summary>
    ''' An events instance held for the form's lifetime; the handlers below are attached through the
    ''' type's shared events rather than through this field.
    ''' </summary>
    Private WithEvents m_Events As BRAROZO.SME.Financials.Win.Events.Events = New BRAROZO.SME.Financials.Win.Events.Events
#End Region

    ''' <summary>
    ''' Stores the connection string before InitializeComponent so it can be handed straight to the
    ''' category combos, then subscribes to the shared selection events.
    ''' </summary>
    Public Sub New(ByVal connectString As String)
        MyBase.New()

        connectionString = connectString

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The four category combos take the connection string directly, while the other combos
        ' receive the engine through setAppEngine.
        CustCategoryCombo1.connectString = connectionString
        CustCategoryCombo2.connectString = connectionString
        SuppCategoryCombo1.connectString = connectionString
        SuppCategoryCombo2.connectString = connectionString

        ' These events are shared on the Events type, so a matching combo raising one reaches this
        ' form's handler for as long as the subscription exists.
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnVATCodeSelectedEvent, AddressOf VATCodeModified
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNomAccountSelectedEvent, AddressOf NomCodeModified
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnPSDiscSelectedEvent, AddressOf PSDiscModified
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnECCodeSelectedEvent, AddressOf ECCodeModified
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnContactCategorySelectedEvent, AddressOf ContactCategoryModified
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockQtyDPChangeEvent, AddressOf DPQtyModified
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockPriceDPChangeEvent, AddressOf DPPriceModified
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockUnitSelectedEvent, AddressOf UnitsModified
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockBinSelectedEvent, AddressOf BinModified
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnInvoiceTypeSelectedEvent, AddressOf InvoiceTypeModified
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockCategorySelectedEvent, AddressOf StockCatModified
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnInvoiceTypeSelectedEvent, AddressOf InvoiceTypeModified
    End Sub

    ''' <summary>
    ''' Assigning the engine also pushes it into ten child combos; assigning Nothing stores it but
    ''' skips that step.
    ''' </summary>
    Public Property setAppEngine() As appEngine
        Get
            Return appFinancials
        End Get
        Set(ByVal Value As appEngine)
            appFinancials = Value
            If Not appFinancials Is Nothing Then
                StockCatCombo.setAppEngine = appFinancials
                CustECCombo.setAppEngine = appFinancials
                CustNomCodeCombo.setAppEngine = appFinancials
                CustPsDiscCombo.setAppEngine = appFinancials
                SuppECCombo.setAppEngine = appFinancials
                SuppNomCodeCombo.setAppEngine = appFinancials
                StockVatCombo.setAppEngine = appFinancials
                StockUnitCombo.setAppEngine = appFinancials
                StockNomCodeCombo.setAppEngine = appFinancials
                StockBinCombo.setAppEngine = appFinancials
            End If
        End Set
    End Property

    ''' <summary>
    ''' Help is set up first, and then the stored defaults are loaded into the controls with change
    ''' tracking suspended.
    ''' </summary>
    Private Sub CompanyDefaults_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The help file is resolved relative to the application's startup folder. Each tab page
        ' and its direct child controls get that tab's topic; a Controls loop does not descend
        ' into nested containers.
        HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"

        HelpProvider1.SetHelpKeyword(UltraTabPageControl1, "defaults_customer.htm")
        HelpProvider1.SetHelpNavigator(UltraTabPageControl1, Windows.Forms.HelpNavigator.Topic)
        Dim Ctrl As Windows.Forms.Control
        For Each Ctrl In UltraTabPageControl1.Controls
            HelpProvider1.SetHelpKeyword(Ctrl, "defaults_customer.htm")
            HelpProvider1.SetHelpNavigator(Ctrl, Windows.Forms.HelpNavigator.Topic)
        Next

        HelpProvider1.SetHelpKeyword(UltraTabPageControl2, "defaults_supplier.htm")
        HelpProvider1.SetHelpNavigator(UltraTabPageControl2, Windows.Forms.HelpNavigator.Topic)
        For Each Ctrl In UltraTabPageControl2.Controls
            HelpProvider1.SetHelpKeyword(Ctrl, "defaults_supplier.htm")
            HelpProvider1.SetHelpNavigator(Ctrl, Windows.Forms.HelpNavigator.Topic)
        Next

        HelpProvider1.SetHelpKeyword(UltraTabPageControl3, "defaults_stock.htm")
        HelpProvider1.SetHelpNavigator(UltraTabPageControl3, Windows.Forms.HelpNavigator.Topic)
        For Each Ctrl In UltraTabPageControl3.Controls
            HelpProvider1.SetHelpKeyword(Ctrl, "defaults_stock.htm")
            HelpProvider1.SetHelpNavigator(Ctrl, Windows.Forms.HelpNavigator.Topic)
        Next

        HelpProvider1.SetHelpKeyword(UltraTabPageControl4, "defaults_invoice.htm")
        HelpProvider1.SetHelpNavigator(UltraTabPageControl4, Windows.Forms.HelpNavigator.Topic)
        For Each Ctrl In UltraTabPageControl4.Controls
            HelpProvider1.SetHelpKeyword(Ctrl, "defaults_invoice.htm")
            HelpProvider1.SetHelpNavigator(Ctrl, Windows.Forms.HelpNavigator.Topic)
        Next


        Dim defaults As cDefaults
        ' Raised here, before any control value is assigned below, so that no change handler
        ' records those assignments.
        formLoading = True

        'Set the Category dropdownstyles to Dropdownlist
        CustCategoryCombo1.cmbCat.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDownList
        CustCategoryCombo2.cmbCat.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDownList

        ' DropDownList restricts these combos to items from their lists, so stored text that
        ' matches no item is not kept as free text.
        SuppCategoryCombo1.cmbCat.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDownList
        SuppCategoryCombo2.cmbCat.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDownList

        StockCatCombo.cmbStockCats.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDownList
        StockBinCombo.cmbBin.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDownList
        StockUnitCombo.cmbUnits.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDownList

        ' Caps the narrative at 100 characters, which is therefore the longest value saveDefaults
        ' can store for pair (4,15).
        txtNarrative.MaxLength = 100

        ' Needs setAppEngine to have been assigned first, because appFinancials is read here.
        companyDefaults = appFinancials.CompanyDefaultsList

        ' Each entry is routed first by Type and then by SubType, and pairs with no case here are
        ' ignored. A SubType number means the same kind of field across types; for example, 2 is
        ' the nominal code for customer, supplier and stock.
        For Each defaults In companyDefaults
            Select Case defaults.Type
                Case 1
                    'Customer Defaults
                    Select Case defaults.SubType
                        Case 2 'Nominal Code
                            CustNomCodeCombo.cmbNomCodes.Text = defaults.DefaultValue

                        Case 8 'PS Discount
                            CustPsDiscCombo.cmbPSDisc.Text = defaults.DefaultValue

                        Case 9 'EC Code
                            CustECCombo.cmbECCodes.Text = defaults.DefaultValue

                        Case 5 'Category 1
                            CustCategoryCombo1.cmbCat.Text = defaults.DefaultValue

                        Case 6 'Category 2
                            CustCategoryCombo2.cmbCat.Text = defaults.DefaultValue

                        Case 10 'Credit Limit
                            ' Only non-empty stored values are assigned, so an empty credit limit
                            ' leaves the editor at its designer value.
                            If defaults.DefaultValue.Length > 0 Then txtCustCreditLimit.Text = defaults.DefaultValue

                    End Select


                Case 4
                    'Invoice Defaults
                    Select Case defaults.SubType
                        Case 15 'Narrative
                            txtNarrative.Text = defaults.DefaultValue

                        Case 16 'Invoice Type
                            ' The stored value is the row index written by saveDefaults as a
                            ' string; for example, "2" selects the third row. Blank or whitespace
                            ' values are skipped, and text that CInt cannot convert raises an
                            ' error.
                            If defaults.DefaultValue.Trim.Length > 0 Then InvoiceTypeCombo.cmbInvType.SelectedRow = InvoiceTypeCombo.cmbInvType.Rows(CInt(defaults.DefaultValue))

                    End Select

                Case 3
                    'Stock Defaults
                    Select Case defaults.SubType
                        Case 1
                            'VAT
                            StockVatCombo.cmbVAT.Text = defaults.DefaultValue

                        Case 2
                            'Nominal Code
                            StockNomCodeCombo.cmbNomCodes.Text = defaults.DefaultValue

                        Case 11
                            'DP Qty
                            StockDP1.nudQty.Text = defaults.DefaultValue

                        Case 12
                            'DP Price
                            StockDP1.nudPrices.Text = defaults.DefaultValue

                        Case 7
                            'Category
                            StockCatCombo.cmbStockCats.Text = defaults.DefaultValue

                        ' The unit is matched through Value rather than Text, and saveDefaults
                        ' reads Value back, so both sides use the same representation.
                        Case 13
                            'Unit
                            StockUnitCombo.cmbUnits.Value = defaults.DefaultValue

                        Case 14
                            'Bin
                            StockBinCombo.cmbBin.Text = defaults.DefaultValue

                    End Select

                Case 2

                    'Supplier Defaults
                    Select Case defaults.SubType
                        Case 2
                            'Nominal Code
                            SuppNomCodeCombo.cmbNomCodes.Text = defaults.DefaultValue

                        Case 9
                            'EC Code
                            SuppECCombo.cmbECCodes.Text = defaults.DefaultValue

                        Case 5
                            'Category 1
                            SuppCategoryCombo1.cmbCat.Text = defaults.DefaultValue

                        Case 6
                            'Category 2
                            SuppCategoryCombo2.cmbCat.Text = defaults.DefaultValue

                        Case 10
                            'Credit Limit
                            If defaults.DefaultValue.Length > 0 Then txtSuppCreditLimit.Text = defaults.DefaultValue

                    End Select
            End Select
        Next

        ' From here on, control changes count as user edits and are recorded.
        formLoading = False
    End Sub

    ''' <summary>
    ''' Removes the shared-event subscriptions; a shared event would otherwise keep referencing this
    ''' form and keep invoking its handlers after disposal.
    ''' </summary>
    Private Sub CompanyDefaults_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnVATCodeSelectedEvent, AddressOf VATCodeModified
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNomAccountSelectedEvent, AddressOf NomCodeModified
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnPSDiscSelectedEvent, AddressOf PSDiscModified
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnECCodeSelectedEvent, AddressOf ECCodeModified
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnContactCategorySelectedEvent, AddressOf ContactCategoryModified
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockQtyDPChangeEvent, AddressOf DPQtyModified
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockPriceDPChangeEvent, AddressOf DPPriceModified
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockUnitSelectedEvent, AddressOf UnitsModified
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockBinSelectedEvent, AddressOf BinModified
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnInvoiceTypeSelectedEvent, AddressOf InvoiceTypeModified
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockCategorySelectedEvent, AddressOf StockCatModified
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnInvoiceTypeSelectedEvent, AddressOf InvoiceTypeModified
    End Sub

    ''' <summary>
    ''' Closes without saving, so any pairs recorded in arrDefaultsChanged are dropped with the
    ''' form.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Saves the recorded changes before closing.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        saveDefaults()
        Me.Close()
    End Sub

    Private Sub txtNarrative_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        addDefaultChanged(4, 15)

    End Sub

    ''' <summary>
    ''' Records the customer credit limit pair (1,10); the assignment made during Load is ignored
    ''' because formLoading is set.
    ''' </summary>
    Private Sub txtCustCreditLimit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCustCreditLimit.ValueChanged

        addDefaultChanged(1, 10)

    End Sub

    Private Sub txtSuppCreditLimit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSuppCreditLimit.ValueChanged

        addDefaultChanged(2, 10)

    End Sub


#Region "Event Handling Methods"
    ''' <summary>
    ''' The only VAT combo shown is on the stock tab, but the Type still comes from the selected tab
    ''' via getPanel.
    ''' </summary>
    Protected Sub VATCodeModified()

        Call getPanel()

        addDefaultChanged(panel, 1)

        lblStockVATDesc.Text = StockVatCombo.VATDescription

    End Sub

    ''' <summary>
    ''' One shared event serves all three nominal combos, so the selected tab decides both the pair
    ''' recorded and the label refreshed. For example, with the second tab selected it records (2,2)
    ''' and updates lblSuppNomDesc.
    ''' </summary>
    Protected Sub NomCodeModified()

        Call getPanel()

        addDefaultChanged(panel, 2)

        Select Case panel
            Case 1
                lblCustNomDesc.Text = CustNomCodeCombo.NomDescription

            Case 2
                lblSuppNomDesc.Text = SuppNomCodeCombo.NomDescription

            Case 3
                lblStockNomDesc.Text = StockNomCodeCombo.NomDescription
        End Select

    End Sub

    'This is only applicable to Customer Defaults
    Protected Sub PSDiscModified()

        ' Fixed Type 1 is used because the PS discount combo exists only on the customer tab.
        addDefaultChanged(1, 8)

        lblCustPSDiscPercent.Text = CustPsDiscCombo.PSDiscPercent & "%"


    End Sub

    ''' <summary>
    ''' Only panels 1 and 2 refresh an EC country label, but the pair is recorded for whatever panel
    ''' is selected.
    ''' </summary>
    Protected Sub ECCodeModified()

        Call getPanel()

        addDefaultChanged(panel, 9)

        Select Case panel
            Case 1
                lblCustECCountry.Text = CustECCombo.ECCountry

            Case 2
                lblSuppECCountry.Text = SuppECCombo.ECCountry
        End Select

    End Sub

    ''' <summary>
    ''' The event does not say which of the two category combos changed, so both SubTypes 5 and 6
    ''' are recorded. saveDefaults then rewrites both with their current text. Any panel other than
    ''' 1 refreshes the supplier labels.
    ''' </summary>
    Protected Sub ContactCategoryModified()

        Call getPanel()

        addDefaultChanged(panel, 5)
        addDefaultChanged(panel, 6)

        If panel = 1 Then
            lblCustCat1Desc.Text = CustCategoryCombo1.CatDescription
            lblCustCat2Desc.Text = CustCategoryCombo2.CatDescription
        Else
            lblSuppCat1Desc.Text = SuppCategoryCombo1.CatDescription
            lblSuppCat2Desc.Text = SuppCategoryCombo2.CatDescription
        End If

    End Sub

    'This modifies the Stock DPs available in Company Defaults
    Protected Sub DPQtyModified()
        ' Fixed Type 3 is used because the decimal-place controls exist only on the stock tab.
        addDefaultChanged(3, 11)
    End Sub
    Protected Sub DPPriceModified()
        addDefaultChanged(3, 12)
    End Sub

    Protected Sub UnitsModified()
        addDefaultChanged(3, 13)
    End Sub

    Protected Sub BinModified()
        addDefaultChanged(3, 14)
    End Sub

    ''' <summary>
    ''' Records the invoice type pair (4,16); the value saved later is the selected row's index.
    ''' </summary>
    Protected Sub InvoiceTypeModified()
        addDefaultChanged(4, 16)
    End Sub
    Protected Sub StockCatModified()
        addDefaultChanged(3, 7)
        lblStockCatDesc.Text = StockCatCombo.StockCatDescription
    End Sub

#End Region

    ''' <summary>
    ''' Adds a Type/SubType pair to arrDefaultsChanged unless it is already present, and does
    ''' nothing while formLoading is set. A linear scan over the columns prevents duplicates, so
    ''' saveDefaults writes each default at most once.
    ''' </summary>
    Private Sub addDefaultChanged(ByVal type As Integer, ByVal subType As Integer)
        Dim cnt As Integer
        Dim exists As Boolean

        If Not formLoading Then

            If Not arrDefaultsChanged Is Nothing Then

                'If arrDefaultsChanged is not nothing then determine if we've already added this default
                For cnt = 0 To arrDefaultsChanged.GetUpperBound(1)
                    ' Both dimensions are compared, so (1,2) and (2,2) count as different
                    ' defaults.
                    If arrDefaultsChanged.GetValue(0, cnt) = type And arrDefaultsChanged.GetValue(1, cnt) = subType Then exists = True
                Next
            End If

            If Not exists Then

                If arrDefaultsChanged Is Nothing Then
                    ' The first entry creates a 2×1 array (upper bounds 1 and 0), which gives row
                    ' 0 for Type and row 1 for SubType.
                    ReDim Preserve arrDefaultsChanged(1, 0)
                Else
                    ' ReDim Preserve can resize only the last dimension, which is why pairs are
                    ' stored as columns. For example, bounds (1,2) become (1,3), and the new pair
                    ' goes in column 3.
                    ReDim Preserve arrDefaultsChanged(arrDefaultsChanged.GetUpperBound(0), arrDefaultsChanged.GetUpperBound(1) + 1)
                End If

                arrDefaultsChanged(0, arrDefaultsChanged.GetUpperBound(1)) = type
                arrDefaultsChanged(1, arrDefaultsChanged.GetUpperBound(1)) = subType

            End If

        End If

    End Sub

    ''' <summary>
    ''' Builds a fresh cDefaults for each recorded pair and fills DefaultValue from the control that
    ''' matches the pair; a pair with no case leaves DefaultValue unassigned.
    ''' </summary>
    Private Sub saveDefaults()
        Dim cnt As Integer
        Dim saveDefault As cDefaults

        ' When nothing was recorded, nothing is saved and the engine's list is not reloaded.
        If Not arrDefaultsChanged Is Nothing Then

            For cnt = 0 To arrDefaultsChanged.GetUpperBound(1)
                saveDefault = New cDefaults(connectionString)
                saveDefault.Type = arrDefaultsChanged.GetValue(0, cnt)
                saveDefault.SubType = arrDefaultsChanged.GetValue(1, cnt)
                Select Case saveDefault.Type
                    Case 1
                        Select Case saveDefault.SubType
                            Case 2 'Nominal Code
                                saveDefault.DefaultValue = CustNomCodeCombo.cmbNomCodes.Text

                            Case 8 'PS Discount
                                saveDefault.DefaultValue = CustPsDiscCombo.cmbPSDisc.Text

                            Case 9 'EC Code
                                saveDefault.DefaultValue = CustECCombo.cmbECCodes.Text

                            Case 5 'Category 1
                                saveDefault.DefaultValue = CustCategoryCombo1.cmbCat.Text

                            Case 6 'Category 2
                                saveDefault.DefaultValue = CustCategoryCombo2.cmbCat.Text

                            Case 10 'Credit LImit
                                saveDefault.DefaultValue = txtCustCreditLimit.Text
                        End Select

                    Case 4
                        'Invoice Defaults
                        Select Case saveDefault.SubType
                            Case 15
                                'Narrative
                                saveDefault.DefaultValue = txtNarrative.Text

                            ' The row index is stored as a string, and Load turns it back into a
                            ' row with CInt.
                            Case 16
                                'Invoice Type
                                saveDefault.DefaultValue = CStr(InvoiceTypeCombo.cmbInvType.SelectedRow.Index)

                        End Select

                    Case 3
                        'Stock Defaults
                        Select Case saveDefault.SubType
                            Case 1
                                'VAT
                                saveDefault.DefaultValue = StockVatCombo.cmbVAT.Text

                            Case 2
                                'Nominal Code
                                saveDefault.DefaultValue = StockNomCodeCombo.cmbNomCodes.Text

                            Case 11
                                'DP Qty
                                saveDefault.DefaultValue = StockDP1.nudQty.Text

                            Case 12
                                'DP Price
                                saveDefault.DefaultValue = StockDP1.nudPrices.Text

                            Case 7
                                'Category
                                saveDefault.DefaultValue = StockCatCombo.cmbStockCats.Text

                            ' Reads Value rather than Text, matching how Load assigns the unit.
                            Case 13
                                'Unit
                                saveDefault.DefaultValue = StockUnitCombo.cmbUnits.Value

                            Case 14
                                'Bin
                                saveDefault.DefaultValue = StockBinCombo.cmbBin.Text
                        End Select

                    Case 2
                        'Supplier Defaults
                        Select Case saveDefault.SubType
                            Case 2 'Nominal Code
                                saveDefault.DefaultValue = SuppNomCodeCombo.cmbNomCodes.Text

                            Case 9 'EC Code
                                saveDefault.DefaultValue = SuppECCombo.cmbECCodes.Text

                            Case 5 'Category 1
                                saveDefault.DefaultValue = SuppCategoryCombo1.cmbCat.Text

                            Case 6 'Category 2
                                saveDefault.DefaultValue = SuppCategoryCombo2.cmbCat.Text

                            Case 10 'Credit limit
                                saveDefault.DefaultValue = txtSuppCreditLimit.Text
                        End Select
                End Select

                ' Each record is flagged as not new before Save.
                saveDefault.IsNew = False
                saveDefault.Save()
            Next

            'Clear and repopulate the CompanyDefaultsList Object
            appFinancials.CompanyDefaultsList.Clear()
            ' The list is reloaded with this form's connection string, so the engine exposes the
            ' values just saved.
            appFinancials.CompanyDefaultsList.Populate(connectionString)
            companyDefaults = appFinancials.CompanyDefaultsList

        End If

    End Sub

    ''' <summary>
    ''' Maps tabs 0-3 to panel 1-4; if no tab is selected, panel keeps its previous value, which
    ''' starts at 0.
    ''' </summary>
    Private Sub getPanel()
        'get the current panel
        If UltraTabControl1.Tabs(0).Selected Then
            panel = 1
        ElseIf UltraTabControl1.Tabs(1).Selected Then
            panel = 2
        ElseIf UltraTabControl1.Tabs(2).Selected Then
            panel = 3
        ElseIf UltraTabControl1.Tabs(3).Selected Then
            panel = 4
        End If

    End Sub

    ''' <summary>
    ''' On invalid input, restores the last valid value and lets focus leave instead of trapping the
    ''' user in the field.
    ''' </summary>
    Private Sub txtCustCreditLimit_ValidationError(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.ValidationErrorEventArgs) Handles txtCustCreditLimit.ValidationError
        txtCustCreditLimit.Value = e.LastValidValue
        e.RetainFocus = False
    End Sub

    Private Sub txtSuppCreditLimit_ValidationError(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.ValidationErrorEventArgs) Handles txtSuppCreditLimit.ValidationError
        txtSuppCreditLimit.Value = e.LastValidValue
        e.RetainFocus = False
    End Sub

    ''' <summary>
    ''' Selects the whole value on entry so that typing replaces it.
    ''' </summary>
    Private Sub txtCustCreditLimit_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCustCreditLimit.Enter
        txtCustCreditLimit.SelectAll()
    End Sub

    Private Sub txtSuppCreditLimit_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSuppCreditLimit.Enter
        txtSuppCreditLimit.SelectAll()
    End Sub

    ''' <summary>
    ''' The handler wired to txtNarrative; it records the narrative pair (4,15), except during Load.
    ''' </summary>
    Private Sub txtNarrative_TextChanged1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNarrative.TextChanged
        addDefaultChanged(4, 15)
    End Sub

End Class
