' Builds an aged-balance listing of contacts from invoice, receipt and remittance tables read over
' OleDb. Populate runs two queries, one for live invoices joined to their receipts or remittances
' and one for migrated invoices carrying a paid total. It feeds each row to AddInvoice, which
' finds or creates the AgedContact and its AgedInvoice and subtracts the row's payment from that
' invoice's Balance. Each invoice is bucketed once by GetMonth against RunDate, so RunDate must be
' set before Populate runs. AgedContact then sums invoice balances per bucket on demand, and the
' collection exposes its contacts as XML or as a DataTable that drops near-zero balances.
Imports System.Text
''' <summary>
''' One customer or supplier with its aged invoices. Every balance property is recomputed from
''' Invoices on each read rather than stored, so it reflects later changes to invoice balances. The
''' class is Serializable, as are the invoice types it holds.
''' </summary>
<Serializable()> _
Public Class AgedContact
    Private mId As Integer
    Private mCode, mName, mCategoryOne, mCategoryTwo As String
    Private mContactType As AgedContactType
    ''' <summary>
    ''' Created together with the contact and exposed read-only, so callers add invoices to this
    ''' collection rather than replacing it.
    ''' </summary>
    Private mInvoices As New AgedInvoiceCollection

    Public Property Id() As Integer
        Get
            Return mId
        End Get
        Set(ByVal Value As Integer)
            mId = Value
        End Set
    End Property

    Public Property Code() As String
        Get
            Return mCode
        End Get
        Set(ByVal Value As String)
            mCode = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            mName = Value
        End Set
    End Property

    Public Property CategoryOne() As String
        Get
            Return mCategoryOne
        End Get
        Set(ByVal Value As String)
            mCategoryOne = Value
        End Set
    End Property

    Public Property CategoryTwo() As String
        Get
            Return mCategoryTwo
        End Get
        Set(ByVal Value As String)
            mCategoryTwo = Value
        End Set
    End Property

    Public Property ContactType() As AgedContactType
        Get
            Return mContactType
        End Get
        Set(ByVal Value As AgedContactType)
            mContactType = Value
        End Set
    End Property

    Public ReadOnly Property Invoices() As AgedInvoiceCollection
        Get
            Return mInvoices
        End Get
    End Property

    ''' <summary>
    ''' Sums every invoice's remaining Balance regardless of bucket or status; with no invoices it
    ''' returns 0.
    ''' </summary>
    Public ReadOnly Property Current() As Double
        Get
            Dim bal As Double
            Dim invoice As AgedInvoice

            For Each invoice In Invoices
                bal += invoice.Balance
            Next

            Return bal
        End Get
    End Property

    ''' <summary>
    ''' Each bucket property filters Invoices by the AgedMonth stored on the invoice. AddInvoice
    ''' always stores one of these four values, so for invoices it creates the four bucket sums add
    ''' up to Current.
    ''' </summary>
    Public ReadOnly Property ThisMonth() As Double
        Get
            Return GetMonthBalance(AgedMonth.ThisMonth)
        End Get
    End Property

    Public ReadOnly Property MonthOne() As Double
        Get
            Return GetMonthBalance(AgedMonth.MonthOne)
        End Get
    End Property

    Public ReadOnly Property MonthTwo() As Double
        Get
            Return GetMonthBalance(AgedMonth.MonthTwo)
        End Get
    End Property

    Public ReadOnly Property MonthThreePlus() As Double
        Get
            Return GetMonthBalance(AgedMonth.MonthThreePlus)
        End Get
    End Property

    Public ReadOnly Property Unallocated() As Double
        Get
            Return GetUnallocatedBalance()
        End Get
    End Property

    ''' <summary>
    ''' Builds one &lt;AgedContact&gt; fragment. Text fields go through SecurityElement.Escape, so
    ''' characters such as &lt; and &amp; become entities, while the numbers use Double.ToString
    ''' under the current culture. Unallocated is not written here; only the collection's DataTable
    ''' carries it.
    ''' </summary>
    Public ReadOnly Property GetXml() As String
        Get
            Dim ContactXml As New StringBuilder("<AgedContact>")
            ContactXml.Append("<Id>" & CStr(Id) & "</Id>")
            ContactXml.Append("<Code>" & System.Security.SecurityElement.Escape(Code) & "</Code>")
            ContactXml.Append("<Name>" & System.Security.SecurityElement.Escape(Name) & "</Name>")
            ContactXml.Append("<ContactType>" & ContactType.ToString & "</ContactType>")

            ContactXml.Append("<CurrentBalance>" & Current.ToString & "</CurrentBalance>")
            ContactXml.Append("<ThisMonth>" & ThisMonth.ToString & "</ThisMonth>")
            ContactXml.Append("<MonthOne>" & MonthOne.ToString & "</MonthOne>")
            ContactXml.Append("<MonthTwo>" & MonthTwo.ToString & "</MonthTwo>")
            ContactXml.Append("<MonthThreePlus>" & MonthThreePlus.ToString & "</MonthThreePlus>")

            ContactXml.Append("<Cat1>" & System.Security.SecurityElement.Escape(CategoryOne) & "</Cat1>")
            ContactXml.Append("<Cat2>" & System.Security.SecurityElement.Escape(CategoryTwo) & "</Cat2>")
            ContactXml.Append("</AgedContact>")
            Return ContactXml.ToString
        End Get
    End Property

    ''' <summary>
    ''' Linear scan over Invoices; an empty collection, or a bucket with no invoices, gives 0.
    ''' </summary>
    Private Function GetMonthBalance(ByVal month As AgedMonth) As Double
        Dim bal As Double
        Dim invoice As AgedInvoice

        For Each invoice In Invoices
            If invoice.Month = month Then bal += invoice.Balance
        Next

        Return bal
    End Function

    ''' <summary>
    ''' Adds the negated Balance of each invoice whose Status passes
    ''' Functions.Functions.isInvoiceUnallocated, so an invoice left at -25 adds +25; every other
    ''' invoice contributes nothing.
    ''' </summary>
    Private Function GetUnallocatedBalance() As Double
        Dim bal As Double
        Dim invoice As AgedInvoice

        For Each invoice In Invoices
            If Functions.Functions.isInvoiceUnallocated(invoice.Status) Then
                bal += -invoice.Balance
            End If
        Next

        Return bal
    End Function

