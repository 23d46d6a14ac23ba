' Collects the helpers the financials application shares: probing OLE DB database files to tell
' one table layout from another, reading summary counts and balances, checking key presses, VAT
' numbers and other text against patterns, turning enum codes into display text and ledger
' letters, deriving folders from connection strings and stored preferences, and reading or writing
' licence markers in the config store. Most methods keep no state. The instance state that matters
' is limited to three fields. oleDBConn is replaced by locExecuteOLEReader on every call and
' closed afterwards by VerifyOldDatabase. tWorker is created on demand by ConfigureTimer and
' discarded by StopTimer, and m_oForms is set by checkIfActive. The key-press validators return
' True for a character to reject and fall through to False for allowed ones, while lookup methods
' give Nothing or an empty string for codes they do not list.
Option Explicit On
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports BRAROZO.SME.Common
Imports BRAROZO.SME.Financials.Win.WinManager

Public Class Functions
    ''' <summary>
    ''' Results of PasswordsMatch; CONFIRM_EMPTY is returned whenever the stored password is empty,
    ''' whatever was entered.
    ''' </summary>
    Public Enum PwdContstant
        DONT_MATCH = 0
        MATCH = 1
        CONFIRM_EMPTY = 2
    End Enum

    ''' <summary>
    ''' Selects which remembered folder GetDefaultPath reads and which fallback folder it builds.
    ''' </summary>
    Public Enum DefaultFilePaths
        COMPANY_CREATION
        COMPANY_BACKUP
    End Enum

    ''' <summary>
    ''' Verdicts of VerifyOldDatabase; FurtherChecksRequired is only an intermediate state there and
    ''' is always replaced before the function returns.
    ''' </summary>
    Public Enum DatabaseType
        OldDatabase
        NewDatabase
        InvalidFile
        FurtherChecksRequired
    End Enum

    Public Delegate Sub PerformSingleClickEventHandler()
    ''' <summary>
    ''' Shown by ValidatePostingDate when a date is 365 or more days ahead; a Yes answer lets the
    ''' posting go through.
    ''' </summary>
    Private Shared ReadOnly VALIDATE_POSTING_DATE_MESSAGE As String = "You have entered the posting date which is one or more years in future." _
         & vbNewLine _
         & "Do you wish to continue?"
    Public Event PerformSingleClick As PerformSingleClickEventHandler

    Private WithEvents m_Timer As New Timers.Timer
    ''' <summary>
    ''' Window manager last used by checkIfActive; it is overwritten on every call to that method.
    ''' </summary>
    Private m_oForms As finWindowsManager

    Private m_CompanyName As String
    Private m_FileName As String

    ''' <summary>
    ''' Connection most recently built by locExecuteOLEReader; VerifyOldDatabase relies on it to
    ''' close whichever connection the latest query opened.
    ''' </summary>
    Private oleDBConn As OleDb.OleDbConnection

    Private m_indivTimerInterval As Integer
    Private m_CallingControl As System.Windows.Forms.Control

    ''' <summary>
    ''' Worker driven by ConfigureTimer; StopTimer sets it to Nothing and the next ConfigureTimer
    ''' builds a fresh one.
    ''' </summary>
    Private tWorker As New TimerThread
    Private m_TimeStopped As Date

    Property CompanyName() As String
        Get
            Return m_CompanyName
        End Get
        Set(ByVal Value As String)
            m_CompanyName = Value
        End Set
    End Property

    Property FileName() As String
        Get
            Return m_FileName
        End Get
        Set(ByVal Value As String)
            m_FileName = Value
        End Set
    End Property

    ''' <summary>
    ''' Runs two probe queries against the file behind sdbConnect and classifies it by which tables
    ''' return rows. Rows in Company alone give OldDatabase, rows in tblContact give NewDatabase
    ''' regardless of Company, and an unreadable or empty tblContact gives InvalidFile unless
    ''' Company had rows and tblContact could not be queried at all.
    ''' </summary>
    Public Function VerifyOldDatabase(ByVal sdbConnect As String) As DatabaseType
        Dim objOLDCMD As New OleDb.OleDbCommand
        Dim objOLDReader As OleDb.OleDbDataReader
        Dim fileType As DatabaseType

        With objOLDCMD

            .CommandType = CommandType.Text
            .CommandText = SetupQueryForOldDB()

            objOLDReader = locExecuteOLEReader(sdbConnect, objOLDCMD)
        End With

        If objOLDReader IsNot Nothing Then

            ' Rows in Company mark the old layout; an empty table is treated like a missing one
            ' and left for the second probe to decide.
            If objOLDReader.HasRows = True Then
                fileType = DatabaseType.OldDatabase
            Else
                fileType = DatabaseType.FurtherChecksRequired
            End If
        Else
            'could not open the database ( - may not exist).
            fileType = DatabaseType.FurtherChecksRequired
        End If

        ' This Close has to come before the second probe: that call overwrites oleDBConn, so it is
        ' the only chance to close the first probe's connection, and the first reader's connection
        ' goes with it.
        oleDBConn.Close()

        ' After the first probe fileType can only be OldDatabase or FurtherChecksRequired, so the
        ' second probe runs every time.
        If fileType = DatabaseType.OldDatabase Or fileType = DatabaseType.FurtherChecksRequired Then
            Dim objNewCMD As New OleDb.OleDbCommand
            Dim objNewReader As OleDb.OleDbDataReader


            With objNewCMD

                .CommandType = CommandType.Text
                .CommandText = SetupQueryForNewDB()

                objNewReader = locExecuteOLEReader(sdbConnect, objNewCMD)
            End With

            If objNewReader IsNot Nothing Then

                ' A populated tblContact wins even over an earlier OldDatabase verdict; an empty
                ' one makes the file InvalidFile even if Company had rows.
                If objNewReader.HasRows = True Then
                    fileType = DatabaseType.NewDatabase
                Else
                    fileType = DatabaseType.InvalidFile
                End If
            Else
                ' If tblContact could not be queried an old-format file keeps its verdict and
                ' anything else is invalid: Company with rows and tblContact missing gives
                ' OldDatabase, neither table readable gives InvalidFile.
                If fileType <> DatabaseType.OldDatabase Then
                    fileType = DatabaseType.InvalidFile
                End If
            End If

            ' Closing the reader also closes oleDBConn because it was opened with
            ' CommandBehavior.CloseConnection; the Close below covers the case where no reader
            ' came back.
            If objNewReader IsNot Nothing Then
                If objNewReader.IsClosed = False Then
                    objNewReader.Close()
                End If
            End If

        End If

        oleDBConn.Close()

        Return fileType
    End Function

    ''' <summary>
    ''' First probe used by VerifyOldDatabase; only whether rows come back matters, not their
    ''' contents.
    ''' </summary>
    Private Function SetupQueryForOldDB() As String
        Return "SELECT * FROM Company;"
    End Function

    ''' <summary>
    ''' Second probe; rows in tblContact are what VerifyOldDatabase treats as the new layout.
    ''' </summary>
    Private Function SetupQueryForNewDB() As String
        Return "SELECT * FROM tblContact;"
    End Function

    ''' <summary>
    ''' Fills six ByRef totals from one query and returns True only when the row was read and every
    ''' value converted. Each branch of the inner UNION yields one row with a single non-zero
    ''' column, and the outer Sum over the derived table collapses them into one row, so 12
    ''' customers and 3 suppliers arrive as CustomerCount 12 and SupplierCount 3 together. Customers
    ''' and suppliers are counted through tblBusinessRules flags equal to -1, excluding contacts
    ''' whose Deleted is -1; stock value is SalePrice times CurrentLevel summed over bin rows.
    ''' </summary>
    Public Shared Function GetDatabaseStats(ByVal connectionString As String, ByRef CustomerCount As Integer, ByRef SupplierCount As Integer, ByRef StockCount As Integer, _
                                    ByRef CustomerBal As Double, ByRef SupplierBal As Double, ByRef StockVal As Double) As Boolean

        Dim statsCmd As OleDb.OleDbCommand = New OleDb.OleDbCommand("SELECT Sum(Customer_Count) AS CustomerCount, Sum(Supplier_Count) AS SupplierCount, Sum(Stock_Count) AS StockCount, " & _
                                                                          "Sum(Customer_Bal) AS CustomerBal, Sum(Supplier_Bal) AS SupplierBal, Sum(Stock_Val) AS StockVal " & _
                                                                          "FROM [SELECT Count(tblContact.ContactID) AS Customer_Count, 0 AS Supplier_Count, " & _
                                                                          "0 AS Stock_Count, 0 AS Customer_Bal, 0 AS Supplier_Bal, 0 AS Stock_Val FROM tblContact INNER JOIN tblBusinessRules ON tblContact.ContactID=tblBusinessRules.ContactID " & _
                                                                          "WHERE(tblBusinessRules.Customer = -1 AND tblContact.Deleted <> -1) " & _
                                                                          "UNION SELECT 0 AS Customer_Count, Count(tblContact.ContactID) AS Supplier_Count, " & _
                                                                          "0 AS Stock_Count, 0 AS Customer_Bal, 0 AS SupplierBal, 0 AS Stock_Val FROM tblContact INNER JOIN tblBusinessRules ON tblContact.ContactID=tblBusinessRules.ContactID " & _
                                                                          "WHERE(tblBusinessRules.Supplier = -1 AND tblContact.Deleted <> -1) " & _
                                                                          "UNION SELECT 0 AS Customer_Count, 0 AS Supplier_Count, Count(StockID) AS Stock_Count, " & _
                                                                          "0 AS Customer_Bal, 0 AS SupplierBal, 0 AS Stock_Val  " & _
                                                                          "FROM(tblStock) " & _
                                                                          "UNION SELECT 0 AS Customer_Count, 0 AS Supplier_Count, 0 AS Stock_Count, " & _
                                                                          "Sum(tblBalances.BalNow) As Customer_Bal, 0 AS SupplierBal, 0 AS Stock_Val " & _
                                                                          "FROM tblBalances WHERE tblBalances.BalanceType = 'C' " & _
                                                                          "UNION SELECT 0 AS Customer_Count, 0 AS Supplier_Count, 0 AS Stock_Count, " & _
                                                                          "0 As Customer_Bal  , Sum(tblBalances.BalNow) As Supplier_Ball, 0 AS Stock_Val " & _
                                                                          "FROM tblBalances WHERE tblBalances.BalanceType = 'S' " & _
                                                                          "UNION SELECT 0 AS Customer_Count, 0 AS Supplier_Count, 0 AS Stock_Count, " & _
                                                                          "0 As Customer_Bal, 0 AS SupplierBal,Sum(tblStock.SalePrice * tblBinStock.CurrentLevel) " & _
                                                                          "FROM tblStock INNER JOIN tblBinStock ON tblStock.StockID = tblBinStock.StockID]. AS [%$##@_Alias]; ", _
                                                                          New OleDb.OleDbConnection(connectionString))
        Dim statsRdr As OleDb.OleDbDataReader
        Dim bResult As Boolean

        statsCmd.CommandType = CommandType.Text

        Try
            ' The command owns a connection built from connectionString; it is opened here and
            ' closed at Close_Connection on both the success and the exception path.
            statsCmd.Connection.Open()
            statsRdr = statsCmd.ExecuteReader

            If statsRdr IsNot Nothing Then
                ' An aggregate query without GROUP BY returns a single row, so one Read is enough.
                statsRdr.Read()
                ' Values are assigned in order, so if a later conversion throws, the earlier ByRef
                ' outputs already hold new values while the function still returns False.
                CustomerCount = CInt(statsRdr.Item("CustomerCount"))
                SupplierCount = CInt(statsRdr.Item("SupplierCount"))
                StockCount = CInt(statsRdr.Item("StockCount"))

                CustomerBal = CDbl(statsRdr.Item("CustomerBal"))
                SupplierBal = CDbl(statsRdr.Item("SupplierBal"))
                StockVal = CDbl(statsRdr.Item("StockVal"))

                statsRdr.Close()
                bResult = True
                GoTo Close_Connection
            End If


        Catch ex As Exception
            ' Any failure, whether opening, querying or converting, is only written to the console
            ' and bResult stays False.
            System.Console.WriteLine(ex.Message)
        End Try

' Both the GoTo after a successful read and the fall-through from the Catch arrive here, so the
' connection is closed on either outcome.
Close_Connection:
        ' Always make sure that the connection is closed
        If statsCmd.Connection.State = ConnectionState.Open Then
            statsCmd.Connection.Close()
        End If

        Return bResult
    End Function

    ''' <summary>
    ''' Opens a fresh connection into oleDBConn, binds it to the command and returns a reader that
    ''' closes that connection when it is closed, or Nothing on failure. Every pass of the loop
    ''' either returns or exits, so the command runs at most once. A failed Open returns Nothing; an
    ''' OleDbException from ExecuteReader closes the connection first, while other exception types
    ''' from ExecuteReader are not caught here. Callers must close the reader or oleDBConn, as
    ''' VerifyOldDatabase does.
    ''' </summary>
    Public Function locExecuteOLEReader(ByVal connectionString As String, ByVal oleDbCmd As OleDb.OleDbCommand) As OleDb.OleDbDataReader

        Dim tryI As Integer = 0
        Dim myDataReader As OleDb.OleDbDataReader

        ' The field is replaced on every call, so only the latest connection stays reachable
        ' through oleDBConn.
        oleDBConn = New OleDb.OleDbConnection(connectionString)

        Do While tryI < 1000

            tryI += 1
            oleDbCmd.Connection = oleDBConn

            Try
                oleDBConn.Open()
            Catch ex As Exception
                Console.WriteLine(ex.Message)
                Return Nothing
            End Try

            Try
                ' CloseConnection ties the connection's lifetime to the reader, so closing either
                ' one ends both.
                myDataReader = oleDbCmd.ExecuteReader(CommandBehavior.CloseConnection)
                locExecuteOLEReader = myDataReader
                Exit Do
            Catch ex As OleDb.OleDbException
                Console.WriteLine(ex.Message)
                oleDBConn.Close()
                Return Nothing
            End Try

        Loop

        Return myDataReader

    End Function

    ''' <summary>
    ''' Treats its argument as a file path rather than a full connection string: the last three
    ''' characters are swapped for "ldb" and that lock file is tested for existence, so
    ''' "C:\Data\Co.mdb" is checked as "C:\Data\Co.ldb". A string shorter than three characters
    ''' makes Substring throw.
    ''' </summary>
    Public Function dbLocked(ByVal connectionString As String) As Boolean
        Dim ldbLocation As String

        ldbLocation = connectionString.Substring(0, connectionString.Length - 3) & "ldb"

        If System.IO.File.Exists(ldbLocation) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Accepts either the exact stored text or the legacy encoding of the upper-cased entry, so a
    ''' value stored by ConvertToV1Password matches whatever case is typed. An empty or Nothing
    ''' stored value gives CONFIRM_EMPTY before any comparison, since VB string comparison treats
    ''' Nothing as an empty string.
    ''' </summary>
    Public Function PasswordsMatch(ByVal pwdEntered As String, ByVal pwdConfirmDB As String) As PwdContstant
        If pwdConfirmDB <> "" Then
            If pwdEntered = pwdConfirmDB Then
                Return PwdContstant.MATCH
            ElseIf (ConvertToV1Password(pwdEntered.ToUpper()) = pwdConfirmDB) Then
                Return PwdContstant.MATCH
            Else
                Return PwdContstant.DONT_MATCH
            End If
        Else
            Return PwdContstant.CONFIRM_EMPTY
        End If
    End Function
    ''' <summary>
    ''' Maps each character by its 1-based position i in a string of length len: j = 255 - code +
    ''' (3*len - (len - i)*(i + 2)). For "AB": i=1 gives 255-65+(6-3)=193 and i=2 gives
    ''' 255-66+(6-0)=195, so the result is Chr(193) &amp; Chr(195).
    ''' </summary>
    Private Function ConvertToV1Password(ByVal Password As String) As Object
        Dim i As Integer
        Dim j As Integer
        Dim n As Integer
        Dim strResult As String
        Dim intLen As Integer

        intLen = Len(Password)

        For i = 1 To intLen
            n = Asc(Mid(Password, i, 1))
            j = 255 - n + (intLen * 3 - (intLen - i) * (i + 2))
            strResult = strResult & Chr(j)
        Next

        Return strResult
    End Function

    ''' <summary>
    ''' A code not among the listed ChartType members returns Nothing; the result is typed Object
    ''' but holds a String.
    ''' </summary>
    Public Shared Function GetChartTypeDescription(ByVal nChartType As Integer) As Object
        Dim sChartType As Object
        Select Case CType(nChartType, ChartType)

            Case ChartType.BRAROZO_SOFTWARE
                sChartType = "BRAROZO Solution Original"
            Case ChartType.ACCOUNTS_PACK
                sChartType = "Standard Chart"
            Case ChartType.CONSTRUCTION
                sChartType = "Construction Business Chart"
            Case ChartType.RESTAURANT
                sChartType = "Pub & Restaurant Business Chart"
            Case ChartType.RETAIL
                sChartType = "Retail Chart"
            Case ChartType.SERVICES
                sChartType = "Service Chart"

        End Select
        Return sChartType

    End Function

    ''' <summary>
    ''' Both opening-balance codes share one label; any other code returns Nothing.
    ''' </summary>
    Public Shared Function GetInvoiceTypeDesc(ByVal Type As Integer) As String
        Dim TransType As String

        Select Case Type
            Case iTransactionType.TAF_TYPE_PINV
                TransType = "Purchase Invoice"
            Case iTransactionType.TAF_TYPE_SINV
                TransType = "Sales Invoice"
            Case iTransactionType.TAF_TYPE_SRINV
                TransType = "Service Invoice"
            Case iTransactionType.TAF_TYPE_TINV
                TransType = "Trading Invoice"
            Case iTransactionType.TAF_TYPE_BAL_O_PAYABLE, iTransactionType.TAF_TYPE_BAL_O_RECEIVABLE
                TransType = "Opening Balance"
        End Select

        Return TransType

    End Function

    ''' <summary>
    ''' Sub-type codes 0 to 5, listed out of numeric order; 0 gives an empty string and any other
    ''' value returns Nothing.
    ''' </summary>
    Public Shared Function GetInvoiceSubTypeDesc(ByVal SubType As Integer) As String

        Select Case SubType
            Case 0
                Return ""
            Case 4
                Return "C/N)"
            Case 1
                Return "O/G"
            Case 2
                Return "Recurring"
            Case 3
                Return "Quote"
            Case 5
                Return "Adjustment"
        End Select
    End Function

    ''' <summary>
    ''' Returns True for a key to reject: anything other than a digit, backspace (code 8) and, when
    ''' negatives are allowed, a minus sign. Allowed keys fall through to the function's default
    ''' False. Only single characters are judged, so a minus in the middle of the text is not caught
    ''' here.
    ''' </summary>
    Public Function ValidateIntegerInputChar(ByVal KeyChar As Char _
                                         , Optional ByVal bAllowNegatives As Boolean = True) As Boolean

        If bAllowNegatives Then
            If Not (IsNumeric(KeyChar) Or _
               KeyChar = "-" Or _
               Asc(KeyChar) = 8) Then

                Return True
            End If
        Else
            If Not (IsNumeric(KeyChar) Or _
               Asc(KeyChar) = 8) Then
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Checks an upper bound only, so "-50" against a maximum of 10 returns True. Text that
    ''' Integer.Parse rejects, including Nothing, empty text or a value beyond Integer range,
    ''' returns False after the message is written to the console.
    ''' </summary>
    Public Function IsWithinMaximumIntegerValue(ByVal [value] As String, ByVal maximumValue As Integer) As Boolean

        Dim parseResult As Integer

        Try
            parseResult = Integer.Parse([value])

            If parseResult <= maximumValue Then

                Return True
            Else

                Return False
            End If

        Catch ex As Exception
            System.Console.WriteLine(ex.Message)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Same reject-returns-True rule as ValidateIntegerInputChar with a decimal point also
    ''' accepted; how many points the whole text holds is not checked.
    ''' </summary>
    Public Function ValidateNumericInputChar(ByVal KeyChar As Char _
                                         , Optional ByVal bAllowNegatives As Boolean = True) As Boolean

        If bAllowNegatives Then
            If Not (IsNumeric(KeyChar) Or _
               KeyChar = "-" Or _
               KeyChar = "." Or _
               Asc(KeyChar) = 8) Then

                Return True
            End If
        Else
            If Not (IsNumeric(KeyChar) Or _
                    KeyChar = "." Or _
                    Asc(KeyChar) = 8) Then
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Digits, '/' and backspace pass; any other character returns True to reject it.
    ''' </summary>
    Public Function ValidateNominalCodeInputChar(ByVal KeyChar As Char) As Boolean
        If Not (IsNumeric(KeyChar) Or _
            KeyChar = "/" Or _
            Asc(KeyChar) = 8) Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Digits and backspace pass; True means reject.
    ''' </summary>
    Public Function ValidateVATCodeInputChar(ByVal KeyChar As Char) As Boolean
        If Not (IsNumeric(KeyChar) Or _
            Asc(KeyChar) = 8) Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Digits, ASCII letters by way of IsAlpha, and backspace pass; True means reject.
    ''' </summary>
    Public Function ValidateContactCodeInputChar(ByVal KeyChar As Char) As Boolean
        If Not (IsNumeric(KeyChar) Or IsAlpha(KeyChar) _
        Or Asc(KeyChar) = 8) Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' And binds tighter than Or, so this reads as (a to z) Or (A to Z). Accented letters fail, and
    ''' non-letters fall through to the default False.
    ''' </summary>
    Public Function IsAlpha(ByVal KeyChar As Char) As Boolean
        If KeyChar >= "a" And KeyChar <= "z" Or KeyChar >= "A" And KeyChar <= "Z" Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' A trailing apostrophe is removed only after a leading one was: "'abc'" gives "abc", "abc'"
    ''' comes back unchanged, and a lone "'" becomes an empty string. Nothing is turned into an
    ''' empty string.
    ''' </summary>
    Public Function StripSurroundingApostrophes(ByVal pString As String) As String
        Dim leadingApostrophePresent As Boolean
        Dim result As String

        If pString IsNot Nothing Then
            result = pString

            If pString.StartsWith("'") Then
                result = pString.Remove(0, 1)
                pString = result
                leadingApostrophePresent = True

            End If

            If leadingApostrophePresent Then

                If result.EndsWith("'") Then
                    result = result.Remove(result.Length - 1, 1)
                    pString = result
                End If

            End If

            Return pString
        Else

            Return ""

        End If


    End Function

    ''' <summary>
    ''' Lower-cases and trims, then upper-cases the first character and every character after white
    ''' space or '&amp;'. " ROSE&amp;crown inn" becomes "rose&amp;crown inn" and then
    ''' "Rose&amp;Crown Inn". Mid used as a statement replaces the character in place, so the length
    ''' never changes; Nothing input throws on ToLower.
    ''' </summary>
    Public Shared Function CapitaliseFirstLettersofWordsInString(ByVal sInputString As String) As String

        Dim bCapitaliseChar As Boolean = True
        Dim output As String = sInputString.ToLower.Trim
        For nIndex As Integer = 1 To output.Length
            If bCapitaliseChar = True Then
                Mid(output, nIndex) = Mid(output, nIndex, 1).ToUpper
                bCapitaliseChar = False
            Else
                If Char.IsWhiteSpace(Mid(output, nIndex, 1)) Then
                    bCapitaliseChar = True

                ElseIf Mid(output, nIndex, 1) = "&" Then
                    'also capitalise the character following &
                    bCapitaliseChar = True
                End If
            End If

        Next
        Return output
    End Function

    ''' <summary>
    ''' Both journal adjustment codes share "Adjustment Posting"; an unlisted code returns Nothing.
    ''' </summary>
    Public Function getTransTypeString(ByVal TransType As Integer) As String
        Dim TransDesc As String

        Select Case CType(TransType, TransactionType)

            Case TransactionType.TAF_TYPE_SINV_MANUAL
                TransDesc = "Sales Invoice (Manual)"
            Case TransactionType.TAF_TYPE_SINV
                TransDesc = "Sales Invoice"
            Case TransactionType.TAF_TYPE_PINV
                TransDesc = "Purchase Invoice"
            Case TransactionType.TAF_TYPE_SREC
                TransDesc = "Sales Receipt"
            Case TransactionType.TAF_TYPE_PPAY
                TransDesc = "Purchase Payment"
            Case TransactionType.TAF_TYPE_JNL
                TransDesc = "Journal Entry"
            Case TransactionType.TAF_TYPE_JNL_ADJ
                TransDesc = "Adjustment Posting"
            Case TransactionType.TAF_TYPE_JNL_WO_BRAROZO
                TransDesc = "Adjustment Posting"
            Case TransactionType.TAF_TYPE_BNK_PAY
                TransDesc = "Bank Payment"
            Case TransactionType.TAF_TYPE_BNK_DEP
                TransDesc = "Bank Receipt"
            Case TransactionType.TAF_TYPE_TRANSFER
                TransDesc = "Bank Transfer"
            Case TransactionType.TAF_TYPE_OPENING
                TransDesc = "Opening Balance"
            Case TransactionType.TAF_TYPE_CRD_PAY
                TransDesc = "Credit Card Payment"
            Case TransactionType.TAF_TYPE_CRD_REC
                TransDesc = "Credit Card Receipt"
            Case TransactionType.TAF_TYPE_PET_PAY
                TransDesc = "Cash Payment"
            Case TransactionType.TAF_TYPE_PET_REC
                TransDesc = "Cash Receipt"
            Case TransactionType.TAF_TYPE_APA_ADJ
                TransDesc = "APA Adjustment"
            Case TransactionType.TAF_TYPE_TAF_IMP_BAL
                TransDesc = "TAF Import Bal"
            Case TransactionType.TAF_TYPE_YEE_JNL
                TransDesc = "Year End Journal"
            Case TransactionType.TAF_TYPE_UCSREC
                TransDesc = "Sales Receipt (U/C)"
            Case TransactionType.TAF_TYPE_UCPPAY
                TransDesc = "Purchase Payment (U/C)"

        End Select

        Return TransDesc
    End Function

    ''' <summary>
    ''' Replaces m_oForms with the manager passed in, building one around appMDI when none is given,
    ''' then compares by reference whether parentForm is that manager's active generic form.
    ''' </summary>
    Public Function checkIfActive(ByVal parentForm As System.Windows.Forms.Form, ByVal appMDI As System.Windows.Forms.Form, ByVal oForms As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager) As Boolean
        m_oForms = oForms
        If m_oForms Is Nothing Then
            m_oForms = New finWindowsManager(appMDI)
        End If

        If m_oForms.ActiveGenericForm Is parentForm Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Letters restart at A inside each nominal group, so the same letter recurs across groups, and
    ''' enum members naming the same sub-group share one case. Any value not listed returns an empty
    ''' string.
    ''' </summary>
    Public Shared Function GetNominalSubGroupLetter(ByVal SubGroupIndex As NominalSubGroupIndex) As String

        Dim myStr As String = ""

        Select Case SubGroupIndex
            Case NominalSubGroupIndex.EXPENSE_STAFF
                myStr = "A"
            Case NominalSubGroupIndex.EXPENSE_VEHICLE_ADMIN
                myStr = "B"
            Case NominalSubGroupIndex.EXPENSE_OVERHEAD_GENERAL_ADMIN
                myStr = "C"
            Case NominalSubGroupIndex.SALE_ACCOUNT, NominalSubGroupIndex.Sales_Revenue
                myStr = "A"
            Case NominalSubGroupIndex.SALE_SERVICE
                myStr = "B"
            Case NominalSubGroupIndex.SALE_OTHER_INCOME, NominalSubGroupIndex.Other_Revenue
                myStr = "C"
            Case NominalSubGroupIndex.DEBTOR, NominalSubGroupIndex.Debtors_Control
                myStr = "A"
            Case NominalSubGroupIndex.SUNDRY_DEBITORS
                myStr = "B"
            Case NominalSubGroupIndex.ACCRUED_INCOME
                myStr = "C"
            Case NominalSubGroupIndex.ASSET_STOCK
                myStr = "D"
            Case NominalSubGroupIndex.ASSETS_FIXED_CAPITAL
                myStr = "E"
            Case NominalSubGroupIndex.ASSET_BANK_CASH, NominalSubGroupIndex.Petty_Cash
                myStr = "F"
            Case NominalSubGroupIndex.ACC_DEPRECIATION
                myStr = "G"
            Case NominalSubGroupIndex.VAT_AMOUNT_INPUT
                myStr = "H"
            Case NominalSubGroupIndex.ASSET_SUNDRY
                myStr = "I"
            Case NominalSubGroupIndex.CREDITORS_ADMIN, NominalSubGroupIndex.PAYE, NominalSubGroupIndex.Payroll
                myStr = "A"
            Case NominalSubGroupIndex.CREDITORS_SUPPLIER, NominalSubGroupIndex.Creditors_Control
                myStr = "B"
            Case NominalSubGroupIndex.CREDITORS_CREDIT_CARD
                myStr = "C"
            Case NominalSubGroupIndex.CREDITORS_SUNDRY
                myStr = "D"
            Case NominalSubGroupIndex.CREDITORS_ACCURAL
                myStr = "E"
            Case NominalSubGroupIndex.LOAN_BANK
                myStr = "A"
            Case NominalSubGroupIndex.LOANS_VEHICLE_PLANT
                myStr = "B"
            Case NominalSubGroupIndex.LOAN_HIRE_PURCHASE, NominalSubGroupIndex.Finance_Leases
                myStr = "C"
            Case NominalSubGroupIndex.LOAN_LONG_TERM
                myStr = "D"
            Case NominalSubGroupIndex.OVERHEAD_PROPERTY_ADMIN
                myStr = "A"
            Case NominalSubGroupIndex.OVERHEAD_MARKETING_ADMIN
                myStr = "B"
            Case NominalSubGroupIndex.OVERHEAD_DIRECTOR_ADMIN
                myStr = "C"
            Case NominalSubGroupIndex.OVERHEAD_SUNDRY_ADMIN
                myStr = "D"
            Case NominalSubGroupIndex.OVERHEAD_FINANCIAL_ADMIN
                myStr = "E"
            Case NominalSubGroupIndex.OVERHEAD_ACCOUNTANCY_ADMIN
                myStr = "F"
            Case NominalSubGroupIndex.COST_SALE_MATERIALS, NominalSubGroupIndex.Purchases_Cost_of_Sales
                myStr = "A"
            Case NominalSubGroupIndex.COST_SALES_PLANT
                myStr = "B"
            Case NominalSubGroupIndex.EXPENSES_STAFF
                myStr = "C"
            Case NominalSubGroupIndex.EXPENSES_VEHICLE_ADMIN
                myStr = "D"
            Case NominalSubGroupIndex.EXPENSES_DIRTY_OVERHEAD
                myStr = "E"
            Case NominalSubGroupIndex.EXPENSES_PROPERTY_ADMIN
                myStr = "F"
            Case NominalSubGroupIndex.EXPENSES_MARKETING_ADMIN
                myStr = "G"
            Case NominalSubGroupIndex.EXPENSES_GENERAL_ADMIN
                myStr = "H"
            Case NominalSubGroupIndex.EXPENSES_COST_SALES_AND_OVERHEAD_SUNDRY, NominalSubGroupIndex.Nominal_Suspense
                myStr = "A"
            Case NominalSubGroupIndex.EXPENSES_FINANCIAL
                myStr = "B"
            Case NominalSubGroupIndex.TAXATION_ALLOWANCE
                myStr = "C"
            Case NominalSubGroupIndex.PROFIT_LOSS_EXTRA
                myStr = "D"
            Case NominalSubGroupIndex.PROFIT_LOSS_NMA
                myStr = "E"
            Case NominalSubGroupIndex.PROFIT_LOSS_OTHER_DEDUCTIONS
                myStr = "F"
            Case NominalSubGroupIndex.PROFIT_LOSS_DYNAMIC_REPORTS
                myStr = "G"
            Case NominalSubGroupIndex.PROFIT_LOSS_DIVIDENDS
                myStr = "H"
            Case NominalSubGroupIndex.PROFIT_LOSS_TAXATION
                myStr = "I"
            Case NominalSubGroupIndex.PROFIT_AND_LOSS_RESERVES
                myStr = "Z"
            Case NominalSubGroupIndex.STOCK_CUSTOMER
                myStr = "A"
            Case NominalSubGroupIndex.STOCK_SUPPLIER
                myStr = "B"
            Case NominalSubGroupIndex.STOCK_VAT, NominalSubGroupIndex.VAT_Suspense
                myStr = "C"
            Case NominalSubGroupIndex.STOCK_GENERAL, NominalSubGroupIndex.Work_to_Be_Invoiced
                myStr = "D"
            Case NominalSubGroupIndex.STOCK_EARNINGS, NominalSubGroupIndex.Profit_and_Loss
                myStr = "E"
            Case NominalSubGroupIndex.CURRENT_YEARS_EARNING
                myStr = "G"
            Case NominalSubGroupIndex.ADJUSTMENT_PREPAYMENTS, NominalSubGroupIndex.Prepayments
                myStr = "A"
            Case NominalSubGroupIndex.ADJUSTMENT_ACCRUALS, NominalSubGroupIndex.Accruals
                myStr = "B"
            Case NominalSubGroupIndex.CAPITAL_SHARE
                myStr = "A"
            Case NominalSubGroupIndex.CAPITAL_SHARE_PREMIUM
                myStr = "B"
            Case NominalSubGroupIndex.CAPITAL_REVALUATION_RESERVE
                myStr = "C"
            Case NominalSubGroupIndex.CAPITAL_OTHER_RESERVES, NominalSubGroupIndex.Capital__Other_Reserves
                myStr = "D"
            Case NominalSubGroupIndex.CAPITAL_DRAWINGS
                myStr = "E"
            Case NominalSubGroupIndex.CAPITAL_OWNERS_FUNDS
                myStr = "F"
            Case NominalSubGroupIndex.CAPITAL_CONTRIBUTED_OWNER_PARTIES
                myStr = "G"
            Case NominalSubGroupIndex.OWNERS_FUNDS_EARNINGS
                myStr = "H"
            Case NominalSubGroupIndex.CAPITAL_PERSONAL
                myStr = "J"
            Case NominalSubGroupIndex.CAPITAL_COMPANY
                myStr = "K"
            Case NominalSubGroupIndex.PROFIT_AND_LOSS_ACCOUNT
                myStr = "A"
            Case NominalSubGroupIndex.EXCHANGE_DIFFERENCES
                myStr = "B"
            Case NominalSubGroupIndex.SALES_PURCHASE_JOURNALS
                myStr = "C"
            Case NominalSubGroupIndex.RHM_JOURNAL
                myStr = "D"
            Case NominalSubGroupIndex.CREDIT_CARD
                myStr = "E"
        End Select
        Return myStr
    End Function

    ''' <summary>
    ''' Delegates to VB's IsNumeric, so its parsing rules apply unchanged.
    ''' </summary>
    Public Shared Function IsNumber(ByVal Value As String) As Boolean
        Return IsNumeric(Value)

    End Function

    ''' <summary>
    ''' Fixed letter per top-level group; the sequence jumps from G to J and on to X and Z, and an
    ''' unlisted group returns an empty string.
    ''' </summary>
    Public Shared Function GetNominalGroupLetter(ByVal GroupIndex As NominalGroupIndex) As String

        Dim myStr As String = ""

        Select Case GroupIndex
            Case NominalGroupIndex.EXPENSE_DETAIL
                myStr = "A"
            Case NominalGroupIndex.INCOME
                myStr = "B"
            Case NominalGroupIndex.DEBTORS
                myStr = "C"
            Case NominalGroupIndex.ASSETS
                myStr = "D"
            Case NominalGroupIndex.CREDITORS
                myStr = "E"
            Case NominalGroupIndex.LOANS
                myStr = "F"
            Case NominalGroupIndex.EXPENSE_OVERHEAD
                myStr = "G"
            Case NominalGroupIndex.EXPENSE_SALES_COST
                myStr = "J"
            Case NominalGroupIndex.EXPENSE_SALES_OVERHEAD_SUNDRY
                myStr = "K"
            Case NominalGroupIndex.ADJUSTMENTS_FINAL_ACCOUNTS
                myStr = "L"
            Case NominalGroupIndex.STOCK_VAT_EARNINGS
                myStr = "X"
            Case NominalGroupIndex.CAPITAL
                myStr = "Z"
        End Select
        Return myStr

    End Function
    ''' <summary>
    ''' The chosen pattern is wrapped in ^(?: ... )$ so the whole string must match: SortCode
    ''' accepts "12-34-56" but not "12-34-567", VAT_REGISTRATION accepts one to nine digits, and
    ''' DATE_DDMMYY checks only the nn-nn-nn shape, not that the numbers form a real date. An
    ''' ExpressionToValidate value with no case leaves the pattern as Nothing, and the Regex
    ''' constructor throws ArgumentNullException.
    ''' </summary>
    Public Function ValidateExpression(ByVal sString As String, ByVal ExpType As ExpressionToValidate) As Boolean

        Dim ExpressionString As String

        Select Case ExpType

            Case ExpressionToValidate.VAT_REGISTRATION
                ExpressionString = "\b[0-9][0-9]{0,8}\b"
            Case ExpressionToValidate.VAT_CODE
                ExpressionString = "\b[a-zA-Z0-9][a-zA-Z0-9]{0,18}\b"
            Case ExpressionToValidate.DATE_DDMMYY
                ExpressionString = "[0-9]{2}-[0-9]{2}-[0-9]{2}"
            Case ExpressionToValidate.AccountNumber
                ExpressionString = "^[0-9]+$"
            Case ExpressionToValidate.SortCode
                ExpressionString = "^[0-9]{2}-[0-9]{2}-[0-9]{2}$"
            Case ExpressionToValidate.rollNumber, ExpressionToValidate.NotNullable
                ' Anything but blanks: the pattern is matched against the whole string.
                ExpressionString = ".*\S.*"
        End Select

        Dim expressionRegex As New Regex(ExpressionString)

        Return Regex.IsMatch(sString, "^(?:" & ExpressionString & ")$")
    End Function

    ''' <summary>
    ''' Two independent tests must both pass: the number as typed must fully match one of up to four
    ''' patterns for the country, and its length must equal one of the non-zero counts listed for
    ''' it. For GB, "123456789" matches the first pattern and its length 9 equals nCharCount1, so
    ''' the result is True; a 10-digit number matches neither pattern, so False. Country codes not
    ''' listed get a lenient pattern and only a 15-character cap.
    ''' </summary>
    Public Function ValidateVATCode(ByVal sString As String, ByVal sCountryCode As String) As Boolean

        Dim ExpressionString As String
        Dim ExpressionString1 As String
        Dim ExpressionString2 As String
        Dim ExpressionString3 As String
        Dim nCharCount As Integer
        Dim nCharCount1 As Integer
        Dim nCharCount2 As Integer
        Dim nCharCount3 As Integer

        Dim bResult As Boolean

        ExpressionString = ""
        ExpressionString1 = ""
        ExpressionString2 = ""
        ExpressionString3 = ""
        nCharCount = 0
        nCharCount1 = 0
        nCharCount2 = 0
        nCharCount3 = 0


        ' A zero count slot means unused, and a country allowing several lengths lists each one,
        ' as CZ does with 8, 9 and 10. LT's pattern accepts 9 to 12 digits, but only lengths 9 and
        ' 12 are listed, so 10 or 11 digits fail the length test.
        Select Case sCountryCode

            Case "AT"
                ExpressionString = "[Uu]{1}[1234567890]{8}"
                nCharCount = 9
            Case "BE"
                ExpressionString = "[1234567890]{9,10}"
                nCharCount = 9
                nCharCount1 = 10
            Case "BG"
                ExpressionString = "[0-9]{9,10}"
                nCharCount = 9
                nCharCount1 = 10
            Case "CY"
                ExpressionString = "[1234567890]{8}[a-zA-Z]{1}"
                nCharCount = 9
            Case "CZ"
                ExpressionString = "\b[0123456789]{8,10}\b"
                nCharCount = 8
                nCharCount1 = 9
                nCharCount2 = 10
            Case "DK"
                ExpressionString = "[1234567890]{8}"
                nCharCount = 8
            Case "EE"
                ExpressionString = "[1234567890]{9}"
                nCharCount = 9
            Case "FI"
                ExpressionString = "[1234567890]{8}"
                nCharCount = 8
            Case "FR"
                ExpressionString = "[1234567890]{11}"
                ExpressionString1 = "[a-hj-np-zA-HJ-NP-Z]{1}[1234567890]{10}"
                ExpressionString2 = "[1234567890]{1}[a-hj-np-zA-HJ-NP-Z]{1}[1234567890]{9}"
                ExpressionString3 = "[a-hj-np-zA-HJ-NP-Z]{2}[1234567890]{9}"
                nCharCount = 11
            Case "DE"
                ExpressionString = "[1234567890]{9,9}"
                nCharCount = 9
            Case "EL"
                ExpressionString = "0[1234567890]{8,8}"
                nCharCount = 9
            Case "HU"
                ExpressionString = "[1234567890]{8,8}"
                nCharCount = 8
            ' Both IE shapes are 8 characters long, matching the single length count.
            Case "IE"
                ExpressionString = "[1234567890]{7,7}[a-zA-Z]{1,1}"
                ExpressionString1 = "[1234567890]{1,1}[a-zA-Z]{1,1}[1234567890]{5,5}[a-zA-Z]{1,1}"
                nCharCount = 8
            Case "IT"
                ExpressionString = "[1234567890]{11,11}"
                nCharCount = 11
            Case "LV"
                ExpressionString = "[1234567890]{11,11}"
                nCharCount = 11
            Case "LT"
                ExpressionString = "[1234567890]{9,12}"
                nCharCount = 9
                nCharCount1 = 12
            Case "LU"
                ExpressionString = "[1234567890]{8,8}"
                nCharCount = 8
            Case "MT"
                ExpressionString = "[1234567890]{8,8}"
                nCharCount = 8
            ' NL needs a literal upper-case B after nine digits, for a total length of 12.
            Case "NL"
                ExpressionString = "[1234567890]{9,9}B[1234567890]{2,2}"
                nCharCount = 12
            Case "PL"
                ExpressionString = "[1234567890]{10,10}"
                nCharCount = 10
            Case "PT"
                ExpressionString = "[1234567890]{9,9}"
                nCharCount = 9
            Case "RO"
                ExpressionString = "[1234567890]{10}"
                nCharCount = 10
            Case "SK"
                ExpressionString = "[1234567890]{10,10}"
                nCharCount = 10
            Case "SI"
                ExpressionString = "\b[1234567890]{8,8}\b"
                nCharCount = 8
            Case "ES"
                ExpressionString = "[a-zA-Z]{1,1}[1234567890]{8,8}"
                ExpressionString1 = "[1234567890]{8,8}[a-zA-Z]{1,1}"
                ExpressionString2 = "[a-zA-Z]{1,1}[1234567890]{7,7}[a-zA-Z]{1,1}"
                nCharCount = 9
            Case "SE"
                ExpressionString = "[1234567890]{12,12}"
                nCharCount = 12
            ' GB accepts 9 or 12 digits; the two counts mirror the two patterns.
            Case "GB"
                ExpressionString = "[1234567890]{9}"
                ExpressionString1 = "[1234567890]{12}"
                nCharCount = 12
                nCharCount1 = 9
            Case Else
                ' Other countries' numbers keep their own separators: a run of 5 letters or digits is enough.
                ExpressionString = ".*[1234567890a-zA-Z]{5,15}.*"
                nCharCount = 0
                nCharCount1 = 0
                nCharCount2 = 0
                nCharCount3 = 0
        End Select

        Dim bContinueOnCharCount As Boolean = True
        Dim vatRegex As Regex

        ' Alternatives are tried in order, and only until one of them matches.
        If bContinueOnCharCount Then
            vatRegex = New Regex(ExpressionString)
            bResult = Regex.IsMatch(sString, "^(?:" & ExpressionString & ")$")

            If bResult = False And ExpressionString1 <> "" Then
                bResult = Regex.IsMatch(sString, "^(?:" & ExpressionString1 & ")$")
            End If

            If bResult = False And ExpressionString2 <> "" Then
                bResult = Regex.IsMatch(sString, "^(?:" & ExpressionString2 & ")$")
            End If

            If bResult = False And ExpressionString3 <> "" Then
                bResult = Regex.IsMatch(sString, "^(?:" & ExpressionString3 & ")$")
            End If

        End If

        Dim bSuccess As Boolean = False

        ' With no counts, as in the Case Else branch, the length test becomes a 15-character cap:
        ' "AB-12345" contains the run "12345" and is 8 long, so it passes.
        If nCharCount <> 0 Or nCharCount1 <> 0 Or nCharCount2 <> 0 Or nCharCount3 <> 0 Then

            If bSuccess = False Then
                If nCharCount <> 0 And sString.Length = nCharCount Then
                    bSuccess = True
                End If
            End If

            If bSuccess = False Then
                If nCharCount1 <> 0 And sString.Length = nCharCount1 Then
                    bSuccess = True
                End If
            End If

            If bSuccess = False Then
                If nCharCount2 <> 0 And sString.Length = nCharCount2 Then
                    bSuccess = True
                End If
            End If

            If bSuccess = False Then
                If nCharCount3 <> 0 And sString.Length = nCharCount3 Then
                    bSuccess = True
                End If
            End If

        Else

            If sString.Length <= 15 Then
                bSuccess = True
            End If
        End If

        ' The length result only matters when the pattern matched; a failed pattern stays False
        ' whatever the length.
        If bResult Then
            bResult = bSuccess
        End If


        Return bResult

    End Function

    ''' <summary>
    ''' InStrRev gives the 1-based position of the S in the last "Source="; adding 6 turns it into
    ''' the 0-based index just past "=". "Data Source=C:\a.mdb" has S at position 6, so
    ''' Substring(12) returns "C:\a.mdb". Any text after the data source is kept, and when "Source="
    ''' is absent InStrRev returns 0 and only the first six characters are dropped.
    ''' </summary>
    Public Function ReturnDatabasePathFromConnectionString(ByVal sConnectionString As String) As String
        Dim result As String
        result = sConnectionString.Substring(InStrRev(sConnectionString, "Source=") + 6)

        Return result

    End Function


    ''' <summary>
    ''' Only reports the permission problem for the given path; the caller decides what happens
    ''' next.
    ''' </summary>
    Public Shared Sub VistaFileOpenAccessDeniedMessage(ByVal PathName As String)
        System.Windows.Forms.MessageBox.Show("You do not have the necessary permissions to open file : '" & PathName & "'. " & vbCr & vbCr & _
                                      "Please contact your system administrator.", "Open Company", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Same as the open message, for a file that could not be created at the given path.
    ''' </summary>
    Public Shared Sub VistaFileCreateAccessDeniedMessage(ByVal PathName As String)
        System.Windows.Forms.MessageBox.Show("You do not have the necessary permissions to create file : '" & PathName & "'. " & vbCr & vbCr & _
                                      "Please specify a different location or contact your system administrator to set required permissions.", "Open Company", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Recreates the worker if StopTimer discarded it, then hands it the control before SpinUp so
    ''' the control is in place when it starts. Declared without a return type, it returns Nothing.
    ''' </summary>
    Public Function ConfigureTimer(Optional ByVal pControl As System.Windows.Forms.Control = Nothing)
        If tWorker Is Nothing Then
            tWorker = New TimerThread
        End If

        tWorker.ControlToAction = pControl

        tWorker.SpinUp()
    End Function

    ''' <summary>
    ''' Stops and drops the worker so that ConfigureTimer starts from a new TimerThread; a second
    ''' call does nothing because of the Nothing check.
    ''' </summary>
    Public Function StopTimer()
        If tWorker IsNot Nothing Then
            tWorker.StopTimer()
            tWorker = Nothing
        End If
    End Function

    Public Function DisposeOfTimer()

    End Function

    ''' <summary>
    ''' Checks run in the order cancelled, held, unallocated, so a status in several lists takes the
    ''' first label: INV_STATUS_HELD_C_UNALLOCATED appears in all three helper lists and reads
    ''' "Cancelled".
    ''' </summary>
    Public Shared Function GetInvoiceStatusDesc(ByVal InvStatus As InvoiceStatus)
        Dim StatusDesc As String

        If isInvoiceCancelled(InvStatus) = True Then
            StatusDesc = "Cancelled"
        ElseIf isInvoiceHeld(InvStatus) = True Then
            StatusDesc = "Held"
        ElseIf isInvoiceUnallocated(InvStatus) = True Then
            StatusDesc = "U/C"
        Else
            StatusDesc = "Normal"
        End If

        Return StatusDesc
    End Function

    Private Sub m_Timer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles m_Timer.Elapsed

    End Sub

    ''' <summary>
    ''' Drops the first 45 characters as a fixed-length prefix and passes the rest to GetPath, which
    ''' keeps everything up to the last slash. A string of 45 characters or fewer gives an empty
    ''' path.
    ''' </summary>
    Public Function ExtractPathFromConnectionString(ByVal connectString As String) As String
        Dim pathStart As String
        Dim path As String

        If connectString.Length > 45 Then

            pathStart = connectString.Substring(45, connectString.Length - 45)
        Else

            pathStart = ""
        End If

        path = GetPath(pathStart)

        Return path

    End Function

    ''' <summary>
    ''' Returns the text after the last '\', '/' or ':', so "C:\data\co.mdb" gives "co.mdb"; when
    ''' none of them occurs the result is an empty string.
    ''' </summary>
    Public Function ExtractFilenameFromConnectionString(ByVal connectString As String) As String

        Dim fileNameSeparator As Integer
        Dim myString As String = Nothing

        fileNameSeparator = connectString.LastIndexOfAny(New Char() {CType("\", Char), CType("/", Char), CType(":", Char)})

        If fileNameSeparator < 0 Then

            myString = ""
        Else

            myString = connectString.Substring(fileNameSeparator + 1)
        End If

        Return myString
    End Function

    Public Function GetDefaultVATCode(ByVal Group As String, ByVal SubGroup As String) As Integer

        Dim sGroup As String
        Dim sSubGroup As String

        sGroup = Group.Trim().ToUpper()

        If sGroup = "A" OrElse sGroup = "B" Then

            Return 1

        ElseIf sGroup = "C" Then

            sSubGroup = SubGroup.Trim().ToUpper()

            If sSubGroup = "A" OrElse sSubGroup = "B" OrElse sSubGroup = "E" OrElse sSubGroup = "H" OrElse sSubGroup = "I" Then
                Return 1

            ElseIf sSubGroup = "C" OrElse sSubGroup = "D" OrElse sSubGroup = "F" OrElse sSubGroup = "G" Then

                Return 9
            End If

        ElseIf sGroup = "D" Then

            sSubGroup = SubGroup.Trim().ToUpper()

            If sSubGroup = "B" Then

                Return 1
            Else
                Return 9
            End If
        Else

            Return 9
        End If
        Return 0
    End Function

    ''' <summary>
    ''' InStrRev returns 0 when a separator is missing, so Mid starts at 1 and returns the whole
    ''' string. "C:\a\b.mdb" has its last '\' at position 5, so Mid(s, 6, 5) returns "b.mdb". The
    ''' result is typed Object but holds a String.
    ''' </summary>
    Public Function GetFilename(ByVal sFullFilename As String)
        Dim nSeparator As Integer = Math.Max(InStrRev(sFullFilename, "\"), InStrRev(sFullFilename, "/"))
        Dim sFilename As String = Mid(sFullFilename, nSeparator + 1, Len(sFullFilename) - nSeparator)

        Return sFilename

    End Function

    ''' <summary>
    ''' Keeps everything up to and including the last '\' or '/', so "C:\a\b.mdb" gives "C:\a\".
    ''' With no separator the length is 0 and an empty string comes back.
    ''' </summary>
    Public Shared Function GetPath(ByVal sFullFilename As String) As String
        Dim sPath As String = Mid(sFullFilename, 1, Math.Max(InStrRev(sFullFilename, "\"), InStrRev(sFullFilename, "/")))

        Return sPath

    End Function

    ''' <summary>
    ''' Prefers the folder remembered in the user preferences, which is the last backup folder or
    ''' the folder of the last company file. When that folder is missing or no longer exists it
    ''' falls back to the documents folder plus Application.CompanyName, adding "\Backup" for
    ''' backups, and creates those folders if needed.
    ''' </summary>
    Public Function GetDefaultPath(ByVal dataPathType As DefaultFilePaths) As String
        Dim Reg As New ConfigReaderWriter
        Dim folderPath As String
        Dim appName As String = Application.CompanyName

        Dim useGeneralLocations As Boolean
        Dim defaultPath As String
        Dim folderLocation As String

        If dataPathType = DefaultFilePaths.COMPANY_BACKUP Then
            ' Read previous backup path from file
            folderPath = Reg.ReadXMLData("LastBackupPath", "BackupPath", ConfigReaderWriter.ConfigFileType.FinancialsUserPreferences)

        End If

        If dataPathType = DefaultFilePaths.COMPANY_CREATION Then
            ' Read Prev Company Path from File
            folderPath = Reg.ReadXMLData("LastCompanySelected", "LastSelection", ConfigReaderWriter.ConfigFileType.FinancialsUserPreferences)
            ' The stored value is a file name; GetPath reduces it to its folder with a trailing
            ' separator.
            folderPath = GetPath(folderPath)
        End If

        ' A Nothing from ReadXMLData compares equal to "" in VB, so it also takes the fallback.
        If folderPath <> "" Then
            ' Check Path Still Exists, So that an invalid stored path can be caught
            If System.IO.Directory.Exists(folderPath) = False Then
                useGeneralLocations = True
            End If

        Else
            ' No previous path
            useGeneralLocations = True
        End If

        If useGeneralLocations Then
            ' Take defaulted Path 
            defaultPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            ' The company folder is created for both path types; for company creation it is also
            ' the result.
            folderLocation = defaultPath & "\" & appName

            If System.IO.Directory.Exists(folderLocation) = False Then
                ' Path does not Exist .. Create it
                System.IO.Directory.CreateDirectory(folderLocation)
            End If

            ' For backups folderLocation is rebuilt with the Backup sub-folder, and that replaces
            ' the remembered path.
            If dataPathType = DefaultFilePaths.COMPANY_BACKUP Then
                defaultPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                folderLocation = defaultPath & "\" & appName & "\Backup"

                If System.IO.Directory.Exists(folderLocation) = False Then
                    System.IO.Directory.CreateDirectory(folderLocation)
                End If
                folderPath = folderLocation
            End If

            If dataPathType = DefaultFilePaths.COMPANY_CREATION Then
                folderPath = folderLocation
            End If
        End If
        ' Return Path


        Return folderPath

    End Function

    ''' <summary>
    ''' Statuses mix InvoiceStatus and InvoiceStatusCancelled members; held-and-cancelled values
    ''' count as held here and as cancelled in isInvoiceCancelled.
    ''' </summary>
    Public Shared Function isInvoiceHeld(ByVal status As Integer) As Boolean
        If status = InvoiceStatus.INV_STATUS_HELD_ALLOCATED Or _
                           status = InvoiceStatusCancelled.INV_STATUS_HELD_ALLOCATED_CANCELLED Or _
                           status = InvoiceStatus.INV_STATUS_HELD_UNALLOCATED Or _
                           status = InvoiceStatusCancelled.INV_STATUS_HELD_C_UNALLOCATED Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Both held-and-cancelled values are included, so they also count as cancelled.
    ''' </summary>
    Public Shared Function isInvoiceCancelled(ByVal status As Integer) As Boolean
        If status = InvoiceStatus.INV_STATUS_CANCELLED_ALLOCATED Or _
                    status = InvoiceStatusCancelled.INV_STATUS_HELD_ALLOCATED_CANCELLED Or _
                    status = InvoiceStatus.INV_STATUS_CANCELLED_UNALLOCATED Or _
                    status = InvoiceStatusCancelled.INV_STATUS_HELD_C_UNALLOCATED Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Every unallocated variant is matched, including held and cancelled ones.
    ''' </summary>
    Public Shared Function isInvoiceUnallocated(ByVal status As Integer) As Boolean
        If status = InvoiceStatus.INV_STATUS_UNALLOCATED Or _
            status = InvoiceStatus.INV_STATUS_HELD_UNALLOCATED Or _
            status = InvoiceStatus.INV_STATUS_CANCELLED_UNALLOCATED Or _
            status = InvoiceStatusCancelled.INV_STATUS_HELD_C_UNALLOCATED Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' DateDiff with Month counts calendar month boundaries crossed, not whole months elapsed, so
    ''' the last day of one month to the first of the next counts as 1. A future transDate gives a
    ''' negative result.
    ''' </summary>
    Public Shared Function DateDifferenceMonths(ByVal transDate As Date) As Integer

        Return DateDiff(DateInterval.Month, transDate, Date.Now)

    End Function

    ''' <summary>
    ''' Returns the stored marker when it can be read and parsed. Otherwise it seeds the marker with
    ''' today, stores GraceExpiryDate and sets the lock flag, then returns the default Date value
    ''' rather than today. Any exception from reading or parsing takes this path.
    ''' </summary>
    Public Function MarkLicenseRunOutDate(ByVal GraceExpiryDate As Date) As Date
        Dim Reg As New ConfigReaderWriter
        Dim licenseDateMarker As Date

        Try
            licenseDateMarker = Date.Parse(Reg.ReadXMLData("FinancialsSettings", "LicenseDateMarker", ConfigReaderWriter.ConfigFileType.FinancialsSettings))

        Catch ex As Exception

            ' Key Value Not Exist
            Reg.WriteXMLData("FinancialsSettings", "LicenseDateMarker", ConfigReaderWriter.ConfigFileType.FinancialsSettings, Date.Today.Date)
            Reg.WriteXMLData("FinancialsSettings", "GracePeriodDate", ConfigReaderWriter.ConfigFileType.FinancialsSettings, GraceExpiryDate)
            Reg.WriteXMLData("FinancialsSettings", "LockLicenseDate", ConfigReaderWriter.ConfigFileType.FinancialsSettings, Reg.ConvertFromBoolean(True))

        End Try

        Return licenseDateMarker

    End Function

    ''' <summary>
    ''' Reads the LockLicenseDate flag written by MarkLicenseRunOutDate and converts it with
    ''' ConvertToBoolean.
    ''' </summary>
    Public Function LicenseDateIsLocked() As Boolean
        Dim licenseDateLocked As Boolean
        Dim Reg As New ConfigReaderWriter
        Dim MyConfig As New ConfigReaderWriter

        licenseDateLocked = MyConfig.ConvertToBoolean(Reg.ReadXMLData("FinancialsSettings", "LockLicenseDate", ConfigReaderWriter.ConfigFileType.FinancialsSettings))

        Return licenseDateLocked

    End Function


    ''' <summary>
    ''' Both bounds are at midnight, so endTM is the start of the last day, not its end. DaysInMonth
    ''' handles leap years, so a run date in February of a leap year gives day 29.
    ''' </summary>
    Public Sub getStartEndOfCurrentMonth(ByVal runDate As Date, ByRef beginTM As Date, ByRef endTM As Date)
        beginTM = New Date(runDate.Year, runDate.Month, 1)
        endTM = New Date(runDate.Year, runDate.Month, System.DateTime.DaysInMonth(runDate.Year, runDate.Month))
    End Sub

    ''' <summary>
    ''' Counts day boundaries from now to the date. A date 365 or more days ahead asks the user, and
    ''' only a Yes answer returns True. Past dates and dates up to 364 days ahead pass without a
    ''' prompt.
    ''' </summary>
    Public Shared Function ValidatePostingDate(ByVal dtDateToValidate As Date, ByVal sMsgTitle As String) As Boolean
        If DateDiff(DateInterval.Day, Date.Now, dtDateToValidate) >= 365 Then
            If MessageBox.Show(VALIDATE_POSTING_DATE_MESSAGE, _
                              sMsgTitle, _
                              MessageBoxButtons.YesNo, _
                              MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
                Return True
            Else
                Return False
            End If

        Else
            Return True

        End If

    End Function
End Class
