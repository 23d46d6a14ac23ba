' Imports comma-separated exports of transactions, people and businesses into the bookkeeping
' data, and keeps the table that maps each transaction's TAF code to a bookkeeping nominal code.
' Each populate button loads one file into its grid through PopulateDataSet and ReadCsvFile, then
' calls CheckIntegrity. CheckIntegrity cross-checks client codes and nominal mappings and writes
' its findings to the critical and non-critical exception boxes. The import button reloads the
' mappings, default nominal and bank account, and runs the check again. If no critical exception
' is found, it adds people, then businesses, then posts transactions, so that new customers exist
' before invoices and receipts refer to them. ConnectBroker and AppEngine must be set before the
' form loads, because the Load handler uses both.
Option Explicit On 

Imports BRAROZO.SME.Financials
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Invoice
Imports BRAROZO.SME.Financials.BusinessLogic
Imports System.Data.OleDb
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports BRAROZO.SME
Imports BRAROZO.SME.Ledger.UI.Win
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB

''' <summary>
''' Hosted inside a parent form: a successful import closes Me.ParentForm, and the grids' DataSource
''' tables are the shared state that every handler reads.
''' </summary>
Public Class TAFImport

#Region " Non-Control Member Variables "
    ''' <summary>
    ''' Raises the status-bar update for each transaction and the contact list refresh after a
    ''' successful import.
    ''' </summary>
    Private m_Events As New BRAROZO.SME.Financials.Win.Events.Events
    ''' <summary>
    ''' Connection string handed to every list, entity and mapping object this form creates or
    ''' populates.
    ''' </summary>
    Private sConnectBroker As String
    ''' <summary>
    ''' Business engine used to raise and post invoices and receipts, look up nominal accounts and
    ''' VAT codes, and keep the document counters.
    ''' </summary>
    Private pappEngine As appEngine
    ''' <summary>
    ''' Existing customers, loaded on Load and again after an import that reported exceptions.
    ''' AddPeopleContact and AddBusinessContact skip any Ident already in it, and it is not reloaded
    ''' while one import is adding contacts.
    ''' </summary>
    Private CurrentCustomerList As New cCustomerList
    ''' <summary>
    ''' Lookup by TAF code for CheckIntegrity and AddTransaction. It is a separate object from the
    ''' grid-bound NominalMappingList and is repopulated at the start of each import.
    ''' </summary>
    Private nomMappingList As New cNominalMappingList
    ''' <summary>
    ''' Set when a transaction's TAF code has no mapping. Cleared at the start of an import and
    ''' after its message has been shown.
    ''' </summary>
    Private exceptionsExist As Boolean
    ''' <summary>
    ''' Built at each import from the bank chosen in the Bank control, and assigned to every receipt
    ''' posted in that run.
    ''' </summary>
    Private m_BankAcc As cBankAccount
    ''' <summary>
    ''' Account ID of the debtors control posting account, given to each new customer. It is 0 when
    ''' that default does not resolve to exactly one account.
    ''' </summary>
    Private defaultNominalID As Integer
#End Region

#Region " Const "
    Private mappingExArray As New ArrayList

    ''' <summary>
    ''' Keys of the three unbound mapping columns. ConfigureNominalMappingGrid and the key handlers
    ''' compare upper-cased column keys against them, so they must stay upper-case.
    ''' </summary>
    Private KEY_TAFCODE As String = "TAFCODE"
    Private KEY_BK_NOMINALCODE As String = "NOMINALCODE"
    Private KEY_BK_NOMINALCODE_DESC As String = "NOMINALCODEDESC"
#End Region

    ''' <summary>
    ''' Created on Load before ConfigureNominalMappingGrid, which attaches its ultraDropNom as the
    ''' nominal code column's value list. F8 and Enter/Tab switch its display member.
    ''' </summary>
    Private NomCodeDropDown1 As NomCodeDropDown
    ''' <summary>
    ''' Bound to grdNominalCodeSetup. InitializeRow, UpdateTafCode and UpdateNominalCode all assume
    ''' that grid row N is list item N.
    ''' </summary>
    Private NominalMappingList As New cNominalMappingList

#Region " Non-Control Properties "
    ''' <summary>
    ''' Typed Object but stored through CStr, so any value is kept as its string form.
    ''' </summary>
    Public Property ConnectBroker() As Object
        Get
            Return sConnectBroker
        End Get
        Set(ByVal Value As Object)
            sConnectBroker = CStr(Value)
        End Set
    End Property
    ''' <summary>
    ''' Setter casts to appEngine; a value of another type throws InvalidCastException.
    ''' </summary>
    Public Property AppEngine() As Object
        Get
            Return pappEngine
        End Get
        Set(ByVal Value As Object)
            pappEngine = CType(Value, BusinessLogic.appEngine)
        End Set
    End Property
#End Region

#Region "Form Events"

    ''' <summary>
    ''' The order matters here: the customer list and Bank connection must exist before
    ''' CheckIntegrity runs, and the mapping list must be bound before the drop-down is built and
    ''' the grid configured.
    ''' </summary>
    Private Sub TAFImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Set up the help
        HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
        Dim ctrl As Control

        ' Me.Controls holds only direct children, so controls nested inside containers get no help
        ' keyword from this loop.
        For Each ctrl In Me.Controls
            HelpProvider1.SetHelpKeyword(ctrl, "import_from_time_and_fees.htm")
            HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.Topic)
        Next

        SetupGrids()

        CurrentCustomerList.Populate(CStr(ConnectBroker))

        Bank.ConnectionString = CStr(ConnectBroker)

        ' If no grid has a table yet, this pass can only report the missing bank account.
        CheckIntegrity()

        NominalMappingList.ConnectionBroker = CStr(ConnectBroker)
        NominalMappingList.Populate(CStr(ConnectBroker))
        grdNominalCodeSetup.DataSource = NominalMappingList

        ' Must be created before ConfigureNominalMappingGrid, which reads
        ' NomCodeDropDown1.ultraDropNom.
        NomCodeDropDown1 = New NomCodeDropDown(CStr(ConnectBroker), NomCodeDropDown.NominalListSelection.None)
        ConfigureNominalMappingGrid()

        ' An empty mapping list still gets one blank editable row.
        If NominalMappingList.Count = 0 Then
            AddDefaultMappingLine()
        End If

    End Sub

    ''' <summary>
    ''' Copies the list item at the same index into the unbound columns added by InitializeLayout.
    ''' The description cell is disabled because UpdateNominalCode fills it from the chosen account.
    ''' </summary>
    Private Sub grdNominalCodeSetup_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdNominalCodeSetup.InitializeRow
        Dim g As UltraGrid = CType(sender, UltraGrid)

        Dim s As String
        s = NominalMappingList.Item(e.Row.Index).TAFCode
        e.Row.Cells(KEY_TAFCODE).Value = s


        s = NominalMappingList.Item(e.Row.Index).BKNominalCode
        e.Row.Cells(KEY_BK_NOMINALCODE).Value = s

        s = NominalMappingList.Item(e.Row.Index).BKNominalCodeDesc
        e.Row.Cells(KEY_BK_NOMINALCODE_DESC).Value = s

        e.Row.Cells(KEY_TAFCODE).Activation = Activation.AllowEdit
        e.Row.Cells(KEY_BK_NOMINALCODE).Activation = Activation.AllowEdit
        e.Row.Cells(KEY_BK_NOMINALCODE_DESC).Activation = Activation.Disabled

    End Sub