End Class

''' <summary>
''' Typed list of AgedContact, filled either by hand through Add and Insert or from the database
''' through Populate. Populate clears the list first, so calling it again replaces the contents
''' rather than appending to them.
''' </summary>
<Serializable()> _
Public Class AgedContactCollection
    Inherits CollectionBase

    ''' <summary>
    ''' Defaults to the moment the collection is created. The parameterless constructor keeps this
    ''' value unless RunDate is set before Populate is called.
    ''' </summary>
    Private mRunDate As Date = Date.Now

    ''' <summary>
    ''' Wraps every contact's fragment, including contacts with a zero balance, under an XML
    ''' declaration and an &lt;AgedContacts&gt; root element.
    ''' </summary>
    Public ReadOnly Property GetXml() As String
        Get
            Dim xml As New StringBuilder("<?xml version=""1.0"" encoding=""utf-8""?>")
            xml.Append("<AgedContacts>")
            Dim contact As AgedContact

            For Each contact In List
                xml.Append(contact.GetXml)
            Next

            xml.Append("</AgedContacts>")
            Return xml.ToString
        End Get
    End Property

    ''' <summary>
    ''' The column order here must match the values array indexes below, because Rows.Add with an
    ''' object array assigns the values by position.
    ''' </summary>
    Public ReadOnly Property GetDataTable() As DataTable
        Get
            Dim dt As New Data.DataTable("AgedContactes")
            dt.Columns.Add("ContactType", GetType(String))
            dt.Columns.Add("ContactID", GetType(Integer))
            dt.Columns.Add("Name", GetType(String))
            dt.Columns.Add("Code", GetType(String))

            dt.Columns.Add("Current", GetType(Double))
            dt.Columns.Add("ThisMonth", GetType(Double))
            dt.Columns.Add("MonthOne", GetType(Double))
            dt.Columns.Add("MonthTwo", GetType(Double))
            dt.Columns.Add("MonthThreePlus", GetType(Double))
            dt.Columns.Add("Unallocated", GetType(Double))
            dt.Columns.Add("Cat1", GetType(String))
            dt.Columns.Add("Cat2", GetType(String))

            Dim contact As AgedContact
            Dim values() As Object
            For Each contact In List
                ' ReDim with bound 11 gives 12 slots, indexes 0 to 11, one for each column added
                ' above.
                ReDim values(11)
                values(0) = contact.ContactType.ToString
                values(1) = contact.Id
                values(2) = contact.Name
                values(3) = contact.Code
                values(4) = contact.Current
                values(5) = contact.ThisMonth
                values(6) = contact.MonthOne
                values(7) = contact.MonthTwo
                values(8) = contact.MonthThreePlus
                values(9) = contact.Unallocated
                values(10) = contact.CategoryOne
                values(11) = contact.CategoryTwo

                ' Add only those aged contacts with balance <> 0
                If Math.Round(contact.Current, 2) <> 0.0 Then
                    ' Current is rounded to two places before the test, so a contact whose
                    ' balances net to 0.004 is dropped while one at -0.01 is kept.
                    dt.Rows.Add(values)
                End If
            Next

            Return dt
        End Get
    End Property

#Region " Enumerations "
    ''' <summary>
    ''' Ordinal positions of the 13 columns that every query in Populate selects, in SELECT order.
    ''' The values(12) arrays in Populate hold exactly these 13 slots, so adding, removing or
    ''' reordering a query column means changing this enum to match.
    ''' </summary>
    Private Enum InvoiceRow
        ContactId
        Code
        Name
        InvoiceId
        InvoiceDate
        InvoiceAmount
        Status
        ReceiptId
        ReceiptDate
        ReceiptAmount
        ContactType
        CategoryOne
        CategoryTwo
    End Enum
