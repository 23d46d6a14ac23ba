' Collects filter choices for one of four day book reports, turns them into a Crystal Reports
' record selection formula and parameter values, and opens the report in a viewer form. On load
' the form sets its title, moves the designer tab panels into one content panel, and fills the
' option list, the period and date controls and the contact and bank lists. It then shows the
' panel for the first option. OK checks any chosen range and calls DisplayReport, which calls
' GetSelectionFormula; that resets the shared formula builder, and the Append methods add clauses
' joined by AND through AppendFormulaText. The select-all checkboxes and the list ItemCheck
' handlers keep each other in step, each detaching the other's handler while it changes state.
Imports System.Text
Imports BRAROZO.SME.UI
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Invoice.DaybookInvoiceReports
Imports BRAROZO.SME.Period
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Invoice


Public Class ReportOptions
    Inherits System.Windows.Forms.Form

    '// Class to be used to make up the selection formula
    Private formula As New StringBuilder

    '// The currently selected option
    Private Enum SelectedOption
        General
        Transactions
        Contacts
        Banks
    End Enum
    ''' <summary>
    ''' The option whose panel is on screen; SetOptions sets it from the first list item, and
    ''' selection changes update it.
    ''' </summary>
    Private currentOption As SelectedOption

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Only reachable through the public constructor's Me.New call, so InitializeComponent always
    ''' runs before the report settings are stored.
    ''' </summary>
    Private Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Stores everything OnLoad and DisplayReport read later; the connection string is taken from
    ''' the engine's ConnectionBroker.
    ''' </summary>
    Public Sub New(ByVal report As ReportType, ByVal windowsManager As finWindowsManager, ByVal applicationEngine As appEngine)
        Me.New()
        Engine = applicationEngine
        ConnectionString = applicationEngine.ConnectionBroker
        FormManager = windowsManager
        CurrentReport = report
    End Sub

#End Region

#Region " Properties "

    Private m_connectionString As String
    Private Property ConnectionString() As String
        Get
            Return m_connectionString
        End Get
        Set(ByVal Value As String)
            m_connectionString = Value
        End Set
    End Property

    Private m_report As ReportType
    Private Property CurrentReport() As ReportType
        Get
            Return m_report
        End Get
        Set(ByVal value As ReportType)
            m_report = value
        End Set
    End Property

    Private m_windowsManager As finWindowsManager
    Private Property FormManager() As finWindowsManager
        Get
            Return m_windowsManager
        End Get
        Set(ByVal Value As finWindowsManager)
            m_windowsManager = Value
        End Set
    End Property

    Private m_applicationEngine As appEngine
    Private Property Engine() As appEngine
        Get
            Return m_applicationEngine
        End Get
        Set(ByVal Value As appEngine)
            m_applicationEngine = Value
        End Set
    End Property

#End Region