#End Region

#Region "Controls Events"

    Private Sub SetupGrids()
        grdTAF.Text = "BRAROZO Time & Fees Transactions"
        grdPeople.Text = "BRAROZO Practice Suite People"
        grdBusinesses.Text = "BRAROZO Practice Suite Businesses"
    End Sub
    ''' <summary>
    ''' The transactions file is read without a header row, so its columns arrive as F1 to F10 and
    ''' are renamed here. CheckIntegrity and AddTransaction read the new names, for example a row
    ''' starting "SI,C001" gives Transaction Type "SI" and Client "C001".
    ''' </summary>
    Private Sub btnPopulateTransactions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPopulateTransactions.Click
        Dim MyDataSet As New DataSet("TAFFile")
        ProgressMessage.Text = "Populating Grid Please Wait"
        ProgressBar.Refresh()
        ProgressMessage.Refresh()
        ' If no row in the file has ten fields, Columns(9) does not exist and the renaming throws.
        If PopulateDataSet(MyDataSet, False) = True Then
            MyDataSet.Tables(0).Columns(0).ColumnName = "Transaction Type"
            MyDataSet.Tables(0).Columns(1).ColumnName = "Client"
            MyDataSet.Tables(0).Columns(2).ColumnName = "Nominal Code"
            MyDataSet.Tables(0).Columns(3).ColumnName = "Department"
            MyDataSet.Tables(0).Columns(4).ColumnName = "Transaction Date"
            MyDataSet.Tables(0).Columns(5).ColumnName = "Reference"
            MyDataSet.Tables(0).Columns(6).ColumnName = "Narrative"
            MyDataSet.Tables(0).Columns(7).ColumnName = "Net Value"
            MyDataSet.Tables(0).Columns(8).ColumnName = "VAT Rate"
            MyDataSet.Tables(0).Columns(9).ColumnName = "VAT Element"
            grdTAF.DataSource = MyDataSet.Tables(0)
            ' Rechecks now that transactions are bound, so the exception tabs match the grids.
            CheckIntegrity()
        End If
    End Sub
    ''' <summary>
    ''' Read with a header row, so the column names come from the file. AddBusinessContact and
    ''' AddAddress need Ident, Name, Phone, Fax and the address columns.
    ''' </summary>
    Private Sub btnPopulateBusinesses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPopulateBusinesses.Click
        Dim MyDataSet As New DataSet("BusinessFile")
        If PopulateDataSet(MyDataSet, True) = True Then
            grdBusinesses.DataSource = MyDataSet.Tables(0)
            CheckIntegrity()
        End If
    End Sub
    ''' <summary>
    ''' Read with a header row. AddPeopleContact needs Ident, Title, Forenames, Surname, Phone, Fax
    ''' and the address columns, and CheckIntegrity needs Ident.
    ''' </summary>
    Private Sub btnPopulatePeople_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPopulatePeople.Click
        Dim MyDataSet As New DataSet("PeopleFile")
        If PopulateDataSet(MyDataSet, True) = True Then
            grdPeople.DataSource = MyDataSet.Tables(0)
            CheckIntegrity()
        End If
    End Sub
    ''' <summary>
    ''' Resolves the debtors control posting-account default to an account ID. Only a list of
    ''' exactly one match is accepted; none or several leave 0.
    ''' </summary>
    Private Sub PopulateDefaultNominalCode()
        Dim s As String = AppEngine.GetDefault(DefaultsType.DebtorsControl, DefaultsSubType.PostingAccount).DefaultValue
        Dim NomList As New cNominalList
        NomList.PopulateList(CStr(ConnectBroker), s)
        If NomList.Count = 1 Then
            defaultNominalID = NomList.Item(s).AccountID
        Else
            defaultNominalID = 0
        End If
    End Sub


    ''' <summary>
    ''' Shows the file dialog and appends one table to ds. Because each caller passes a new DataSet,
    ''' that table is always Tables(0). Returns True only when a table was added.
    ''' </summary>
    Private Function PopulateDataSet(ByVal ds As DataSet, ByVal Header As Boolean) As Boolean

        ProgressMessage.Show()

        Dim varPath As String

        ProgressBar.Refresh()
        ProgressMessage.Refresh()

        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.Filter = "BRAROZO Export Files (*.csv)|*.CSV|All files (*.*)|*.*"
        ' The dialog's result is not read; the outcome depends only on whether FileName names an
        ' existing file.
        OpenFileDialog1.ShowDialog()

        If System.IO.File.Exists(OpenFileDialog1.FileName) Then

            varPath = OpenFileDialog1.FileName

            ProgressMessage.Text = "Populating Grid Please Wait."
            ProgressBar.Refresh()
            ProgressMessage.Refresh()

            ' With Header the column names come from the first line; without, the columns get
            ' positional names that the caller renames.
            ds.Tables.Add(ReadCsvFile(varPath, Header))
            ProgressMessage.Text = "Populating Grid Please Wait.."
            ProgressBar.Refresh()
            ProgressMessage.Refresh()

            PopulateDataSet = True

        Else
            PopulateDataSet = False
        End If

        ' Runs on both paths, so the message is hidden whether or not a file was read.
        ProgressMessage.Hide()
        ProgressBar.Refresh()
        ProgressMessage.Refresh()

    End Function

    ''' <summary>
    ''' Reads a comma-separated file into a table named after the file. Values are text, an empty
    ''' field is null, and columns past the header (or all, without one) are named F1, F2...
    ''' </summary>
    Private Function ReadCsvFile(ByVal FilePath As String, ByVal Header As Boolean) As DataTable
        ' The table is named after the file name without its folder.
        Dim table As New DataTable(System.IO.Path.GetFileName(FilePath))
        Dim fields() As String
        Dim row As DataRow
        Dim i As Integer

        ' TextFieldParser splits on commas and honours quoted fields, so "Smith, J" in quotes
        ' stays one value.
        Using parser As New Microsoft.VisualBasic.FileIO.TextFieldParser(FilePath)
            parser.SetDelimiters(",")
            parser.HasFieldsEnclosedInQuotes = True
            ' An empty file yields a table with no columns and no rows. Two equal header names
            ' make Columns.Add throw DuplicateNameException.
            If Header And Not parser.EndOfData Then
                For Each fieldName As String In parser.ReadFields()
                    table.Columns.Add(fieldName)
                Next
            End If
            Do While Not parser.EndOfData
                fields = parser.ReadFields()
                ' Widens the table to the longest row seen so far. With a 3-name header and a
                ' 5-field row, columns F4 and F5 are added. Shorter rows leave their trailing
                ' columns null.
                Do While table.Columns.Count < fields.Length
                    table.Columns.Add("F" & (table.Columns.Count + 1))
                Loop
                row = table.NewRow()
                For i = 0 To fields.Length - 1
                    ' Empty fields stay DBNull, which is what the Row.IsNull tests in the Add
                    ' methods skip.
                    If fields(i) <> "" Then row(i) = fields(i)
                Next
                table.Rows.Add(row)
            Loop
        End Using

        Return table
    End Function

    ''' <summary>
    ''' Rebuilds both exception boxes from the three grid tables. A critical entry means the import
    ''' will be refused; a non-critical entry is only reported. Each table is checked in its own
    ''' Try, and any exception there clears that grid's DataSource. The import then proceeds without
    ''' that file, because it reads the same DataSource properties.
    ''' </summary>
    Public Sub CheckIntegrity()
        'ID Field|Contact Type|Contact 1|Contact 2|Addr 1|Addr 1|Addr 2|Addr 3|Town|County|Postcode|Country|Phone|Fax|Mobile|VAT No

        Dim LoopCont As cContact
        Dim ContactList As New cContactList
        Dim PeopleTable As DataTable
        Dim PeopleRow As DataRow
        Dim BusinessesTable As DataTable
        Dim BusinessesRow As DataRow
        Dim TAFTable As DataTable
        Dim TAFRow As DataRow
        Dim client As String
        Dim Found As Boolean
        Dim nominalCodeColumn As Integer

        ProgressBar.Show()
        ProgressMessage.Show()

        ProgressMessage.Text = "Checking Integrity of Import Files, Please Wait..."

        ProgressBar.Refresh()
        ProgressMessage.Refresh()

        TAFTable = CType(grdTAF.DataSource, DataTable)
        PeopleTable = CType(grdPeople.DataSource, DataTable)
        BusinessesTable = CType(grdBusinesses.DataSource, DataTable)
        ' Loaded once here and scanned again for every transaction row.
        ContactList.Populate(CStr(ConnectBroker))

        CriticalExceptions.Clear()
        NonCriticalExceptions.Clear()

        ' NominalID 0 means no bank is selected.
        If Bank.NominalID = 0 Then
            CriticalExceptions.Text = CriticalExceptions.Text & "A Bank account must be selected to receive the payments, choose one from the defaults tab." & Chr(13) & Chr(10)
        End If

        If Not TAFTable Is Nothing Then

            Try


                For Each TAFRow In TAFTable.Rows

                    ' Position 2 is the column renamed "Nominal Code", which holds the TAF code to
                    ' be mapped.
                    nominalCodeColumn = 2
                    nomMappingList.ConnectionBroker = CStr(ConnectBroker)
                    ' Item returns Nothing when no mapping exists for this TAF code.
                    Dim nominalMapping As cNominalMapping = nomMappingList.Item(TAFRow.ItemArray(nominalCodeColumn))

                    If Not nominalMapping Is Nothing Then

                    Else
                        CriticalExceptions.Text = CriticalExceptions.Text & "TAF Code " & TAFRow.ItemArray(nominalCodeColumn) & " has no mapping to a Bookkeeping nominal code. You must create a mapping before performing the import." & Chr(13) & Chr(10)
                        exceptionsExist = True
                    End If

                    ' A client counts as known if it matches any people Ident, any business Ident
                    ' or any existing contact code. The loops do not stop at the first match.
                    client = TAFRow("Client")
                    Found = False

                    ' The cost per transaction is the number of people plus businesses plus
                    ' contacts, and every comparison refreshes the progress controls.
                    If Not PeopleTable Is Nothing Then
                        For Each PeopleRow In PeopleTable.Rows
                            ProgressMessage.Text = "Checking Integrity of Import Files, Please Wait"
                            ProgressBar.Refresh()
                            ProgressMessage.Refresh()

                            If PeopleRow("Ident") = client Then Found = True

                        Next
                    End If

                    If Not BusinessesTable Is Nothing Then
                        For Each BusinessesRow In BusinessesTable.Rows
                            ProgressMessage.Text = "Checking Integrity of Import Files, Please Wait.."
                            ProgressBar.Refresh()
                            ProgressMessage.Refresh()

                            If BusinessesRow("Ident") = client Then Found = True
                        Next
                    End If

                    ' This bit takes ages
                    For Each LoopCont In ContactList
                        ProgressMessage.Text = "Checking Integrity of Import Files, Please Wait..."
                        ProgressBar.Refresh()
                        ProgressMessage.Refresh()

                        If LoopCont.Code = client Then Found = True
                    Next


                    ' A client found nowhere blocks the import, because any critical text refuses
                    ' it.
                    If Found = False Then
                        CriticalExceptions.Text = CriticalExceptions.Text & "A transaction requires a client called " & client & " and this client does not exist in the People or Businesses File, or the open database" & Chr(13) & Chr(10)
                    End If

                    ProgressMessage.Text = "Checking Integrity of Import Files, Please Wait"
                    ProgressBar.Refresh()
                    ProgressMessage.Refresh()

                Next

            Catch ex As Exception
                MessageBox.Show("An occurred whilst importing the Transaction CSV file." & vbCrLf & "Please ensure that you have selected the correct file.", "Error TAF Import", MessageBoxButtons.OK, MessageBoxIcon.Error)
                grdTAF.DataSource = Nothing
            End Try

        End If

        ' The reverse check, people with no transactions, is only non-critical, so such people are
        ' still imported.
        If Not PeopleTable Is Nothing Then

            Try

                For Each PeopleRow In PeopleTable.Rows

                    client = PeopleRow("Ident")
                    Found = False

                    If Not TAFTable Is Nothing Then
                        For Each TAFRow In TAFTable.Rows
                            ProgressMessage.Text = "Checking Integrity of Import Files, Please Wait"
                            ProgressBar.Refresh()
                            ProgressMessage.Refresh()

                            If TAFRow("Client") = client Then Found = True
                        Next

                    End If

                    If Found = False Then
                        NonCriticalExceptions.Text = NonCriticalExceptions.Text & "Client " & client & " is in the people import file but no transactions exist for this client" & Chr(13) & Chr(10)
                    End If
                Next


            Catch ex As Exception
                MessageBox.Show("An occurred whilst importing the People CSV file." & vbCrLf & "Please ensure that you have selected the correct file.", "Error TAF Import", MessageBoxButtons.OK, MessageBoxIcon.Error)
                grdPeople.DataSource = Nothing
            End Try

        End If

        ' Same reverse check for businesses, also non-critical.
        If Not BusinessesTable Is Nothing Then

            Try

                For Each BusinessesRow In BusinessesTable.Rows
                    client = BusinessesRow("Ident")
                    Found = False
                    If Not TAFTable Is Nothing Then
                        For Each TAFRow In TAFTable.Rows
                            ProgressMessage.Text = "Checking Integrity of Import Files, Please Wait"
                            ProgressBar.Refresh()
                            ProgressMessage.Refresh()

                            If TAFRow("Client") = client Then Found = True
                        Next
                    End If
                    If Found = False Then
                        NonCriticalExceptions.Text = NonCriticalExceptions.Text & "Client " & client & " is in the business import file but no transactions exist for this client" & Chr(13) & Chr(10)
                    End If

                Next

            Catch ex As Exception
                MessageBox.Show("An occurred whilst importing the Business CSV file." & vbCrLf & "Please ensure that you have selected the correct file.", "Error TAF Import", MessageBoxButtons.OK, MessageBoxIcon.Error)
                grdBusinesses.DataSource = Nothing
            End Try

        End If

        ProgressBar.Hide()
        ProgressMessage.Hide()
        ProgressBar.Refresh()
        ProgressMessage.Refresh()

    End Sub


    ''' <summary>
    ''' Runs the full import. Flags and exception boxes are reset, and mappings, default nominal and
    ''' bank are reloaded before CheckIntegrity, so the check sees current data.
    ''' </summary>
    Private Sub btnIMport1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles brnImport3.Click

        ProgressMessage.Show()
        ProgressBar.Show()

        ProgressBar.Refresh()
        ProgressMessage.Refresh()
        exceptionsExist = False
        CriticalExceptions.Clear()
        NonCriticalExceptions.Clear()

        nomMappingList.Populate(CStr(ConnectBroker))
        PopulateDefaultNominalCode()

        m_BankAcc = New cBankAccount(CStr(ConnectBroker))
        m_BankAcc.NominalAccount.AccountID = Bank.NominalID
        ' Refresh loads the bank account for the chosen NominalID before any receipt is given it.
        m_BankAcc.Refresh()

        CheckIntegrity()

        ' Any critical message, even one alone, refuses the whole import, and nothing is written.
        If CriticalExceptions.Text <> "" Then
            MsgBox("Critical exceptions exist, these must be dealt with before an import can take place", MsgBoxStyle.Critical, "Critical Exceptions Exists")
            ' Adds a blank mapping row so a missing TAF code can be mapped straight away.
            AddDefaultMappingLine()

            TabControl.ActiveTab = TabControl.Tabs(4)
            TabControl.ActiveTab.Selected = True
            tabExceptions.Show()
            CriticalExceptions.Focus()
            Refresh()
        Else
            ProgressMessage.Text = "Importing Please Wait"
            ProgressBar.Refresh()
            ProgressMessage.Refresh()

            Dim TAFPeopleTable As DataTable
            Dim TAFPeopleRow As DataRow
            TAFPeopleTable = CType(grdPeople.DataSource, DataTable)

            ' People and businesses are added before transactions, so the clients that
            ' AddTransaction looks up already exist.
            If Not TAFPeopleTable Is Nothing Then

                ProgressMessage.Text = "Importing Please Wait, Importing People"

                ProgressBar.Minimum = 0
                ' The bar counts rows, and each row adds one.
                ProgressBar.Maximum = TAFPeopleTable.Rows.Count

                For Each TAFPeopleRow In TAFPeopleTable.Rows

                    ProgressBar.Increment(1)
                    ProgressBar.Refresh()
                    ProgressMessage.Refresh()

                    AddPeopleContact(TAFPeopleRow)
                Next

            End If

            Dim TAFBusinessTable As DataTable
            Dim TAFBusinessRow As DataRow
            TAFBusinessTable = CType(grdBusinesses.DataSource, DataTable)

            If Not TAFBusinessTable Is Nothing Then

                ProgressMessage.Text = "Importing Please Wait, Importing Businesses"

                ProgressBar.Minimum = 0
                ProgressBar.Maximum = TAFBusinessTable.Rows.Count

                For Each TAFBusinessRow In TAFBusinessTable.Rows

                    ProgressBar.Increment(1)
                    ProgressBar.Refresh()
                    ProgressMessage.Refresh()

                    AddBusinessContact(TAFBusinessRow)
                Next

            End If

            ' Reloads the engine's master lists so the contacts just saved are known before
            ' transactions are posted.
            pappEngine.CustomerMasterList.Populate(CStr(ConnectBroker))
            pappEngine.SupplierMasterList.Populate(CStr(ConnectBroker))

            Dim TAFTransTable As DataTable
            Dim TAFTransRow As DataRow
            TAFTransTable = CType(grdTAF.DataSource, DataTable)

            If Not TAFTransTable Is Nothing Then


                ProgressMessage.Text = "Importing Please Wait, Importing Transactions"

                ProgressBar.Minimum = 0
                ProgressBar.Maximum = TAFTransTable.Rows.Count

                Dim InvCount As Integer
                Dim ReceiptCount As Integer

                ' Each receipt sets this to the stored counter plus one. Because the counter is
                ' saved only after the loop, every receipt in one run gets the same number: with
                ' the counter at 41, each receipt gets 42 and the counter ends at 42.
                Dim PaySlipIntNo As Integer = pappEngine.LookupCodes.Counters.PinSlipNo
                For Each TAFTransRow In TAFTransTable.Rows
                    ProgressBar.Increment(1)
                    ProgressBar.Refresh()
                    ProgressMessage.Refresh()

                    AddTransaction(TAFTransRow, InvCount, ReceiptCount, PaySlipIntNo)
                Next
                ' The test reads PaySlipIntNo, which starts at the stored counter and is set again
                ' by each receipt.
                If PaySlipIntNo > 0 Then
                    pappEngine.LookupCodes.Counters.PinSlipNo += 1
                    pappEngine.LookupCodes.Counters.Save()

                End If
                ' The counts only decide whether a counter moves. Five invoices move SalesCount by
                ' one, not five.
                If InvCount > 0 Then
                    pappEngine.LookupCodes.Counters.SalesCount += 1
                    pappEngine.LookupCodes.Counters.Save()
                End If
                If ReceiptCount > 0 Then
                    pappEngine.LookupCodes.Counters.BankCount += 1
                    pappEngine.LookupCodes.Counters.Save()
                End If


            End If

            ' Here exceptionsExist comes from mappings missing during posting. Reloading
            ' CurrentCustomerList makes a second attempt skip the contacts this run already saved.
            If exceptionsExist Then
                MsgBox("Some exceptions have occurred during the import process." & Chr(13) & Chr(10) & "To view the exceptions, click on the Exceptoins tab.", MsgBoxStyle.OkOnly, "Exceptions Occurred")
                exceptionsExist = False
                CurrentCustomerList.Populate(CStr(ConnectBroker))
            Else
                ' A new, unsaved customer is passed only to trigger the contacts list refresh.
                Dim m_customer As New cCustomer(CStr(ConnectBroker))
                m_Events.FireRefreshContactsListView(m_customer)
                MsgBox("Import was completed successfully", MsgBoxStyle.OkOnly, "Import Sucessful")

                Me.ParentForm.Close()

            End If
        End If

        ProgressMessage.Hide()
        ProgressBar.Hide()
        ProgressBar.Refresh()
        ProgressMessage.Refresh()

    End Sub

    ''' <summary>
    ''' Adds a customer from a people row unless a current customer already has its Ident. The name
    ''' is built as Title, Forenames and Surname joined by spaces, so "Mr", "John", "Smith" gives
    ''' "Mr John Smith".
    ''' </summary>
    Public Sub AddPeopleContact(ByVal Row As DataRow)
        Dim LoopCont As cCustomer
        Dim PeopleContact As Object = False
        Dim cont As cCustomer

        ' The whole list is scanned; a match anywhere suppresses the add.
        For Each LoopCont In CurrentCustomerList
            If LoopCont.Code = Row("Ident") Then
                PeopleContact = True
            End If
        Next

        If Not PeopleContact Then
            cont = New cCustomer(CStr(ConnectBroker))
            cont.BeginEdit()

            cont.IsNew = True

            If Not Row.IsNull("Ident") Then cont.Code = Row("Ident")
            If Not Row.IsNull("Title") Then cont.Name = Row("Title")
            If Not Row.IsNull("Forenames") Then cont.Name = cont.Name & " " & Row("Forenames")
            If Not Row.IsNull("Surname") Then cont.Name = cont.Name & " " & Row("Surname")
            If Not Row.IsNull("Phone") Then cont.Telephone = Row("Phone")
            If Not Row.IsNull("Fax") Then cont.Fax = Row("Fax")
            ' Every imported contact gets country code GB and the default debtors nominal ID.
            cont.EECCode.Code = "GB"
            cont.NominalAccount.AccountID = defaultNominalID
            cont.EndEdit()
            ' The address is written after Save, using the ContactID read from the saved customer.
            cont.Save()

            AddAddress(Row, cont.ContactID)
        End If

        cont = Nothing

    End Sub
    ''' <summary>
    ''' Same as AddPeopleContact, except that the name comes from the single "Name" column.
    ''' </summary>
    Public Sub AddBusinessContact(ByVal Row As DataRow)
        Dim LoopCont As cCustomer
        Dim BusinessContact As Object = False
        Dim cont As cCustomer

        For Each LoopCont In CurrentCustomerList
            If LoopCont.Code = Row("Ident") Then
                BusinessContact = True
            End If
        Next

        If Not BusinessContact Then
            cont = New cCustomer(CStr(ConnectBroker))
            cont.BeginEdit()
            cont.IsNew = True

            If Not Row.IsNull("Ident") Then cont.Code = Row("Ident")
            If Not Row.IsNull("Name") Then cont.Name = Row("Name")
            If Not Row.IsNull("Phone") Then cont.Telephone = Row("Phone")
            If Not Row.IsNull("Fax") Then cont.Fax = Row("Fax")
            cont.EECCode.Code = "GB"
            cont.NominalAccount.AccountID = defaultNominalID
            cont.EndEdit()
            cont.Save()

            AddAddress(Row, cont.ContactID)
        End If

        cont = Nothing

    End Sub

    ''' <summary>
    ''' Writes one address for a saved contact. Each column named here must exist in the file's
    ''' header, because IsNull on a missing column throws. Null columns are left unset.
    ''' </summary>
    Public Sub AddAddress(ByVal Row As DataRow, ByVal ContactID As Integer)
        Dim newAddress As New cAddress()
        newAddress.BeginEdit()

        If Not Row.IsNull("Addr 1") Then newAddress.Address1 = Row("Addr 1")
        If Not Row.IsNull("Addr 2") Then newAddress.Address2 = Row("Addr 2")
        If Not Row.IsNull("Addr 3") Then newAddress.Address3 = Row("Addr 3")
        If Not Row.IsNull("Town") Then newAddress.Town = Row("Town")
        If Not Row.IsNull("County") Then newAddress.County = Row("County")
        If Not Row.IsNull("Postcode") Then newAddress.Postcode = Row("Postcode")

        newAddress.ConnectionBroker = CStr(ConnectBroker)
        newAddress.ContactID = ContactID
        newAddress.EndEdit()
        newAddress.Save()

        newAddress = Nothing
    End Sub

    ''' <summary>
    ''' Posts one transaction row. MI, SI and CN become one-line sales invoices, with CN then
    ''' switched to a credit note; SR and SA become unallocated cash receipts. Any other type posts
    ''' nothing. The counters are passed ByRef so the caller can move the stored counters once the
    ''' run ends.
    ''' </summary>
    Public Sub AddTransaction(ByVal Row As DataRow, ByRef InvCount As Integer, ByRef ReceiptCount As Integer, ByRef PaySlipIntNo As Integer)
        Dim myReceipt As New cReceipt
        Dim myCustomerList As New cCustomerList
        Dim ObjDetails As New cTransactionLine


        ' Loads only the customers matching this row's client code, for the Item lookups below.
        myCustomerList.Populate(ConnectBroker, Row("Client"))



        ' A status-bar failure is written to the console and does not stop the posting.
        Try
            m_Events.FireUpdateStatusBar(CStr(Row("Client")), StatusBarPanels.ProgressMessage)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try

        Select Case Row("Transaction Type")
            Case "MI", "SI", "CN"

                ' The invoice is raised as an ordinary invoice. A CN row changes its subtype
                ' further down, before it is totalled.
                Dim newInv As cSalesInvoice = CType(AppEngine.RaiseManualInvoice(InvoiceSubType.Invoice), cSalesInvoice)
                newInv.BeginEdit()
                newInv.Contact = CType(myCustomerList.Item(Row("Client")), cContact)


                ObjDetails.BeginEdit()


                ' Gross is net plus VAT, so a net of 100 and a VAT element of 20 give 120. A null
                ' value leaves that part at the line's default.
                If Not Row.IsNull("Net Value") Then ObjDetails.BaseNet = CDbl(Row("Net Value"))
                If Not Row.IsNull("VAT Element") Then ObjDetails.BaseVat = CDbl(Row("VAT Element"))
                ObjDetails.BaseGross = ObjDetails.BaseNet + ObjDetails.BaseVat
                ObjDetails.ConnectionBroker = CStr(ConnectBroker)
                ObjDetails.ConvRate = 1
                ObjDetails.InvoiceLine = 1
                ObjDetails.InvoiceID = newInv.InvoiceID
                ObjDetails.PostingLedger = VatLedger.SaleLedger
                ObjDetails.NewLine = True
                ObjDetails.VATCode.Code = CStr(1)

                Dim s As String
                If Not Row.IsNull("Nominal Code") Then
                    s = CStr(Row("Nominal Code"))
                End If

                nomMappingList.ConnectionBroker = CStr(ConnectBroker)
                ' Maps the TAF code to a bookkeeping account. Without a mapping the line keeps its
                ' default nominal account, and the only effects here are the message and the flag.
                Dim nominalMapping As cNominalMapping = nomMappingList.Item(s)

                If Not nominalMapping Is Nothing Then

                    ObjDetails.NominalAccount = pappEngine.GetNominalAccount(nominalMapping.BKNominalCode)

                Else
                    CriticalExceptions.Text = CriticalExceptions.Text & "TAF Code " & s & " has no mapping to a Bookkeeping nominal code. Transfer of '" & s & "' has not been done" & Chr(13) & Chr(10)
                    exceptionsExist = True
                End If


                ObjDetails.EndEdit()

                newInv.Lines.Add(ObjDetails)

                If Not Row.IsNull("Reference") Then newInv.Reference = CStr(Row("Reference"))
                newInv.ConvRate = 1

                Dim AST_TRDT As String
                If Not Row.IsNull("Transaction Date") Then
                    AST_TRDT = CStr(Row("Transaction Date"))
                End If

                ' The date is read as two digits each of day, month and year; the year is put in
                ' the calendar's century window ("24" gives 2024).
                Dim Day As Integer = Convert.ToInt32(AST_TRDT.Substring(0, 2))
                Dim Month As Integer = Convert.ToInt32(AST_TRDT.Substring(2, 2))
                Dim Year As Integer = Convert.ToInt32(AST_TRDT.Substring(4, 2))

                ' A day or month out of range throws. For example, "310224" asks for 31 February
                ' and the Date constructor raises ArgumentOutOfRangeException. The date text must
                ' be at least six characters.
                Dim myDate As Date = New Date(Globalization.CultureInfo.CurrentCulture.Calendar.ToFourDigitYear(Year), Month, Day)
                newInv.TransDate = myDate

                If Row("Transaction Type") = "CN" Then
                    newInv.SubType = InvoiceSubType.CreditNote
                End If


                newInv.TotalInvoice()
                newInv.EndEdit()
                pappEngine.PostManualSalesInvoice(newInv, True)

                ' A posted invoice carries a non-default InvoiceID, and only then is it counted.
                If newInv.InvoiceID <> Nothing Then InvCount += 1

            Case "SR", "SA"


                myReceipt.ConvRate = 1

                If Not Row.IsNull("Client") Then
                    ' The receipt customer comes from the single-client list loaded at the top of
                    ' this method.
                    myReceipt.Customer = CType(myCustomerList.Item(Row("Client")), cCustomer)
                End If


                myReceipt.PaySlipNo = "TAF Import"

                ' Read from the stored counter for each receipt, not carried over from the
                ' previous row.
                PaySlipIntNo = pappEngine.LookupCodes.Counters.PinSlipNo
                PaySlipIntNo += 1
                myReceipt.PaySlipIntNo = PaySlipIntNo

                Dim AST_TRDT As String
                If Not Row.IsNull("Transaction Date") Then
                    AST_TRDT = CStr(Row("Transaction Date"))
                End If

                ' Same split as the invoice branch: "150324" gives 15, 3 and 2024.
                Dim Day As Integer = Convert.ToInt32(AST_TRDT.Substring(0, 2))
                Dim Month As Integer = Convert.ToInt32(AST_TRDT.Substring(2, 2))
                Dim Year As Integer = Convert.ToInt32(AST_TRDT.Substring(4, 2))

                Dim myDate As Date = New Date(Globalization.CultureInfo.CurrentCulture.Calendar.ToFourDigitYear(Year), Month, Day)
                myReceipt.TransDate = myDate
                If Not Row.IsNull("Net Value") Then myReceipt.BaseValue = CDbl(Row("Net Value"))
                myReceipt.ConnectionBroker = CStr(ConnectBroker)

                myReceipt.BankAccount = m_BankAcc

                Dim vatCode As New cVATCode

                vatCode = pappEngine.GetVatCode(9)

                ' The receipt is posted for its full BaseValue with the counter's current
                ' PinSlipNo. Only a non-default ReceiptID counts it.
                pappEngine.PostUnallocatedCashReceipt(myReceipt, myReceipt.BaseValue, 0, vatCode, True, pappEngine.LookupCodes.Counters.PinSlipNo)
                If myReceipt.ReceiptID <> Nothing Then ReceiptCount += 1

            Case "CF"
            Case "CN"
            Case "DR"
            Case "WO"
            Case "JD"

            Case "JC"
            Case "OB"
            Case "MD"
            Case "MC"
            Case "IA"
        End Select

    End Sub

#End Region

#Region "Nominal Mapping"

    ''' <summary>
    ''' Appends the three string columns as unbound columns at the end of band 0. They are not list
    ''' properties, so InitializeRow has to fill them for every row.
    ''' </summary>
    Private Sub grdNominalCodeSetup_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdNominalCodeSetup.InitializeLayout
        Dim g As UltraGrid = CType(sender, UltraGrid)

        Dim layout As UltraGridLayout = e.Layout
        With g.DisplayLayout.Bands(0)
            .Columns.Insert(.Columns.Count, KEY_TAFCODE)
            .Columns(KEY_TAFCODE).DataType = GetType(String)

            .Columns.Insert(.Columns.Count, KEY_BK_NOMINALCODE)
            .Columns(KEY_BK_NOMINALCODE).DataType = GetType(String)

            .Columns.Insert(.Columns.Count, KEY_BK_NOMINALCODE_DESC)
            .Columns(KEY_BK_NOMINALCODE_DESC).DataType = GetType(String)
        End With
        layout.Override.ExpansionIndicator = ShowExpansionIndicator.Never
    End Sub

    ''' <summary>
    ''' Shows only the three mapping columns and hides every other column the list exposes.
    ''' DropDownValidate makes the nominal code cell accept entries from NomCodeDropDown1's list.
    ''' </summary>
    Private Sub ConfigureNominalMappingGrid()

        With grdNominalCodeSetup
            .DisplayLayout.AutoFitColumns = True

            .DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.Yes

            With .DisplayLayout.Bands(0)
                Dim ColCount As Integer = .Columns.Count
                Dim i As Integer
                Dim ColDesc As String

                For i = 0 To ColCount - 1
                    ColDesc = .Columns(i).Key.ToUpper

                    Select Case ColDesc
                        Case KEY_TAFCODE, KEY_BK_NOMINALCODE, KEY_BK_NOMINALCODE_DESC
                            .Columns(i).Hidden = False

                        Case Else
                            .Columns(i).Hidden = True

                    End Select

                Next

                .Columns(KEY_TAFCODE).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit
                .Columns(KEY_BK_NOMINALCODE).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate
                .Columns(KEY_BK_NOMINALCODE_DESC).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit

                .Columns(KEY_BK_NOMINALCODE).ValueList = NomCodeDropDown1.ultraDropNom

                'captions
                .Columns(KEY_TAFCODE).Header.Caption = "Time And Fees Code"
                .Columns(KEY_BK_NOMINALCODE).Header.Caption = "Bookkeeping Nominal Code"
                .Columns(KEY_BK_NOMINALCODE_DESC).Header.Caption = "Description"

                ' left-aligned caption text
                .Columns(KEY_TAFCODE).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
                .Columns(KEY_BK_NOMINALCODE).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
                .Columns(KEY_BK_NOMINALCODE_DESC).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left

                ' column width - if autofit of columns is on this is overridden
                ' in certain circumstances but better than a sharp reduction in
                ' column width when re-arranging columns etc

                .Columns(KEY_TAFCODE).Width = 62
                .Columns(KEY_BK_NOMINALCODE).Width = 62
                .Columns(KEY_BK_NOMINALCODE_DESC).Width = 300


                .Columns(KEY_TAFCODE).Header.VisiblePosition = 0
                .Columns(KEY_BK_NOMINALCODE).Header.VisiblePosition = 1
                .Columns(KEY_BK_NOMINALCODE_DESC).Header.VisiblePosition = 2

                ' if you want to stop the user editing cells that you don't
                ' want editted then use this method
                .Columns(KEY_TAFCODE).CellActivation = Activation.AllowEdit
                .Columns(KEY_BK_NOMINALCODE).CellActivation = Activation.AllowEdit
                .Columns(KEY_BK_NOMINALCODE_DESC).CellActivation = Activation.Disabled

                ' stop the code description greying out when cell is disabled
                .Columns(KEY_BK_NOMINALCODE_DESC).CellAppearance.ForeColorDisabled = System.Drawing.SystemColors.WindowText


            End With


            .DisplayLayout.Scrollbars = Infragistics.Win.UltraWinGrid.Scrollbars.Both

            .DisplayLayout.Override.BorderStyleCell = UIElementBorderStyle.Default
            .DisplayLayout.Override.BorderStyleRow = UIElementBorderStyle.Default

            .DisplayLayout.Override.CellAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
            .DisplayLayout.Override.RowAppearance.BorderColor = System.Drawing.SystemColors.ControlLight

            .DisplayLayout.AutoFitColumns = True
        End With

    End Sub
    ''' <summary>
    ''' The blank row is skipped by btnSaveMappings_Click, because its BKNominalCode is empty.
    ''' </summary>
    Private Sub AddDefaultMappingLine()

        ' create a default mapping details item and add a new blank row to the grid
        Dim mapping As New cNominalMapping
        mapping.ConnectionBroker = CStr(ConnectBroker)
        mapping.TAFCode = ""
        mapping.BKNominalCode = ""
        mapping.BKNominalCodeDesc = ""
        NominalMappingList.Add(mapping)
        ' FireInitializeRow makes InitializeRow copy the new item's values into the unbound cells.
        grdNominalCodeSetup.Rows.Refresh(RefreshRow.FireInitializeRow)
        grdNominalCodeSetup.Rows.Refresh(RefreshRow.RefreshDisplay)

    End Sub


    ''' <summary>
    ''' Gives the mapping grid spreadsheet-style keys. Delete removes a saved mapping, F7 inserts a
    ''' blank row above the active one, and F8 switches the drop-down between codes and
    ''' descriptions. Arrows, Enter and Tab move between cells, adding a row when moving past the
    ''' last one, and letters or keypad digits open the drop-down.
    ''' </summary>
    Private Sub grdNominalCodeSetup_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdNominalCodeSetup.KeyDown
        Dim tmpNominalMapping As Object
        Dim myNominalMapping As cNominalMapping
        Dim selectedRow As Object
        Dim rowIdx As Integer
        Dim GridView As UltraGrid = CType(sender, UltraGrid)
        ' Captured before any row is added, so it marks the last row as it was when the key was
        ' pressed.
        Dim maxRow As Integer = GridView.Rows.Count - 1


        ' Handling for Delete Key
        If e.KeyCode = Keys.Delete Then
            If Not GridView.Selected Is Nothing Then
                selectedRow = GridView.Selected
                If selectedRow Is Nothing OrElse selectedRow.Rows.Count = 0 Then
                Else
                    ' must be careful here people object could be blank
                    myNominalMapping = CType(selectedRow.Rows(0).ListObject, cNominalMapping)

                    If Not myNominalMapping Is Nothing Then
                        If myNominalMapping.MappingID <> Nothing Then
                            myNominalMapping.Delete()
                        Else
                            If Not NominalMappingList Is Nothing Then
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Handling for F7 Key
        If e.KeyCode = Keys.F7 Then
            If Not GridView.ActiveRow Is Nothing Then
                ' this gets the active rows index so we can insert a copy of the row
                rowIdx = GridView.ActiveRow.Index
                ' The new blank mapping goes into the list at the active row's index, pushing the
                ' active row down by one. The refresh then gives the new row its cells.
                tmpNominalMapping = New cNominalMapping(CStr(ConnectBroker))

                NominalMappingList.Insert(rowIdx, tmpNominalMapping)
                GridView.PerformAction(UltraGridAction.ExitEditMode)
                GridView.Rows.Refresh(RefreshRow.FireInitializeRow)
                GridView.PerformAction(UltraGridAction.EnterEditMode)
                e.Handled = True


                If Not GridView.ActiveRow Is Nothing Then
                    ' Moves up one row and into the TAF code cell to start editing.
                    GridView.PerformAction(UltraGridAction.PrevRow)
                    GridView.ActiveCell = Me.grdNominalCodeSetup.ActiveRow.Cells(KEY_TAFCODE)
                    GridView.PerformAction(UltraGridAction.EnterEditMode)
                End If

            End If

        ElseIf e.KeyCode = Keys.F8 And Not GridView.ActiveCell Is Nothing Then

            ' F8 toggles the drop-down between codes and descriptions. With no active cell it
            ' falls to the branch below, which does nothing without one.
            Dim ColName As String = GridView.ActiveCell.Column.Key

            If ColName = KEY_BK_NOMINALCODE Then
                If NomCodeDropDown1.ultraDropNom.DisplayMember = "ANALYSISCODE" Then
                    NomCodeDropDown1.SetDisplayMember("DESCRIPTION")
                Else
                    NomCodeDropDown1.SetDisplayMember("ANALYSISCODE")
                End If
            End If


        Else


            ' this node handles the key entry and completion.
            ' setting the selected row so that code on other cell value
            ' update events can access the current row

            If Not GridView.ActiveCell Is Nothing Then
                Select Case e.KeyValue

                    Case Keys.Up

                        ' While a drop-down list is open, Up and Down are left to the list.
                        If GridView.ActiveCell.DroppedDown = False Then

                            GridView.PerformAction(UltraGridAction.ExitEditMode, False, False)
                            GridView.PerformAction(UltraGridAction.AboveCell, False, False)
                            e.Handled = True


                            GridView.PerformAction(UltraGridAction.EnterEditMode, False, False)

                        End If


                    Case Keys.Down

                        If GridView.ActiveCell.DroppedDown = False Then

                            GridView.PerformAction(UltraGridAction.ExitEditMode, False, False)

                            ' Down from the last row appends a blank mapping and lands on the
                            ' first cell of the new row.
                            If GridView.ActiveRow.Index = GridView.Rows.Count - 1 Then
                                ' if on the last row then add a new one
                                AddDefaultMappingLine()
                                GridView.Rows.Refresh(RefreshRow.FireInitializeRow)
                                GridView.PerformAction(UltraGridAction.BelowCell, False, False)
                                GridView.PerformAction(UltraGridAction.FirstCellInRow, False, False)
                            Else
                                GridView.PerformAction(UltraGridAction.BelowCell, False, False)
                            End If
                            e.Handled = True


                            GridView.PerformAction(UltraGridAction.EnterEditMode, False, False)

                        End If


                    Case Keys.Right

                        GridView.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        GridView.PerformAction(UltraGridAction.NextCell, False, False)
                        e.Handled = True


                        GridView.PerformAction(UltraGridAction.EnterEditMode, False, False)

                    Case Keys.Enter, Keys.Tab

                        ' need to check for ultraDropNom as it has list close
                        ' event during the datasource binding

                        If GridView.ActiveCell.Column.Key = KEY_BK_NOMINALCODE Then

                            ' Forced back to codes so the value copied into the cell is the
                            ' analysis code even after F8 switched to descriptions.
                            NomCodeDropDown1.SetDisplayMember("ANALYSISCODE")

                            If Not NomCodeDropDown1.ultraDropNom.SelectedRow Is Nothing Then
                                GridView.ActiveCell.Value = NomCodeDropDown1.ultraDropNom.SelectedRow.Cells("ANALYSISCODE").Value
                                DisplayNomCodeDesc(GridView.ActiveCell.Text)
                            End If

                        End If

                        GridView.PerformAction(UltraGridAction.ExitEditMode, False, False)


                        If e.Shift = True Then
                            GridView.PerformAction(UltraGridAction.PrevCell, False, False)
                        Else
                            GridView.PerformAction(UltraGridAction.NextCell, False, False)
                        End If

                        ' check if we are on the new row
                        If GridView.ActiveRow.Index = maxRow Then
                            Select Case UCase(GridView.ActiveCell.Column.Key)
                                Case KEY_BK_NOMINALCODE_DESC
                                    If e.Shift = False Then


                                        If Not GridView.ActiveRow Is Nothing Then
                                            ' this gets the active rows index so we can insert a copy of the row
                                            rowIdx = GridView.ActiveRow.Index
                                            tmpNominalMapping = New cNominalMapping(CStr(ConnectBroker))

                                            AddDefaultMappingLine()
                                            GridView.PerformAction(UltraGridAction.EnterEditMode)
                                            e.Handled = True

                                            If Not GridView.ActiveRow Is Nothing Then
                                                GridView.PerformAction(UltraGridAction.PrevRow)
                                                GridView.ActiveCell = Me.grdNominalCodeSetup.ActiveRow.Cells(KEY_TAFCODE)
                                                GridView.PerformAction(UltraGridAction.EnterEditMode)
                                            End If

                                        End If

                                        GridView.Rows.Refresh(RefreshRow.FireInitializeRow)

                                    End If

                            End Select
                        End If

                        e.Handled = True
                        ' Edit mode is re-entered only when the focused control sits inside this
                        ' grid.
                        If Me.ActiveControl.Parent Is GridView Then
                            GridView.PerformAction(UltraGridAction.EnterEditMode, False, False)
                        End If


                    Case Keys.Left

                        GridView.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        GridView.PerformAction(UltraGridAction.PrevCell, False, False)
                        e.Handled = True


                        GridView.PerformAction(UltraGridAction.EnterEditMode, False, False)

                    ' F4 gets no handling here and is not marked as handled.
                    Case Keys.F4

                    Case Else
                        ' Opens the active cell's list when a letter or a keypad digit is typed.
                        If KeyShouldActivateDropdownBox(e.KeyValue, e.Shift) Then
                            GridView.ActiveCell.DroppedDown = True
                        End If

                End Select
            End If

        End If

    End Sub
    Private Sub grdNominalcodeSetup_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles grdNominalCodeSetup.KeyPress
        ' With no active cell there is no column to test.
        If CType(sender, UltraGrid).ActiveCell Is Nothing Then Exit Sub
        Dim currentColumn As String = UCase(CType(sender, UltraGrid).ActiveCell.Column.Key)

        ' Handled is never set to True, so every key press still reaches the grid.
        If currentColumn = KEY_TAFCODE Then
            e.Handled = False
        End If
    End Sub

    Private Function KeyShouldActivateDropdownBox(ByVal KeyCode As Integer, ByVal Shift As Boolean) As Boolean
        ' Only the letter keys and the numeric keypad digits open the list; top-row
        ' digits and all other keys return False.
        If ((KeyCode >= Keys.A And KeyCode <= Keys.Z) Or (KeyCode >= Keys.NumPad0 And KeyCode <= Keys.NumPad9)) Then
            KeyShouldActivateDropdownBox = True
        End If
    End Function

    ''' <summary>
    ''' Choosing from the nominal list with the mouse updates the description in the same way as
    ''' Enter or Tab.
    ''' </summary>
    Private Sub grdNominalCodeSetup_AfterCellListCloseUp(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdNominalCodeSetup.AfterCellListCloseUp
        If e.Cell.Column.Key = KEY_BK_NOMINALCODE Then
            DisplayNomCodeDesc(e.Cell.Text)
        End If
    End Sub

    ''' <summary>
    ''' An unknown code leaves nomDesc as Nothing, which clears the description cell. No return
    ''' value is ever set.
    ''' </summary>
    Private Function DisplayNomCodeDesc(ByVal celltext As String)
        Dim nomDesc As String
        Dim m_BKCode As cNominalAccount = pappEngine.GetNominalAccount(celltext)

        If Not m_BKCode Is Nothing Then
            nomDesc = m_BKCode.Description
        End If

        DisplayNominalDescription(nomDesc)

    End Function
    Private Sub DisplayNominalDescription(ByVal nomDesc As String)
        ' Writes to the active row, so the caller must have one. Setting the cell raises
        ' AfterCellUpdate, which ignores the description column.
        grdNominalCodeSetup.ActiveRow.Cells(KEY_BK_NOMINALCODE_DESC).Value = nomDesc
    End Sub
    Private Sub btnSaveMappings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveMappings.Click
        Dim oMapping As cNominalMapping

        ' Rows without a nominal code, including the blank default rows, are skipped. Each of the
        ' others is saved.
        For Each oMapping In NominalMappingList
            If oMapping.BKNominalCode = "" Then Continue For
            oMapping.Save()
        Next

        ' Reloads the list and re-fires InitializeRow so the grid shows the reloaded items.
        NominalMappingList.Populate(CStr(ConnectBroker))
        grdNominalCodeSetup.Rows.Refresh(RefreshRow.FireInitializeRow)
    End Sub


    ''' <summary>
    ''' Grid edits go back into the bound list item. Only the TAF code and nominal code columns are
    ''' copied; a description edit is ignored.
    ''' </summary>
    Private Sub grdNominalCodeSetup_AfterCellUpdate(ByVal sender As Object, ByVal e As CellEventArgs) Handles grdNominalCodeSetup.AfterCellUpdate
        Dim selectedCol As String = UCase(e.Cell.Column.Key)

        If selectedCol = KEY_TAFCODE Then
            UpdateTafCode(e)
        Else
            If selectedCol = KEY_BK_NOMINALCODE Then
                UpdateNominalCode(e)
            Else

            End If
        End If
    End Sub
    Private Sub UpdateTafCode(ByVal e As CellEventArgs)
        ' The new instance is replaced on the next line by the existing list item, so the edit
        ' lands on that item.
        Dim mapping As New cNominalMapping(CStr(ConnectBroker))

        mapping = CType(NominalMappingList.Item(e.Cell.Row.Index), cNominalMapping)
        mapping.TAFCode = e.Cell.Text
        NominalMappingList.Item(e.Cell.Row.Index) = mapping
    End Sub
    ''' <summary>
    ''' Setting a known code fills the description and account ID from it. For an unknown code, only
    ''' BKNominalCode changes and the previous description and ID stay.
    ''' </summary>
    Private Sub UpdateNominalCode(ByVal e As CellEventArgs)
        Dim mapping As New cNominalMapping(CStr(ConnectBroker))
        mapping = CType(NominalMappingList.Item(e.Cell.Row.Index), cNominalMapping)
        mapping.BKNominalCode = e.Cell.Text

        Dim m_BKCode As cNominalAccount = pappEngine.GetNominalAccount(e.Cell.Text)

        If (Not m_BKCode Is Nothing) Then
            mapping.BKNominalCodeDesc = m_BKCode.Description
            mapping.BKNominalID = m_BKCode.AccountID
        End If

        NominalMappingList.Item(e.Cell.Row.Index) = mapping
    End Sub

    Private Sub grdNominalCodeSetup_AfterRowsDeleted(ByVal sender As Object, ByVal e As EventArgs) Handles grdNominalCodeSetup.AfterRowsDeleted
        ' Re-fires InitializeRow so the remaining rows show their list items again.
        grdNominalCodeSetup.Rows.Refresh(RefreshRow.FireInitializeRow)
        grdNominalCodeSetup.Rows.Refresh(RefreshRow.RefreshDisplay)
    End Sub

#End Region

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' Base OnLoad raises Load, so TAFImport_Load has run before the styles are applied.
        MyBase.OnLoad(e)
        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(grdBusinesses)
        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(grdNominalCodeSetup)
        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(grdPeople)
        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(grdTAF)
    End Sub

    Private Sub grdNominalCodeSetup_Error(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ErrorEventArgs) Handles grdNominalCodeSetup.Error
        ' Only a beep is sounded; the event arguments are left as the grid raised them.
        Beep()

    End Sub

#Region " Structures "

    ''' <summary>
    ''' Holds the three values of one mapping row: TAF code, nominal code and its description.
    ''' </summary>
    Public Structure NominalMappingStruct
        Dim TAFCode As String
        Dim NominalCode As String
        Dim NominalCodeDesc As String
    End Structure

#End Region

End Class