#End Region

#Region " Constructors "
    ''' <summary>
    ''' Empty collection; RunDate stays at the creation time until it is set.
    ''' </summary>
    Public Sub New()
        MyBase.new()
    End Sub

    ''' <summary>
    ''' RunDate is assigned before Populate because Populate's date filters and GetMonth both read
    ''' it. Swapping the two lines would age the invoices against the creation time instead.
    ''' </summary>
    Public Sub New(ByVal runDate As DateTime, ByVal connectionString As String)
        MyBase.new()
        Me.RunDate = runDate
        Populate(connectionString)
    End Sub

    ''' <summary>
    ''' Same as the previous constructor, but Populate keeps only rows of the given contact type.
    ''' </summary>
    Public Sub New(ByVal runDate As Date, ByVal connectionString As String, ByVal contactType As AgedContactType)
        MyBase.new()
        Me.RunDate = runDate
        Populate(connectionString, contactType)
    End Sub
#End Region

    Public Property RunDate() As Date
        Get
            Return mRunDate
        End Get
        Set(ByVal Value As Date)
            mRunDate = Value
        End Set
    End Property

    ''' <summary>
    ''' The index must lie between 0 and Count-1; outside that range CollectionBase raises
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Default Public Property Item(ByVal index As Integer) As AgedContact
        Get
            Return CType(List.Item(index), AgedContact)
        End Get
        Set(ByVal Value As AgedContact)
            List.Item(index) = Value
        End Set
    End Property

    Public Function Add(ByVal contact As AgedContact) As Integer
        Return List.Add(contact)
    End Function

    Public Function Contains(ByVal contact As AgedContact) As Boolean
        Return List.Contains(contact)
    End Function

    Public Sub CopyTo(ByVal array As Array, ByVal index As Integer)
        List.CopyTo(array, index)
    End Sub

    ''' <summary>
    ''' Linear search by Id that returns the first match, or Nothing. AddInvoice relies on the
    ''' Nothing result to decide when to create a contact, and each call costs a full pass over the
    ''' list.
    ''' </summary>
    Public Function GetContact(ByVal id As Integer) As AgedContact
        Dim contact As AgedContact

        For Each contact In List
            If contact.Id = id Then
                Return contact
            End If
        Next

        Return Nothing
    End Function

    Public Function IndexOf(ByVal contact As AgedContact) As Integer
        Return List.IndexOf(contact)
    End Function

    Public Sub Insert(ByVal index As Integer, ByVal contact As AgedContact)
        List.Insert(index, contact)
    End Sub

    ''' <summary>
    ''' Loads debtors and creditors together.
    ''' </summary>
    Public Sub Populate(ByVal connectionString As String)
        Populate(connectionString, AgedContactType.Both)
    End Sub
    Public Sub Populate(ByVal connectionString As String, ByVal contactType As AgedContactType)
        List.Clear()

        ' Live invoices only, where MigrationID is null. The first half pairs sales invoices of
        ' contacts with Customer = -1 with their receipts; the second pairs purchase invoices of
        ' contacts with Supplier = -1 with their remittances, aliased to the same column names.
        ' The left joins give one row per payment, or one row with null payment columns for an
        ' unpaid invoice. GROUP BY and UNION collapse exact duplicate rows.
        Dim sqlText As String = "SELECT tblContact.ContactID, tblContact.Code, tblContact.Name, tblInvoice.InvoiceID, tblInvoice.TransDate AS InvoiceDate, tblInvoice.BaseTotalGross AS InvoiceAmount," & _
                                    "tblInvoice.Status, tblReceipts.ReceiptID, tblReceipts.TransDate AS ReceiptDate, " & _
                                    " (tblReceipts.BaseValue + tblReceipts.BaseDiscount) AS ReceiptAmount, IIf(tblInvoice!SalesTrans>0,'Debtor','Creditor') AS ContactType, tblBusinessRules.Cat1, tblBusinessRules.Cat2" & _
                                " FROM ((tblContact RIGHT JOIN tblInvoice ON tblContact.ContactID = tblInvoice.ContactID) LEFT JOIN tblReceipts ON tblInvoice.InvoiceID = tblReceipts.InvoiceID)" & _
                                " LEFT JOIN tblBusinessRules ON tblContact.ContactID = tblBusinessRules.ContactID" & _
                                " WHERE (tblBusinessRules.Customer = -1) AND (tblInvoice.SalesTrans>0) AND (tblInvoice.MigrationID is null) GROUP BY tblContact.ContactID, tblContact.Code, tblContact.Name, tblInvoice.InvoiceID, tblInvoice.TransDate, tblInvoice.BaseTotalGross,tblInvoice.Status, tblReceipts.ReceiptID, tblReceipts.TransDate, tblReceipts.BaseValue,tblReceipts.BaseDiscount, IIf(tblInvoice!SalesTrans>0,'Debtor','Creditor'), tblBusinessRules.Cat1, tblBusinessRules.Cat2" & _
                                " UNION " & _
                                "SELECT tblContact.ContactID, tblContact.Code, tblContact.Name, tblInvoice.InvoiceID, tblInvoice.TransDate AS InvoiceDate, tblInvoice.BaseTotalGross AS InvoiceAmount," & _
                                        "tblInvoice.Status, tblRemittance.RemittanceID AS ReceiptID, tblRemittance.TransDate AS ReceiptDate, " & _
                                        " (tblRemittance.BaseValue + tblRemittance.DiscountValue) AS ReceiptAmount, IIf(tblInvoice!SalesTrans>0,'Debtor','Creditor') AS ContactType, tblBusinessRules.Cat1, tblBusinessRules.Cat2" & _
                                " FROM ((tblContact RIGHT JOIN tblInvoice ON tblContact.ContactID = tblInvoice.ContactID) LEFT JOIN tblRemittance ON tblInvoice.InvoiceID = tblRemittance.InvoiceID)" & _
                                " LEFT JOIN tblBusinessRules ON tblContact.ContactID = tblBusinessRules.ContactID" & _
                                " WHERE (tblBusinessRules.Supplier = -1) AND (tblInvoice.PurchTrans>0) AND (tblInvoice.MigrationID is null) " & _
                                " GROUP BY tblContact.ContactID, tblContact.Code, tblContact.Name, tblInvoice.InvoiceID, tblInvoice.TransDate, tblInvoice.BaseTotalGross, tblInvoice.Status, tblRemittance.RemittanceID, tblRemittance.TransDate, tblRemittance.BaseValue, tblRemittance.DiscountValue, IIf(tblInvoice!SalesTrans>0,'Debtor','Creditor'), tblBusinessRules.Cat1, tblBusinessRules.Cat2 "

        ' The connection is opened before the Try. Once it is open, the Finally closes it even if
        ' a read or a conversion throws.
        Dim command As New Data.OleDb.OleDbCommand(sqlText, New Data.OleDb.OleDbConnection(connectionString))
        command.CommandType = CommandType.Text
        command.Connection.Open()
        Try

        Dim reader As Data.OleDb.OleDbDataReader = command.ExecuteReader

        If reader.HasRows = True Then
            While reader.Read
                ' values(12) holds the 13 InvoiceRow columns; GetValues fills them by position.
                Dim values(12) As Object
                reader.GetValues(values)
                ' Only include invoices that have an InvoiceDate before the RunDate
                If CDate(values(InvoiceRow.InvoiceDate)) <= RunDate Then
                    ' The preceding test keeps invoices dated on or before RunDate, the run date
                    ' itself included, and a null InvoiceDate makes CDate throw. Rows for later
                    ' invoices are skipped entirely, together with any payment on them. Debtor and
                    ' Creditor filtering compares the ContactType text computed in the SQL.
                    If contactType = AgedContactType.Both Then
                        AddInvoice(values)
                    ElseIf contactType = AgedContactType.Debtor And values(InvoiceRow.ContactType) = "Debtor" Then
                        AddInvoice(values)
                    ElseIf contactType = AgedContactType.Creditor And values(InvoiceRow.ContactType) = "Creditor" Then
                        AddInvoice(values)
                    End If
                End If
            End While
        End If

        ' An OleDb connection allows only one open reader, so this one is closed before the
        ' command runs its second query.
        reader.Close()

        ' Get All Migrated Invoices
        command.CommandText = "SELECT tblContact.ContactID, tblContact.Code, tblContact.Name, tblInvoice.InvoiceID, tblInvoice.TransDate AS InvoiceDate, tblInvoice.BaseTotalGross AS InvoiceAmount, " & _
                                     "tblInvoice.Status, 0 AS ReceiptID, null AS ReceiptDate, tblInvoice.BasePaid AS ReceiptAmount, IIf(tblInvoice!SalesTrans>0,'Debtor','Creditor') AS ContactType, tblBusinessRules.Cat1, tblBusinessRules.Cat2" & _
                              " FROM (tblContact RIGHT JOIN tblInvoice ON tblContact.ContactID=tblInvoice.ContactID) LEFT JOIN tblBusinessRules ON tblContact.ContactID=tblBusinessRules.ContactID" & _
                              " WHERE (tblBusinessRules.Customer=-1) And (tblInvoice.SalesTrans>0) And (tblInvoice.MigrationID Is Not Null)" & _
                                  " GROUP BY tblContact.ContactID, tblContact.Code, tblContact.Name, tblInvoice.InvoiceID, tblInvoice.TransDate, tblInvoice.BaseTotalGross, tblInvoice.BasePaid, tblInvoice.Status, IIf(tblInvoice!SalesTrans>0,'Debtor','Creditor'), tblBusinessRules.Cat1, tblBusinessRules.Cat2" & _
                                  " UNION " & _
                                  "SELECT tblContact.ContactID, tblContact.Code, tblContact.Name, tblInvoice.InvoiceID, tblInvoice.TransDate AS InvoiceDate, tblInvoice.BaseTotalGross AS InvoiceAmount, " & _
                                     "tblInvoice.Status, 0 AS ReceiptID, null AS ReceiptDate, tblInvoice.BasePaid AS ReceiptAmount, IIf(tblInvoice!SalesTrans>0,'Debtor','Creditor') AS ContactType, tblBusinessRules.Cat1, tblBusinessRules.Cat2" & _
                              " FROM (tblContact RIGHT JOIN tblInvoice ON tblContact.ContactID=tblInvoice.ContactID) LEFT JOIN tblBusinessRules ON tblContact.ContactID=tblBusinessRules.ContactID" & _
                              " WHERE (tblBusinessRules.Supplier=-1) And (tblInvoice.PurchTrans>0) And (tblInvoice.MigrationID Is Not Null)" & _
                                  " GROUP BY tblContact.ContactID, tblContact.Code, tblContact.Name, tblInvoice.InvoiceID, tblInvoice.TransDate, tblInvoice.BaseTotalGross, tblInvoice.BasePaid, tblInvoice.Status, IIf(tblInvoice!SalesTrans>0,'Debtor','Creditor'), tblBusinessRules.Cat1, tblBusinessRules.Cat2"
        ' Migrated invoices have no payment rows. BasePaid comes back as ReceiptAmount with a null
        ' ReceiptDate, and AddInvoice subtracts it with no run-date check. Rows from this query
        ' are filtered by contact type as above. Closing this reader also closes the connection.
        reader = command.ExecuteReader(CommandBehavior.CloseConnection)

        If reader.HasRows = True Then
            While reader.Read
                Dim values(12) As Object
                reader.GetValues(values)

                ' Only include invoices that have an InvoiceDate before the RunDate
                If CDate(values(InvoiceRow.InvoiceDate)) <= RunDate Then
                    ' Matches the three-way test in the first loop by comparing the ContactType
                    ' column with the enum's name. It relies on AgedContactType having members
                    ' named Debtor and Creditor, which Enum.Parse in AddInvoice also needs.
                    If contactType = AgedContactType.Both OrElse values(InvoiceRow.ContactType).ToString = contactType.ToString Then
                        AddInvoice(values)
                    End If
                End If
            End While
        End If

        reader.Close()

        Finally
            ' Runs even if a query or conversion throws. Closing a connection already closed by
            ' CloseConnection does nothing.
            command.Connection.Close()
        End Try
    End Sub

    Public Sub Remove(ByVal contact As AgedContact)
        List.Remove(contact)
    End Sub

    ''' <summary>
    ''' Looks up an invoice by Id within one contact only, so the same InvoiceID under two contacts
    ''' yields two separate invoices.
    ''' </summary>
    Private Function GetInvoice(ByVal contact As AgedContact, ByVal id As Integer) As AgedInvoice
        Dim invoice As AgedInvoice

        For Each invoice In contact.Invoices
            If invoice.Id = id Then
                Return invoice
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Consumes one query row: it finds or creates the contact, finds or creates the invoice, then
    ''' applies the row's payment. Contact fields, ContactType included, come from the first row
    ''' seen for that ContactID. Because lookup is by Id alone, a ContactID appearing as both Debtor
    ''' and Creditor under Both ends up as one contact holding both kinds of invoice.
    ''' </summary>
    Private Sub AddInvoice(ByVal values() As Object)
        Dim contact As AgedContact = GetContact(values(InvoiceRow.ContactId))
        Dim invoice As AgedInvoice
        If contact Is Nothing Then
            contact = New AgedContact
            contact.Id = values(InvoiceRow.ContactId)
            contact.Name = values(InvoiceRow.Name).ToString
            contact.Code = values(InvoiceRow.Code).ToString
            contact.CategoryOne = values(InvoiceRow.CategoryOne).ToString
            contact.CategoryTwo = values(InvoiceRow.CategoryTwo).ToString
            ' Enum.Parse is case-sensitive and throws ArgumentException if the text names no
            ' AgedContactType member.
            contact.ContactType = [Enum].Parse( _
                        GetType(AgedContactType), _
                        values(InvoiceRow.ContactType).ToString)

            Add(contact)
        End If

        invoice = GetInvoice(contact, values(InvoiceRow.InvoiceId))
        ' A new invoice starts with Balance equal to its gross amount and is aged once from its
        ' own date; later rows for the same invoice only lower Balance.
        If invoice Is Nothing Then
            invoice = New AgedInvoice
            invoice.Id = values(InvoiceRow.InvoiceId)
            invoice.Date = CDate(values(InvoiceRow.InvoiceDate))
            invoice.Amount = values(InvoiceRow.InvoiceAmount)
            invoice.Balance = invoice.Amount
            invoice.Month = GetMonth(invoice.Date)
            invoice.Status = CType(values(InvoiceRow.Status), Integer)


            contact.Invoices.Add(invoice)
        End If

        ' Add receipt amount to current ledger amount for invoice
        If values(InvoiceRow.ReceiptDate) IsNot DBNull.Value Then
            ' Dated payments count only when ReceiptId is numeric and the date is on or before
            ' RunDate. For an invoice of 100 with a receipt of 30 dated before RunDate and one of
            ' 20 dated after it, the two rows leave Balance at 70.
            If IsNumeric(values(InvoiceRow.ReceiptId)) AndAlso CDate(values(InvoiceRow.ReceiptDate)) <= RunDate Then
                invoice.Balance -= CDbl(values(InvoiceRow.ReceiptAmount))
            End If
        Else
            ' A live unpaid invoice also reaches this branch, but with a null amount, so it keeps
            ' its full balance.
            If values(InvoiceRow.ReceiptAmount) IsNot DBNull.Value Then
                invoice.Balance -= CDbl(values(InvoiceRow.ReceiptAmount))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Buckets are calendar months counted back from the first day of the month after RunDate, with
    ''' the time of day dropped. For a run date on the 15th of month 6 the anchor is the 1st of
    ''' month 7. Dates before the 1st of month 4 are MonthThreePlus, month 4 is MonthTwo, month 5 is
    ''' MonthOne, and month 6 or later is ThisMonth.
    ''' </summary>
    Private Function GetMonth(ByVal value As Date) As AgedMonth
        With RunDate.AddDays(1 - RunDate.Day).AddMonths(1).Date        'First day of next month
            If value < .AddMonths(-3) Then
                Return AgedMonth.MonthThreePlus
            ElseIf value < .AddMonths(-2) Then
                Return AgedMonth.MonthTwo
            ElseIf value < .AddMonths(-1) Then
                Return AgedMonth.MonthOne
            Else
                Return AgedMonth.ThisMonth
            End If
        End With
    End Function