#Region " Form Load "

    ''' <summary>
    ''' The order matters: panels must be moved out of the tabs before PopulateOption toggles them,
    ''' and SetOptions must set currentOption before PopulateOption reads it. The title set here is
    ''' reused later, without " Options", as the viewer form's caption.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        Select Case CurrentReport
            Case ReportType.PaymentsDayBook
                Me.Text = "Payments Day Book Options"
            Case ReportType.PurchaseDayBook
                Me.Text = "Purchase Day Book Options"
            Case ReportType.ReceiptsDayBook
                Me.Text = "Receipts Day Book Options"
            Case ReportType.SalesDayBook
                Me.Text = "Sales Day Book Options"
        End Select
        HideDesignerControls()
        SetOptions()
        PopulateControls()
        PopulateLists()
        PopulateOption()
    End Sub

    ''' <summary>
    ''' Each designer tab is expected to hold its panel as its first control. Once the panels are
    ''' moved and the tab control is removed, they sit in one place and only visibility tells them
    ''' apart.
    ''' </summary>
    Private Sub HideDesignerControls()
        Dim sourcePanel As Panel
        For Each designerTab As TabPage In DesignerTabs.TabPages
            sourcePanel = CType(designerTab.Controls(0), Panel)
            designerTab.Controls.Remove(sourcePanel)
            ContentPanel.Controls.Add(sourcePanel)
        Next
        ContentPanel.Controls.Remove(DesignerTabs)
    End Sub

    ''' <summary>
    ''' Receipts and payments get General and Bank Accounts first; every report gets Transactions
    ''' and Contacts. Image 0 marks the current option and image 1 the others, so a Sales Day Book
    ''' lists Transactions and Contacts and opens on Transactions.
    ''' </summary>
    Private Sub SetOptions()
        Dim listItem As ListViewItem
        Select Case CurrentReport
            Case ReportType.ReceiptsDayBook, ReportType.PaymentsDayBook
                listItem = OptionList.Items.Add("General")
                listItem.Tag = SelectedOption.General
                listItem.ImageIndex = 1
                listItem = OptionList.Items.Add("Bank Accounts")
                listItem.Tag = SelectedOption.Banks
                listItem.ImageIndex = 1
        End Select
        listItem = OptionList.Items.Add("Transactions")
        listItem.Tag = SelectedOption.Transactions
        listItem.ImageIndex = 1
        listItem = OptionList.Items.Add("Contacts")
        listItem.Tag = SelectedOption.Contacts
        listItem.ImageIndex = 1

        ' The first item's tag gives the starting option: General for receipts and payments,
        ' Transactions for the other two.
        currentOption = CType(OptionList.Items.Item(0).Tag, SelectedOption)
        OptionList.Items.Item(0).ImageIndex = 0
    End Sub

    Private Sub PopulateControls()
        PeriodFrom.Populate(ConnectionString)
        PeriodTo.Populate(ConnectionString)
        ' Gives the first day of the current month: on the 17th, AddDays(-17 + 1) moves back 16
        ' days to the 1st.
        DateFrom.Value = DateTime.Now.AddDays(-System.DateTime.Now.Day + 1)
        ' One month on, less a day, is the last day of the month: 1 Feb becomes 1 Mar, then 28 or
        ' 29 Feb.
        DateTo.Value = DateFrom.Value.AddMonths(1).AddDays(-1)
    End Sub

    ''' <summary>
    ''' Customers fill the contact list for sales and receipts, suppliers for purchases and
    ''' payments, each tagged with its ContactID for AppendContactsFormula. Receipts and payments
    ''' also fill the bank list, tagged with nominal AccountIDs for
    ''' AppendReceiptsAndPaymentsForumla. Every item starts checked.
    ''' </summary>
    Private Sub PopulateLists()
        'Check for sales day books
        If CurrentReport = ReportType.ReceiptsDayBook Or CurrentReport = ReportType.SalesDayBook Then
            Dim customerList As New cCustomerList
            customerList.Populate(ConnectionString)
            For Each customer As cCustomer In customerList
                Dim listItem As ListViewItem
                listItem = ContactList.Items.Add(customer.Code)
                listItem.SubItems.Add(customer.Name)
                ' TrimStart removes only leading pound signs, so the symbol goes when the
                ' formatted amount begins with it; any text placed before the symbol keeps it.
                listItem.SubItems.Add(FormatCurrency(customer.BalNow).ToString.TrimStart("£"c))
                listItem.Tag = customer.ContactID
                listItem.Checked = True
            Next
        End If
        'Check for payments day books
        If CurrentReport = ReportType.PaymentsDayBook Or CurrentReport = ReportType.PurchaseDayBook Then
            Dim supplierList As New cSupplierList
            supplierList.Populate(ConnectionString)
            For Each supplier As cSupplier In supplierList
                Dim listItem As ListViewItem
                listItem = ContactList.Items.Add(supplier.Code)
                listItem.SubItems.Add(supplier.Name)
                listItem.SubItems.Add(FormatCurrency(supplier.BalNow).ToString.TrimStart("£"c))
                listItem.Tag = supplier.ContactID
                listItem.Checked = True
            Next
        End If
        'Check for receipts and bank accounts
        If CurrentReport = ReportType.ReceiptsDayBook Or CurrentReport = ReportType.PaymentsDayBook Then
            Dim nominalsCollection As New cNominalList
            ' These nominal accounts are shown as cash in hand, with no account number and a sort
            ' code of N/A, ahead of the real bank accounts.
            nominalsCollection.Populate(ConnectionString, "F", "E", False)
            For Each nominal As cNominalAccount In nominalsCollection
                Dim listItem As ListViewItem
                listItem = BankList.Items.Add(nominal.AnalysisCode)
                Dim nominalBalance As New cNominalAccountBalance(ConnectionString, nominal.AccountID)
                listItem.SubItems.Add("Cash in hand")
                listItem.SubItems.Add("N/A")
                ' The balance is negated before formatting, so a NomBalance of -250 is shown as
                ' 250.
                listItem.SubItems.Add(FormatCurrency(-nominalBalance.NomBalance).ToString())
                listItem.Tag = nominal.AccountID
                listItem.Checked = True
            Next
            Dim bankAccounts As New cBankAccountList
            bankAccounts.Populate(ConnectionString)

            For Each bankAccount As cBankAccount In bankAccounts
                Dim listItem As ListViewItem
                listItem = BankList.Items.Add(bankAccount.NominalAccount.AnalysisCode)
                Dim balance As New cNominalAccountBalance(ConnectionString, bankAccount.NominalAccount.AccountID)

                listItem.SubItems.Add(bankAccount.AccountNumber)
                listItem.SubItems.Add(bankAccount.SortCode)
                listItem.SubItems.Add(FormatCurrency(-balance.NomBalance).ToString())
                listItem.Tag = bankAccount.NominalAccount.AccountID
                listItem.Checked = True

            Next
        End If
        ' The boxes are checked and the handlers attached only after the lists are filled, so the
        ' initial checking above fires neither sync handler.
        SelectAllContacts.Checked = True
        SelectAllBanks.Checked = True
        AddHandler SelectAllContacts.CheckedChanged, AddressOf SelectAll_CheckedChanged
        AddHandler SelectAllBanks.CheckedChanged, AddressOf SelectAll_CheckedChanged
        AddHandler BankList.ItemCheck, AddressOf List_ItemCheck
        AddHandler ContactList.ItemCheck, AddressOf List_ItemCheck
    End Sub

    ''' <summary>
    ''' Hides all four panels, then shows only the one for currentOption.
    ''' </summary>
    Private Sub PopulateOption()
        GeneralPanel.Visible = False
        TransactionPanel.Visible = False
        ContactPanel.Visible = False
        BankPanel.Visible = False
        Select Case currentOption
            Case SelectedOption.General
                GeneralPanel.Visible = True
            Case SelectedOption.Transactions
                TransactionPanel.Visible = True
            Case SelectedOption.Contacts
                ContactPanel.Visible = True
            Case SelectedOption.Banks
                BankPanel.Visible = True
        End Select
    End Sub

    ''' <summary>
    ''' Only the sales and purchase day books build a DataTable from DaybookInvoiceReports. The
    ''' purchase day book uses the SalesDayBook layout with purchase ledger data. After the report
    ''' is opened, the dialog closes with DialogResult.OK.
    ''' </summary>
    Private Sub DisplayReport()
        Dim reportDataTable As DataTable

        ' Specify the date fromStr and to values
        Dim reportFromStr As String
        Dim reportToStr As String
        Dim filterType As Integer

        Dim reportDocument As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Select Case CurrentReport
            Case ReportType.PaymentsDayBook
                reportDocument = New PaymentsDayBook
            Case ReportType.PurchaseDayBook
                reportDocument = New SalesDayBook
                reportDataTable = New DaybookInvoiceReports(ConnectionString, DaybookLedger.DaybookLedger_Purchase).DataTable
            Case ReportType.ReceiptsDayBook
                reportDocument = New ReceiptsDayBook
            Case ReportType.SalesDayBook
                reportDocument = New SalesDayBook
                reportDataTable = New DaybookInvoiceReports(ConnectionString, DaybookLedger.DaybookLedger_Sales).DataTable
        End Select

        reportDocument.SetDataSource(reportDataTable)

        'Set the selection formula for the report
        System.Diagnostics.Debug.WriteLine(GetSelectionFormula())
        ' The formula is built again here; each call rebuilds it from an empty builder, so it
        ' matches the text written to the debug output.
        reportDocument.RecordSelectionFormula = GetSelectionFormula()

        ' Display All Transactions Report
        filterType = 0
        If CurrentPeriod.Checked Then
            filterType = 1
            Dim period As New cPeriod(ConnectionString)
            Select Case CurrentReport
                Case ReportType.SalesDayBook, ReportType.ReceiptsDayBook
                    reportFromStr = period.GetCurrentPeriodID( _
                        PeriodEndLedger.SalesInvoiceAndCashBook).ToString
                Case ReportType.PurchaseDayBook, ReportType.PaymentsDayBook
                    reportFromStr = period.GetCurrentPeriodID( _
                        PeriodEndLedger.SalesInvoiceAndCashBook).ToString
            End Select
        ElseIf PeriodRange.Checked Then
            filterType = 2
            reportFromStr = "Period " + PeriodFrom.SelectedPeriod.PeriodNo.ToString
            reportToStr = "Period " + PeriodTo.SelectedPeriod.PeriodNo.ToString
        ElseIf DateRange.Checked Then
            filterType = 3
            reportFromStr = DateFrom.Value.ToShortDateString
            reportToStr = DateTo.Value.ToShortDateString
        End If

        'Add parameter values to the report fromStr the current company
        reportDocument.SetParameterValue("pfCompanyName", Engine.CurrentCompany.Name)
        reportDocument.SetParameterValue("pfFilterType", filterType)
        reportDocument.SetParameterValue("pfFilterFrom", reportFromStr)
        reportDocument.SetParameterValue("pfFilterTo", reportToStr)
        'Set the report title
        If CurrentReport = ReportType.SalesDayBook Then
            reportDocument.SetParameterValue("pfReportTitle", "Sales Daybook Report")
        Else
            reportDocument.SetParameterValue("pfReportTitle", "Purchase Daybook Report")
        End If
        'Pass the report to the form
        Dim reportViewer As New ReportViewerControl(reportDocument)
        ' The caption drops " Options" from the form title, so "Sales Day Book Options" becomes
        ' "Sales Day Book".
        FormManager.CreateForm(reportViewer, "Generic", Me.Text.Replace(" Options", ""), _
                GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.None)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clauses come in a fixed order: bank and receipt filters, then the transaction range, then
    ''' contacts. Example: a sales day book with a date range and contacts 5 and 9 checked out of
    ''' more gives "(dates) AND (({Command.ContactId} = 5 OR {Command.ContactId} = 9))". With all
    ''' transactions and all contacts the result is an empty string.
    ''' </summary>
    Private Function GetSelectionFormula() As String

        formula = New StringBuilder
        'Check for receipts and payments
        AppendReceiptsAndPaymentsForumla()
        'Check for transactions
        AppendTransactionFormula()
        'Check for contacts
        AppendContactsFormula()

        Return formula.ToString()
    End Function

    Private Sub AppendReceiptsAndPaymentsForumla()
        ' Applies only to the payments and receipts day books.
        If CurrentReport <> ReportType.PaymentsDayBook And CurrentReport <> ReportType.ReceiptsDayBook Then Exit Sub
        'Check for bank receipts and payments
        If Not IncludeBankReceiptsAndPayments.Checked Then
            AppendFormulaText("NOT ({Command.TransType} IN ['8', '9'])")
        End If
        'Check for bank accounts filter
        If PrintSelectedBanks.Checked Or Not SelectAllBanks.Checked Then
            Dim formulaText As New StringBuilder

            For Each item As ListViewItem In BankList.Items
                If (item.Checked) Then
                    If formulaText.Length = 0 Then
                        formulaText.Append("{Command.NominalId} = " + item.Tag.ToString)
                    Else
                        formulaText.Append(" OR {Command.NominalId} = " + item.Tag.ToString)
                    End If
                End If
            Next
            If formulaText.Length > 0 Then
                formulaText.Insert(0, "(")
                formulaText.Append(")")
                AppendFormulaText(formulaText.ToString)
            End If
        End If
    End Sub

    ''' <summary>
    ''' All transactions adds no clause. A period range compares PeriodId values, while OK_Click
    ''' checks the range with PeriodNo.
    ''' </summary>
    Private Sub AppendTransactionFormula()
        If AllTransactions.Checked Then Exit Sub
        If CurrentPeriod.Checked Then
            Dim period As New cPeriod(ConnectionString)
            Dim currentPeriodId As Integer
            Select Case CurrentReport
                Case ReportType.SalesDayBook, ReportType.ReceiptsDayBook
                    currentPeriodId = period.GetCurrentPeriodID( _
                        PeriodEndLedger.SalesInvoiceAndCashBook)
                Case ReportType.PurchaseDayBook, ReportType.PaymentsDayBook
                    currentPeriodId = period.GetCurrentPeriodID( _
                        PeriodEndLedger.SalesInvoiceAndCashBook)
            End Select
            AppendFormulaText("{Command.PeriodId} = " + currentPeriodId.ToString)
        ElseIf DateRange.Checked Then
            Dim fromDate As Date = DateFrom.Value
            Dim toDate As Date = DateTo.Value
            ' The dates are written as year, month and day numbers, so the text does not depend
            ' on the current culture.
            AppendFormulaText("{Command.TransDate} >= " + ReportViewer.CrystalDate(fromDate) + " AND {Command.TransDate} <= " + ReportViewer.CrystalDate(toDate))
        ElseIf PeriodRange.Checked Then
            AppendFormulaText("(({Command.PeriodId} >= " + PeriodFrom.SelectedPeriod.PeriodId.ToString + " ) AND ({Command.PeriodId} <= " + PeriodTo.SelectedPeriod.PeriodId.ToString + "))")
        End If
    End Sub

    ''' <summary>
    ''' Builds an OR of the checked ContactIDs, wrapped in parentheses, when print-selected is on or
    ''' not every contact is checked. If none is checked, no clause is added.
    ''' </summary>
    Private Sub AppendContactsFormula()
        If PrintSelectedContacts.Checked Or Not SelectAllContacts.Checked Then
            Dim formulaText As New StringBuilder

            For Each item As ListViewItem In ContactList.Items
                If (item.Checked) Then
                    If formulaText.Length = 0 Then
                        formulaText.Append("{Command.ContactId} = " + item.Tag.ToString)
                    Else
                        formulaText.Append(" OR {Command.ContactId} = " + item.Tag.ToString)
                    End If
                End If
            Next
            If formulaText.Length > 0 Then
                formulaText.Insert(0, "(")
                formulaText.Append(")")
                AppendFormulaText(formulaText.ToString)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Wraps each clause in parentheses and puts AND before every clause but the first: adding "A"
    ''' and then "B" gives "(A) AND (B)".
    ''' </summary>
    Private Sub AppendFormulaText(ByVal text As String)
        If formula.Length = 0 Then
            formula.Append("(" + text + ")")
        Else
            formula.Append(" AND (" + text + ")")
        End If
    End Sub


