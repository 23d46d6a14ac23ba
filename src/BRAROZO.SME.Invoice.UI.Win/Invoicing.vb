' Shared helpers for the invoice forms. They set up Infragistics dropdown grids so only code and
' description style columns show, and check an account code against the customer or supplier
' master list. They also reload an invoice and re-resolve each line's nominal account, VAT code
' and optional bin, negate base totals for credits, and swap refreshed contact objects into the
' cached master lists. Every method reads the module-level g_AppIFin, so it must be assigned
' before any of them run. Invoices and lines are passed as Object and used late-bound, so their
' property names are only checked at run time.
Imports BRAROZO.SME.Ledger.BusinessLogic
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.UI.Win
Imports BRAROZO.SME.Controls.Extended
Imports BRAROZO.SME.Contact.BusinessLogic
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Stock

Module Invoicing

    ''' <summary>
    ''' Declared without a type, so this is an Object holding the carriage return plus line feed
    ''' pair from vbNewLine, not a lone carriage return.
    ''' </summary>
    Public vbCr = vbNewLine

    ''' <summary>
    ''' Two format sections, positive then negative: 1234.5 shows as "1,234.50 " and -1234.5 as
    ''' "1,234.50-", so the trailing space keeps positives aligned with the trailing minus of
    ''' negatives.
    ''' </summary>
    Friend Const INV_VALUE_FORMAT As String = "#,##0.00 ;#,##0.00-"
    Friend Const INV_MINVALUE As Integer = 0
    Friend Const INV_MAXVALUE As Double = 10000000
    Friend Const INV_DEFAULT_DPQTY As Integer = 2
    Friend Const INV_DEFAULT_DPPRICE As Integer = 2

    ''' <summary>
    ''' Keys are upper case because the configure routines compare them with UCase of each grid
    ''' column key, so a bound property named Code or Description still matches.
    ''' </summary>
    Friend Const KEY_VATLIST_CODE As String = "CODE"
    Friend Const KEY_VATLIST_DESC As String = "DESCRIPTION"
    Friend Const KEY_VATLIST_RATE As String = "RATE"
    Friend Const KEY_NOMLIST_ANALCODE As String = "ANALYSISCODE"
    Friend Const KEY_NOMLIST_DESC As String = "DESCRIPTION"
    Friend Const KEY_STOCKLIST_CODE As String = "CODE"
    Friend Const KEY_STOCKLIST_DESC As String = "DESCRIPTION"


    Friend Const KEY_ACC_CODE As String = "CODE"
    Friend Const KEY_ACC_NAME As String = "NAME"

    ''' <summary>
    ''' Application engine that supplies the connection broker, master lists and lookups used by
    ''' every routine below; a Nothing value here fails on first use.
    ''' </summary>
    Public g_AppIFin As appEngine

    ''' <summary>
    ''' Sets the combo to store and show the account code, then shows only the code and name
    ''' columns. No data source is assigned here, so the combo must already be bound: only the
    ''' columns present in band 0 at call time are shown or hidden.
    ''' </summary>
    Public Sub ConfigureAccountDropDown(ByVal UltCmbAccCode As Infragistics.Win.UltraWinGrid.UltraCombo)
        Dim colIndex As Integer
        Dim sColKey As String
        Dim ugrdAccList As Infragistics.Win.UltraWinGrid.UltraGridBand

        UltCmbAccCode.DisplayMember = KEY_ACC_CODE
        UltCmbAccCode.ValueMember = KEY_ACC_CODE

        ugrdAccList = UltCmbAccCode.DisplayLayout.Bands(0)
        For colIndex = 0 To ugrdAccList.Columns.Count - 1 'setup the dropdown grid columns
            sColKey = UCase(ugrdAccList.Columns(colIndex).Key)
            Select Case sColKey
                Case KEY_ACC_CODE, KEY_ACC_NAME
                    ugrdAccList.Columns(colIndex).Hidden = False
                Case Else
                    ugrdAccList.Columns(colIndex).Hidden = True
            End Select
        Next

        ' Clearing the local band reference has no effect on the grid layout itself.
        ugrdAccList = Nothing
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' Function Name: HandleKeyPress
    ''' Description: Trap enter keys and move to next control
    ''' Input: EventArgs
    ''' Output: none
    ''' -----------------------------------------------------------------------------
    Public Sub HandleKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Dim oControl As Control
        Dim bOK As Boolean


        oControl = CType(sender, Control)
        ' ChrW(Keys.Enter) is character 13, the carriage return that the Enter key produces in
        ' KeyPress. Focus moves forward through the parent's tab stops, including nested
        ' containers, and wraps past the last one back to the first.
        If e.KeyChar = ChrW(Keys.Enter) Then
            '   move to the next field
            bOK = oControl.Parent.SelectNextControl(oControl, True, True, True, True)

        End If


    End Sub

    ''' -----------------------------------------------------------------------------
    ''' Procedure:	ValidateTextBoxAccountCode
    ''' Description: Validate the Account of customer or supplier 
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <param name="Account"></param>
    Public Sub ValidateTextBoxAccountCode(ByVal sender As Object, ByRef e As System.ComponentModel.CancelEventArgs, ByVal InvoiceLedger As eInvoiceLedger, ByRef Account As Object)
        '-----------------------------------------------------------------------------
        Dim oControl As TextBox
        Dim scode As String

        oControl = CType(sender, TextBox)
        scode = oControl.Text()

        ' Cancelling the Validating event keeps focus in the text box while the code is unknown;
        ' Account is passed on ByRef, so the caller receives the contact found.
        e.Cancel = Not ValidateAccountCode(InvoiceLedger, scode, Account)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' Function Name: ValidateAccountCode
    ''' Description: Validate a customer or supplier account code
    ''' Input: control text passed as string
    ''' Output: True when the account exists; Account is set to it.
    ''' -----------------------------------------------------------------------------
    Friend Function ValidateAccountCode(ByVal InvoiceLedger As eInvoiceLedger, ByVal sCode As String, ByRef Account As Object) As Boolean
        '-----------------------------------------------------------------------------

        If InvoiceLedger = eInvoiceLedger.invoiceSales Then
            ' The new cCustomer is replaced at once by the master list lookup, so Account ends up
            ' as whatever the list returns for the code.
            Account = New cCustomer(g_AppIFin.ConnectionBroker)
            Account = g_AppIFin.CustomerMasterList(sCode)


        Else
            ' Every ledger value other than invoiceSales takes this branch and looks the code up
            ' in the supplier master list.
            Account = New cCustomer(g_AppIFin.ConnectionBroker)
            Account = g_AppIFin.SupplierMasterList(sCode)

        End If

        ' A Nothing result from the lookup is treated as not found; ValidateTextBoxAccountCode
        ' turns this False into e.Cancel = True.
        If IsNothing(Account) Then
            Return False
        End If
        Return True
    End Function


    ''' -----------------------------------------------------------------------------
    ''' Function Name: GetBatchNoFromRef
    ''' Description: Extract batch number from batch ref
    ''' Input: batch ref ( e.g. 'B000030')
    ''' Output: batch no (integer - e.g 30)
    ''' -----------------------------------------------------------------------------
    Friend Function GetBatchNoFromRef(ByVal sBatchRef As String) As Integer
        '-----------------------------------------------------------------------------
        ' returns Batch no from Ref ( e.g. 'B000030' returns 30)

        If sBatchRef = "" Then Return Nothing
        ' Mid from position 2 drops the leading letter and Int truncates the number: "B000030"
        ' becomes "000030" and then 30. An empty ref returns Nothing, which as Integer is 0. A
        ' remainder that isn't numeric raises a conversion error.
        Return Int(Mid(sBatchRef, 2))
    End Function

    ''' -----------------------------------------------------------------------------
    ''' Function Name: ConfigureNomCodeDropDown
    ''' Description: Set the nominal code grid display to display code and description fields only.
    ''' Input: none
    ''' Output: null
    ''' -----------------------------------------------------------------------------
    Friend Sub ConfigureNomCodeDropDown(ByVal NomCodeDropDown As Infragistics.Win.UltraWinGrid.UltraDropDown)
        '-----------------------------------------------------------------------------
        Dim iLoop As Integer
        Dim iCount As Integer
        Dim sColKey As String
        Dim NominalList As cNominalList
        Dim ugrdNomList As Infragistics.Win.UltraWinGrid.UltraGridBand

        'We need all from the list not what just happens to be shown
        NominalList = New cNominalList
        ' A fresh list is loaded and bound on every call, so the dropdown reflects the current
        ' nominal accounts.
        NominalList.Populate(g_AppIFin.ConnectionBroker, False)
        NomCodeDropDown.DataSource = NominalList

        ' set up dropdown grid columns
        NomCodeDropDown.ValueMember = "AnalysisCode"
        ' The cell both stores and shows the analysis code; its column key matches
        ' KEY_NOMLIST_ANALCODE once upper-cased.
        NomCodeDropDown.DisplayMember = "AnalysisCode"

        ugrdNomList = NomCodeDropDown.DisplayLayout.Bands(0)

        ' The count is taken after the data source is assigned, because the band's columns come
        ' from the bound list.
        iCount = ugrdNomList.Columns.Count


        For iLoop = 0 To iCount - 1
            sColKey = UCase(ugrdNomList.Columns(iLoop).Key)
            Select Case sColKey

                ' Only the description and analysis code columns stay visible; every other column
                ' generated from the list is hidden.
                Case KEY_NOMLIST_DESC, KEY_NOMLIST_ANALCODE

                    ugrdNomList.Columns(iLoop).Hidden = False

                Case Else
                    ugrdNomList.Columns(iLoop).Hidden = True

            End Select
        Next

        ugrdNomList = Nothing
        Return

    End Sub


    ''' -----------------------------------------------------------------------------
    ''' Procedure:	    LoadInvoice
    ''' Description:    Generic load invoice (to be attached to salesinvoice cls)
    ''' <param name="Invoice"></param>
    ''' <param name="InvoiceID"></param>
    Friend Sub LoadInvoice(ByRef Invoice As Object, ByVal InvoiceID As Integer, ByVal bLoadBinDetails As Boolean)
        '-----------------------------------------------------------------------------

        Invoice.InvoiceID = InvoiceID
        ' The ID is set before Refresh so the refresh works on that invoice, and only then are the
        ' line references re-resolved.
        Invoice.Refresh()

        LoadInvLineDetails(Invoice, bLoadBinDetails)

    End Sub

    ' negate the invoice totals for crediting
    Friend Sub ReverseInvoiceTotals(ByVal Invoice As Object)
        ' Only the base currency fields are negated, on each line and on the header. A line of net
        ' 100, VAT 20 and gross 120 becomes -100, -20 and -120. Calling this twice restores the
        ' original signs.
        For Each oLine As Object In Invoice.Lines
            oLine.BaseGross = -1 * oLine.BaseGross
            oLine.BaseNet = -1 * oLine.BaseNet
            oLine.BaseVat = -1 * oLine.BaseVat
        Next

        Invoice.BaseVatTotal = -1 * Invoice.BaseVatTotal
        Invoice.BaseInvoiceTotal = -1 * Invoice.BaseInvoiceTotal
        Invoice.BaseInvoiceNet = -1 * Invoice.BaseInvoiceNet

    End Sub


    ''' <param name="Invoice"></param>
    Friend Sub LoadInvLineDetails(ByVal Invoice As Object, ByVal bLoadBinDetails As Boolean)
        'Load all attributes of the list that the SME doesn't populate for us
        '-----------------------------------------------------------------------------
        Dim oLine As Object
        Dim oServiceInvoice As BRAROZO.SME.Invoice.cServiceInvoice
        Dim oTradingInvoice As BRAROZO.SME.Invoice.cTradingInvoice

        ' These two instances are used only for their types in the comparison inside the loop.
        oTradingInvoice = New BRAROZO.SME.Invoice.cTradingInvoice(g_AppIFin.ConnectionBroker)
        oServiceInvoice = New BRAROZO.SME.Invoice.cServiceInvoice(g_AppIFin.ConnectionBroker)

        For Each oLine In Invoice.Lines
            ' Each line's nominal account and VAT code are replaced by the engine's objects,
            ' looked up by the ID and code already on the line. Each line must therefore hold
            ' non-null objects with those keys set.
            oLine.NominalAccount = g_AppIFin.GetNominalAccount(oLine.NominalAccount.AccountID)
            oLine.VATCode = g_AppIFin.GetVatCode(oLine.VATCode.Code)

            ' Exact type match, so only a cTradingInvoice or cServiceInvoice, and no subclass of
            ' them, gets the back-reference from its lines. Or evaluates both sides.
            If Invoice.GetType Is oTradingInvoice.GetType Or Invoice.GetType Is oServiceInvoice.GetType Then
                oLine.Invoice = Invoice
            End If

            ' Bins are fetched only on request; each line's Bin must already carry a BinID.
            If bLoadBinDetails = True Then
                'Need to also load the bin for each of the lines
                oLine.Bin = g_AppIFin.GetBin(oLine.Bin.BinID)
            End If
        Next oLine
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' Procedure:	ConfigurevatDropDown
    ''' Description: Dynamic list of VAT codes
    ''' <param name="VATDropDown"></param>
    Friend Sub ConfigureVATDropDown(ByVal VATDropDown As Infragistics.Win.UltraWinGrid.UltraDropDown)
        '-----------------------------------------------------------------------------
        ' 
        Dim iLoop As Integer
        Dim iCount As Integer
        Dim sColKey As String
        Dim oVatCodeList As cVatCodeList
        Dim ugrdVatList As Infragistics.Win.UltraWinGrid.UltraGridBand

        oVatCodeList = New cVatCodeList

        ' The argument order differs from the nominal list's Populate: the flag comes first and
        ' the broker second.
        oVatCodeList.Populate(False, g_AppIFin.ConnectionBroker)

        VATDropDown.DataSource = oVatCodeList

        ' set up dropdown grid columns
        VATDropDown.ValueMember = KEY_VATLIST_CODE
        ' The cell stores and shows the VAT code; the code, description and rate columns stay
        ' visible below.
        VATDropDown.DisplayMember = KEY_VATLIST_CODE

        ugrdVatList = VATDropDown.DisplayLayout.Bands(0)

        iCount = ugrdVatList.Columns.Count

        For iLoop = 0 To iCount - 1
            sColKey = UCase(ugrdVatList.Columns(iLoop).Key)
            Select Case sColKey

                Case KEY_VATLIST_CODE, KEY_VATLIST_DESC, KEY_VATLIST_RATE
                    ugrdVatList.Columns(iLoop).Hidden = False
                Case Else
                    ugrdVatList.Columns(iLoop).Hidden = True

            End Select
        Next

        ugrdVatList = Nothing
        Return

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' Procedure:	ConfigurestockDropDown
    ''' Description: Dynamic list of stocks
    ''' <param name="StockDropDown"></param>
    Friend Sub ConfigureStockDropDown(ByVal StockDropDown As Infragistics.Win.UltraWinGrid.UltraDropDown)
        '-----------------------------------------------------------------------------
        Dim iLoop As Integer
        Dim iCount As Integer
        Dim sColKey As String
        Dim StockList As cStockList
        Dim ugrdStockList As Infragistics.Win.UltraWinGrid.UltraGridBand


        StockList = New cStockList
        ' ValueMember and DisplayMember are not set here, unlike in the VAT and nominal dropdowns.
        StockList.Populate(g_AppIFin.ConnectionBroker)
        StockDropDown.DataSource = StockList

        ugrdStockList = StockDropDown.DisplayLayout.Bands(0)
        iCount = ugrdStockList.Columns.Count

        For iLoop = 0 To iCount - 1
            sColKey = UCase(ugrdStockList.Columns(iLoop).Key)
            Select Case sColKey

                ' Only the stock code and description columns remain visible.
                Case KEY_STOCKLIST_CODE, KEY_STOCKLIST_DESC
                    ugrdStockList.Columns(iLoop).Hidden = False
                Case Else
                    ugrdStockList.Columns(iLoop).Hidden = True
            End Select
        Next

        ugrdStockList = Nothing
        Return

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' Function Name:  GetTextBoxText
    ''' Description:    Return the text from the text box of customer or supplier
    ''' <param name="sender"></param>
    ''' <returns></returns>
    Friend Function GetTextBoxText(ByVal sender As Object) As String
        '-----------------------------------------------------------------------------
        Dim oControl As TextBox

        ' CType raises an InvalidCastException when sender is not a TextBox.
        oControl = CType(sender, TextBox)
        Return oControl.Text
    End Function

    ''' -----------------------------------------------------------------------------
    ''' Function:   RefreshLists 
    ''' <param name="Invoice"></param>
    ''' <param name="oForms"></param>
    Friend Sub RefreshLists(ByVal Invoice As Object, ByVal oForms As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager)
        '-----------------------------------------------------------------------------
        Dim contGroups As New ExplorerGroups
        Dim oCust As cCustomer
        Dim index As Integer
        Dim oSupp As cSupplier
        Dim oBank As cBank
        Dim indexBank As Integer

        ' The customer entry is refreshed only when the contact is flagged as a customer or is
        ' exactly a cCustomer, and the window manager is showing the Customers category.
        If (Invoice.Contact.IsCustomer) Or ((Invoice.Contact).GetType Is GetType(BRAROZO.SME.Contact.cCustomer)) Then
            If (oForms.m_CurrentCategory = contGroups.Customers) Then
                oCust = New BRAROZO.SME.Contact.cCustomer(g_AppIFin.ConnectionBroker)
                ' The slot is found by fetching the cached object for the contact's code and
                ' asking the list for its position. The refreshed object then replaces it in
                ' place, keeping the list's order.
                index = g_AppIFin.CustomerMasterList.IndexOf(g_AppIFin.CustomerMasterList.Item(Invoice.Contact.Code))
                ' A new object is built from the invoice contact's ID and refreshed rather than
                ' reusing the invoice's own contact instance.
                oCust.ContactID = CInt(Invoice.Contact.ContactID)

                oCust.Refresh()
                g_AppIFin.CustomerMasterList.Item(index) = oCust

            End If
        End If
        ' Independent of the customer branch, so a contact flagged as both can update both lists.
        If (Invoice.Contact.IsSupplier) Or ((Invoice.Contact).GetType Is GetType(BRAROZO.SME.Contact.cSupplier)) Then
            If oForms.m_CurrentCategory = contGroups.Suppliers Then
                oSupp = New BRAROZO.SME.Contact.cSupplier(g_AppIFin.ConnectionBroker)
                index = g_AppIFin.SupplierMasterList.IndexOf(g_AppIFin.SupplierMasterList.Item(Invoice.Contact.Code))
                oSupp.ContactID = CInt(Invoice.Contact.ContactID)

                oSupp.Refresh()
                g_AppIFin.SupplierMasterList.Item(index) = oSupp
            End If
        End If

        ' Unlike the other branches, the bank branch needs the IsBank flag. Inside it, either the
        ' Banks category or an exact cBank type is enough.
        If (Invoice.Contact.IsBank) Then
            If oForms.m_CurrentCategory = contGroups.Banks Or Invoice.Contact.GetType Is GetType(BRAROZO.SME.Contact.cBank) Then ' the bank name can be changed from anywhere ..
                oBank = New BRAROZO.SME.Contact.cBank(g_AppIFin.ConnectionBroker)
                indexBank = g_AppIFin.BankMasterList.IndexOf(g_AppIFin.BankMasterList.Item(Invoice.Contact.Code))
                oBank.ContactID = CInt(Invoice.Contact.ContactID)
                oBank.Refresh()
                g_AppIFin.BankMasterList.Item(indexBank) = oBank
            End If

        End If

    End Sub

End Module