End Class

''' <summary>
''' One invoice as aged by AgedContactCollection. Amount is the gross total, Balance starts equal to
''' Amount and is reduced by payments, and Month is fixed when the invoice is created; nothing here
''' recomputes Month if Date changes.
''' </summary>
<Serializable()> _
Public Class AgedInvoice
    Private mId As Integer
    Private mDate As Date
    Private mAmount, mBalance As Double
    Private mStatus As Integer
    Private mMonth As AgedMonth

    Public Property Id() As Integer
        Get
            Return mId
        End Get
        Set(ByVal Value As Integer)
            mId = Value
        End Set
    End Property

    ''' <summary>
    ''' Bracketed because Date is a Visual Basic keyword.
    ''' </summary>
    Public Property [Date]() As Date
        Get
            Return mDate
        End Get
        Set(ByVal Value As Date)
            mDate = Value
        End Set
    End Property

    Public Property Amount() As Double
        Get
            Return mAmount
        End Get
        Set(ByVal Value As Double)
            mAmount = Value
        End Set
    End Property

    Public Property Balance() As Double
        Get
            Return mBalance
        End Get
        Set(ByVal Value As Double)
            mBalance = Value
        End Set
    End Property

    Public Property Status() As Integer
        Get
            Return mStatus
        End Get
        Set(ByVal Value As Integer)
            mStatus = Value
        End Set
    End Property

    Public Property Month() As AgedMonth
        Get
            Return mMonth
        End Get
        Set(ByVal Value As AgedMonth)
            mMonth = Value
        End Set
    End Property