#End Region

#Region " Option and control events "

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        ' The range checks follow the chosen Transactions option, whichever page is on screen.
        If DateRange.Checked Then
            If DateFrom.Value > DateTo.Value Then
                MessageBox.Show("To date should not be less than from date.", "Invalid date range", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                DisplayReport()
            End If
        ElseIf PeriodRange.Checked Then
            If PeriodFrom.SelectedPeriod.PeriodNo > PeriodTo.SelectedPeriod.PeriodNo Then
                MessageBox.Show("To period should not be less than from period.", "Invalid period range", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                DisplayReport()
            End If
        Else
            DisplayReport()
        End If

    End Sub

    Private Sub OptionList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionList.SelectedIndexChanged
        ' SelectedIndexChanged also fires when the selection is cleared; leaving early keeps the
        ' current panel and images.
        If OptionList.SelectedItems.Count = 0 Then Exit Sub
        For Each item As ListViewItem In OptionList.Items
            If item.Selected Then
                item.ImageIndex = 0
                currentOption = CType(item.Tag, SelectedOption)
            Else
                item.ImageIndex = 1
            End If
        Next
        PopulateOption()
    End Sub

    Private Sub TransactionRadio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllTransactions.CheckedChanged, CurrentPeriod.CheckedChanged, DateRange.CheckedChanged, _
        PeriodRange.CheckedChanged
        ' Visibility follows which radio raised the event, not its Checked value, so only the date
        ' and period range choices reveal their extra controls.
        DateRangePanel.Visible = (sender Is DateRange)
        PeriodRangePanel.Visible = (sender Is PeriodRange)
    End Sub

    ''' <summary>
    ''' Serves both select-all boxes, telling them apart by sender. List_ItemCheck is detached while
    ''' every item is set, so the per-item events cannot switch the box back partway through the
    ''' loop.
    ''' </summary>
    Private Sub SelectAll_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim checkedList As ListView
        If sender Is SelectAllContacts Then
            checkedList = ContactList
        Else
            checkedList = BankList
        End If

        RemoveHandler checkedList.ItemCheck, AddressOf List_ItemCheck
        For Each item As ListViewItem In checkedList.Items
            item.Checked = CType(sender, CheckBox).Checked
        Next
        AddHandler checkedList.ItemCheck, AddressOf List_ItemCheck
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the item's Checked value changes, so the changing item is judged by
    ''' e.NewValue and the rest by their current state. Example: with two of three items checked,
    ''' checking the third gives allChecked True. The select-all handler is detached so setting the
    ''' box does not recheck or uncheck every item.
    ''' </summary>
    Private Sub List_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs)
        Dim checkedList As ListView = CType(sender, ListView)
        Dim selectAll As CheckBox
        If checkedList Is ContactList Then
            selectAll = SelectAllContacts
        Else
            selectAll = SelectAllBanks
        End If
        Dim allChecked As Boolean = True
        For Each item As ListViewItem In checkedList.Items
            If e.Index = item.Index And e.NewValue = CheckState.Unchecked Then
                allChecked = False
            ElseIf e.Index <> item.Index And item.Checked = False Then
                allChecked = False
            End If
        Next
        RemoveHandler selectAll.CheckedChanged, AddressOf SelectAll_CheckedChanged
        selectAll.Checked = allChecked
        AddHandler selectAll.CheckedChanged, AddressOf SelectAll_CheckedChanged
    End Sub

    ''' <summary>
    ''' Searches case-insensitively for the text in each contact's code or name. The button text
    ''' records the search state: "Find First" starts at the top, and "Find Next" starts just after
    ''' the first selected item. When nothing further is found, the search goes back to "Find
    ''' First".
    ''' </summary>
    Private Sub FindContactButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindContactButton.Click
        Dim displayMessage As String
        Dim listIndex As Integer
        Dim listItem As ListViewItem
        Dim contactText As String

        If FindContact.Text.Trim = "" Then
            MsgBox("Please specify the text to search for.", MsgBoxStyle.Information, "Find Contact")
            FindContact.Focus()
            Exit Sub
        End If

        If ContactList.Items.Count = 0 Then
            MsgBox("There are no contacts to search.", MsgBoxStyle.Information, "Find Contact")
            FindContact.Focus()
            Exit Sub
        End If

        ' A search with nothing selected starts from the top even in the "Find Next" state.
        If FindContactButton.Text = "Find First" Or ContactList.SelectedItems.Count = 0 Then
            listIndex = 0
        Else
            listIndex = ContactList.SelectedItems(0).Index + 1
        End If

        For listIndex = listIndex To ContactList.Items.Count - 1
            listItem = ContactList.Items(listIndex)
            contactText = FindContact.Text.ToLower

            If listItem.Text.ToLower.IndexOf(contactText) <> -1 Or _
                    listItem.SubItems(1).Text.ToLower.IndexOf(contactText) <> -1 Then
                listItem.Selected = True
                listItem.EnsureVisible()
                FindContactButton.Text = "Find Next"
                ContactList.Focus()
                Exit Sub
            End If
        Next

        If FindContactButton.Text = "Find First" Then
            displayMessage = "No contacts match search criteria."
        Else
            displayMessage = "No more contacts match search criteria."
            FindContactButton.Text = "Find First"
        End If

        MsgBox(displayMessage, MsgBoxStyle.Information, "Find Contact")
        FindContact.SelectAll()
        FindContact.Focus()
    End Sub

    Private Sub FindContact_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FindContact.TextChanged
        ' Any edit to the search text restarts the search from the first contact.
        FindContactButton.Text = "Find First"
    End Sub

#End Region


End Class