End Class

''' <summary>
''' Typed wrapper over CollectionBase; every member forwards to the inner List, so the index rules
''' are those of CollectionBase.
''' </summary>
<Serializable()> _
Public Class AgedInvoiceCollection
    Inherits CollectionBase

    Public Sub New()
        MyBase.New()
    End Sub

    Default Public Property Item(ByVal index As Integer) As AgedInvoice
        Get
            Return CType(List.Item(index), AgedInvoice)
        End Get
        Set(ByVal Value As AgedInvoice)
            List.Item(index) = Value
        End Set
    End Property

    Public Function Add(ByVal invoice As AgedInvoice) As Integer
        Return List.Add(invoice)
    End Function

    Public Function Contains(ByVal invoice As AgedInvoice) As Boolean
        Return List.Contains(invoice)
    End Function

    Public Sub CopyTo(ByVal array As Array, ByVal index As Integer)
        List.CopyTo(array, index)
    End Sub

    Public Function IndexOf(ByVal invoice As AgedInvoice) As Integer
        Return List.IndexOf(invoice)
    End Function

    Public Sub Insert(ByVal index As Integer, ByVal invoice As AgedInvoice)
        List.Insert(index, invoice)
    End Sub

    Public Sub Remove(ByVal invoice As AgedInvoice)
        List.Remove(invoice)
    End Sub

End Class
