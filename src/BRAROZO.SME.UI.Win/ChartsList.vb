' A user control that shows six chart names in a list box, turns the selected row index into a
' ChartType, and tells its parent about selection changes and Enter presses through events. It
' also holds data routines that read trades, nominal codes and nominal rates from one OLE DB
' database through stored queries and copy codes and rates into another. SaveNominalLists builds
' and saves a cNominalAccount for each code row. GetNominalRates then matches each rate row to an
' account already in the new database by analysis code, so codes must be copied before rates. The
' Setup methods hand their open readers to the caller, while the copy methods close theirs in
' Finally blocks.
Imports System.Data.oledb
Imports System.Windows.Forms
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Contact
Imports BRAROZO.Core.DataAccess

Imports BRAROZO.SME.Financials.BusinessLogic


Public Class ChartsList
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Holds the chart last chosen in the list box. It is set straight from the row index, so the
    ''' list order must match the ChartType values.
    ''' </summary>
    Public SelectedChartType As ChartType
    Private sChartsPath As String
    ''' <summary>
    ''' Prefix for an OLE DB connection string; it is declared As Object but only ever joined into
    ''' strings.
    ''' </summary>
    Private sDBProvider As Object = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source="

    'Accessor and declaration of the appEngine class module containing the connection string.
    Private m_AppEngine As appEngine
    ''' <summary>
    ''' Filled from the engine's ConnectionBroker when AppEngine is assigned, and stays Nothing
    ''' until then.
    ''' </summary>
    Private m_connectionString As String

    'Events allowing the parent to know when the selection has changed and enter has been pressed.
    Public Event SelectionChanged(ByVal pSelectedChartType As ChartType)
    Public Event EnterPressed()

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Dim configreadwriter As New ConfigReaderWriter
        ' Builds a connection string to Charts.mdb inside a subfolder named after
        ' Application.CompanyName under the common application data folder. The path is wrapped in
        ' single quotes so that spaces in folder names survive.
        sChartsPath = sDBProvider & "'" & Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & Application.CompanyName & "\" & "Charts.mdb" & "'"
        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Getting returns the stored engine; setting also copies the engine's ConnectionBroker into
    ''' m_connectionString.
    ''' </summary>
    Public Property AppEngine() As appEngine
        Get
            Return m_AppEngine
        End Get
        Set(ByVal Value As appEngine)
            m_AppEngine = Value
            ' Assigning Nothing clears the engine but keeps the previous connection string.
            If Not m_AppEngine Is Nothing Then
                m_connectionString = m_AppEngine.ConnectionBroker

            End If

        End Set

    End Property

    Private Sub ChartsList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The order of these six names is the order SelectedChartType takes from SelectedIndex, so
        ' row 0 maps to the first ChartType value. Reordering or inserting entries changes which
        ' chart each row means.
        Dim chartArrayList As New System.Collections.ArrayList()
        chartArrayList.Add("BRAROZO Solution Original")
        chartArrayList.Add("Standard Chart")
        chartArrayList.Add("Construction Business Chart")
        chartArrayList.Add("Service Business Chart")
        chartArrayList.Add("Pub & Restaurant Business Chart")
        chartArrayList.Add("Retail Chart")
        lbChartTypes.DataSource = chartArrayList
    End Sub

    Private Sub lbChartTypes_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbChartTypes.SelectedValueChanged
        'Get selected index as an enum and raise it's event.
        SelectedChartType = lbChartTypes.SelectedIndex
        ' Setting DataSource in Load selects the first row, so listeners can receive this event
        ' before any user action.
        RaiseEvent SelectionChanged(SelectedChartType)
    End Sub

    Private Sub ChartsList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Keeps the list box filling the whole control on every resize.
        lbChartTypes.Width = Width
        lbChartTypes.Height = Height

    End Sub

    ''' <summary>
    ''' Runs the stored query qrySelectTrades on the given connection and returns whatever
    ''' dataLayer.ExecuteOLEReader gives back. An empty reader is returned as is, and the caller
    ''' must read and close it.
    ''' </summary>
    Public Function SetupCharts(ByVal sdbConnect As String) As OleDbDataReader
        Dim bSuccess As Boolean
        Dim RS As OleDbDataReader

        Dim cmd As New OleDbCommand
        cmd.CommandType = CommandType.StoredProcedure
        cmd.CommandText = "qrySelectTrades"
        RS = dataLayer.ExecuteOLEReader(sdbConnect, cmd)

        If Not RS Is Nothing Then
            If RS.HasRows Then
                bSuccess = True
            Else
                bSuccess = False
            End If
        Else
            bSuccess = False
        End If



        Return RS

    End Function

    ''' <summary>
    ''' Selects nominal codes for one chart and format. pNominalFormat 1 sends "L" and 2 sends "P",
    ''' and any other value leaves the string Nothing. Only BRAROZOSolutionOriginal (setup code 2)
    ''' and Standard (setup code 1) are mapped, so other chart types send 0. For example, Standard
    ''' with format 2 passes ("P", 1). The reader is returned open.
    ''' </summary>
    Public Function SetupNominalCodes(ByVal sdbConnect As String, ByVal pChartType As ChartType, ByVal pNominalFormat As Integer) As OleDbDataReader
        Dim bSuccess As Boolean
        Dim nChartNo As Integer 'This is the number that represents which chart.
        Dim RS As OleDbDataReader
        Dim cmd As New OleDbCommand
        Dim sChartType As String
        cmd.CommandType = CommandType.StoredProcedure
        cmd.CommandText = "qrySelectNominalCodes"
        If pNominalFormat = 1 Then
            sChartType = "L"
        End If
        If pNominalFormat = 2 Then
            sChartType = "P"
        End If
        If pChartType = ChartType.BRAROZOSolutionOriginal Then
            nChartNo = 2
        End If
        If pChartType = ChartType.Standard Then
            nChartNo = 1
        End If
        ' OLE DB binds parameters by position rather than name, so these two must stay in the
        ' order the stored query declares them.
        cmd.Parameters.Add("psChartType", sChartType)
        cmd.Parameters.Add("pnSetupCode", nChartNo)
        RS = dataLayer.ExecuteOLEReader(sdbConnect, cmd)


        If Not RS Is Nothing Then
            If RS.HasRows Then
                bSuccess = True
            Else
                bSuccess = False
            End If
        Else
            bSuccess = False
        End If

        Return RS
    End Function
    ''' <summary>
    ''' Uses the same "L"/"P" and setup-code mapping as SetupNominalCodes, but against the rates
    ''' query. GetNominalRates reads its Code, Percent, Chart, Setup Code and RateDescription
    ''' columns.
    ''' </summary>
    Public Function SetupNominalRates(ByVal sdbConnect As String, ByVal pChartType As ChartType, ByVal pNominalFormat As Integer) As OleDbDataReader
        Dim bSuccess As Boolean
        Dim nChartNo As Integer 'This is the number that represents which chart.
        Dim RS As OleDbDataReader
        Dim cmd As New OleDbCommand
        Dim sChartType As String
        cmd.CommandType = CommandType.StoredProcedure
        cmd.CommandText = "qrySelectNominalRatesByChartAndType"
        If pNominalFormat = 1 Then
            sChartType = "L"
        End If
        If pNominalFormat = 2 Then
            sChartType = "P"
        End If
        If pChartType = ChartType.BRAROZOSolutionOriginal Then
            nChartNo = 2
        End If
        If pChartType = ChartType.Standard Then
            nChartNo = 1
        End If
        cmd.Parameters.Add("psChartType", sChartType)
        cmd.Parameters.Add("pnSetupCode", nChartNo)
        RS = dataLayer.ExecuteOLEReader(sdbConnect, cmd)


        If Not RS Is Nothing Then
            If RS.HasRows Then
                bSuccess = True
            Else
                bSuccess = False
            End If
        Else
            bSuccess = False
        End If

        Return RS
    End Function
    Private Function SelectChartType() As Object
        Return ("SELECT * FROM Trades;")
    End Function

    Private Function SelectNominalCodes() As Object
        Return ("SELECT * FROM NominalCodes;")
    End Function

    Private Function SelectNomRates() As Object
        Return ("SELECT * FROM NomRates;")
    End Function

    ''' <summary>
    ''' Derives the lock file name by replacing the last three characters of the argument with
    ''' "ldb", so it expects a bare file path ending in a three-letter extension. For example,
    ''' "Books.mdb" becomes "Books.ldb". Returns True only when that file exists.
    ''' </summary>
    Public Function dbLocked(ByVal connectionString As String) As Boolean
        'Checks for the locking file.
        Dim lockFileName As String
        lockFileName = connectionString.Substring(0, connectionString.Length - 3) & "ldb"
        If IO.File.Exists(lockFileName) Then
            Return True
        Else
            Return False
        End If

    End Function

#Region "Nominal Codes"
    ''' <summary>
    ''' Builds one stored-procedure command per account in pNomCodes, all using the query named by
    ''' sQueryName, and passes the whole array to dataLayer.BatchOleExecute in a single call. Each
    ''' account is written with InUse set to True and its values sent as strings. Returns True for
    ''' any non-Nothing list and False for Nothing.
    ''' </summary>
    Public Function WriteNominalInfo(ByVal sdbConnect As String, ByVal sQueryName As String, ByVal pNomCodes As ArrayList) As Boolean
        Dim bSuccess As Boolean
        Dim RS As OleDbDataReader
        Dim bCheckForNominals As Boolean
        Dim cmd As New OleDbCommand
        Dim i As Integer
        Dim myCmds() As OleDbCommand

        If Not pNomCodes Is Nothing Then
            ' Sized to the list count so that i fills each slot once; an empty list gives a
            ' zero-length array. The For Each cast throws if the list holds anything other than
            ' cNominalAccount.
            ReDim myCmds(pNomCodes.Count - 1)
            For Each objNomAccount As cNominalAccount In pNomCodes
                cmd = New OleDbCommand
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandText = sQueryName
                ' Because binding is positional, these nine parameters must match the parameter
                ' order of the query named in sQueryName.
                cmd.Parameters.Add("psAnalCode1", objNomAccount.AnalysisCode.ToString)
                cmd.Parameters.Add("psDescription", objNomAccount.Description.ToString)
                cmd.Parameters.Add("pboolInUse", True)
                cmd.Parameters.Add("psGroup", objNomAccount.Group.ToString)
                cmd.Parameters.Add("psSubGroup", objNomAccount.SubGroup.ToString)
                cmd.Parameters.Add("pnInternal", objNomAccount.InternalNo.ToString)
                cmd.Parameters.Add("pnNominalSet", objNomAccount.NominalSet.ToString)
                cmd.Parameters.Add("pnVatCode", objNomAccount.VATCode.ToString)
                cmd.Parameters.Add("pnControlAccount", objNomAccount.ControlAccount.ToString)
                myCmds(i) = New OleDbCommand
                myCmds(i) = cmd
                i += 1
            Next
            dataLayer.BatchOleExecute(sdbConnect, myCmds)
            bSuccess = True
        End If
        If Not RS Is Nothing Then
            If RS.HasRows Then
                bCheckForNominals = True
            Else
                bCheckForNominals = False
            End If
        Else
            bCheckForNominals = False
        End If
        If Not RS Is Nothing Then
            If Not RS.IsClosed Then
                RS.Close()
            End If
        End If
        Return bSuccess
    End Function

    ''' <summary>
    ''' Reads nominal codes from the old database for the chosen chart and format. Each row becomes
    ''' a cNominalAccount bound to the new connection, is saved, and is added to the returned list.
    ''' Rows are saved one at a time, so a parse failure partway through leaves the earlier rows
    ''' saved and lets the exception escape after the reader is closed.
    ''' </summary>
    Public Function SaveNominalLists(ByVal sOldConnectionString As String, ByVal sNewConnectionstring As String, ByVal pChartType As ChartType, ByVal pNominalFormat As Integer) As ArrayList
        Dim Account As New cNominalAccount(sNewConnectionstring)
        Dim dtblNominalCodes As New ArrayList
        Dim sDirectory As String = sChartsPath
        Dim drNomCodes As OleDbDataReader = SetupNominalCodes(sOldConnectionString, pChartType, pNominalFormat)
        Dim nominalAccount As New cNominalAccount(sNewConnectionstring)

        Dim sVatCode As String


        Try
        If Not drNomCodes Is Nothing Then
            Do While drNomCodes.Read
                nominalAccount = New cNominalAccount(sNewConnectionstring)
                nominalAccount.AnalysisCode = drNomCodes("Code").ToString
                nominalAccount.ConnectionBroker = sNewConnectionstring
                nominalAccount.Description = drNomCodes("Desc").ToString
                ' Nominal Set and Control Account must hold integer text; a blank or non-numeric
                ' value throws here.
                nominalAccount.NominalSet = (CInt(drNomCodes("Nominal Set").ToString))
                nominalAccount.Group = drNomCodes("Group").ToString
                nominalAccount.SubGroup = drNomCodes("SubGroup").ToString
                nominalAccount.ControlAccount = Integer.Parse(drNomCodes("Control Account").ToString)
                sVatCode = drNomCodes("DefaultVATCode").ToString
                ' A blank DefaultVATCode skips the parse and leaves VATCode at whatever a new
                ' account starts with.
                If sVatCode.Trim.Length > 0 Then
                    nominalAccount.VATCode = Integer.Parse(sVatCode)
                End If
                nominalAccount.IsNew = False
                dtblNominalCodes.Add(nominalAccount)
                nominalAccount.Save()
            Loop
        End If

        Finally
        ' Closes the reader even when a row fails, since it never leaves this method.
        If Not drNomCodes Is Nothing Then
            If Not drNomCodes.IsClosed Then
                drNomCodes.Close()
            End If
        End If
        End Try
        Return dtblNominalCodes
    End Function

#End Region

#Region "Nominal Rates"
    ''' <summary>
    ''' Loads every nominal account already in the new database, then reads rate rows from the old
    ''' one. Each rate is inserted against the AccountID of the account whose AnalysisCode equals
    ''' the row's Code. Rows whose code has no match are skipped. Returns the ArrayList created at
    ''' the start.
    ''' </summary>
    Public Function GetNominalRates(ByVal sOldConnectionString As String, ByVal sNewConnectionstring As String, ByVal pChartType As ChartType, ByVal pNominalFormat As Integer) As ArrayList
        Dim Account As New cNominalAccount(sNewConnectionstring)
        Dim dtblNominalRates As New ArrayList
        Dim oNominalList As New cNominalList()
        oNominalList.Populate(sNewConnectionstring, False)
        Dim sDirectory As String = sChartsPath
        Dim drNomRates As OleDbDataReader = SetupNominalRates(sOldConnectionString, pChartType, pNominalFormat)
        Dim sCode, sChartAbbrev, sDescription As String
        Dim nChartCode As Integer
        Dim bFound As Boolean
        Dim dRate As Double
        Dim i, nNominalID As Integer
        Try
        If Not drNomRates Is Nothing Then
            Do While drNomRates.Read
                sCode = drNomRates("Code").ToString
                dRate = Double.Parse((drNomRates("Percent")).ToString)
                sChartAbbrev = drNomRates("Chart").ToString
                nChartCode = (CInt(drNomRates("Setup Code").ToString))
                sDescription = drNomRates("RateDescription").ToString
                bFound = False
                nNominalID = 0
                i = 0
                ' A linear search in which bFound doubles as the stop flag, set either on a match
                ' or when i reaches Count. With three accounts and a match at index 1, the loop
                ' stops with i at 2 and nNominalID set. With no match, it stops at i = 3 with
                ' nNominalID still 0.
                If oNominalList.Count > 0 Then
                    Do While Not bFound
                        If i < oNominalList.Count Then
                            If oNominalList(i).AnalysisCode = sCode Then
                                bFound = True
                                nNominalID = oNominalList(i).AccountID
                            End If
                            i = i + 1
                        End If
                        If i = oNominalList.Count Then
                            bFound = True
                        End If
                    Loop
                End If
                ' Zero marks "no match", so an account whose AccountID is 0 would also be skipped.
                If nNominalID <> 0 Then
                    SaveNominalRate(sNewConnectionstring, nNominalID, dRate, sDescription)
                End If
            Loop

        End If

        Finally
        If Not drNomRates Is Nothing Then
            If Not drNomRates.IsClosed Then
                drNomRates.Close()
            End If
        End If
        End Try
        Return dtblNominalRates
    End Function


    ''' <summary>
    ''' Inserts one rate through qryInsertRefnominalRate, passing the nominal ID, rate and
    ''' description in that positional order. It is declared without a return type, so it returns
    ''' Object, and the caller here ignores the result.
    ''' </summary>
    Public Function SaveNominalRate(ByVal sConnectionString As String, ByVal nNominalID As Integer, ByVal dRate As Double, ByVal sRateDesc As String)
        Dim bSuccess As Boolean
        Dim RS As OleDbDataReader
        Dim cmd As New OleDbCommand


        cmd.CommandType = CommandType.StoredProcedure
        cmd.CommandText = "qryInsertRefnominalRate"
        cmd.Parameters.Add("pnNominalID", nNominalID)
        cmd.Parameters.Add("pnRate", dRate)
        cmd.Parameters.Add("psRateDesc", sRateDesc)
        RS = dataLayer.ExecuteOLEReader(sConnectionString, cmd)

        If Not RS Is Nothing Then
            If RS.HasRows Then
                bSuccess = True
            Else
                bSuccess = False
            End If
        Else
            bSuccess = False
        End If

        ' Closes any reader dataLayer returned, since no other code holds a reference to it.
        If Not RS Is Nothing Then
            If Not RS.IsClosed Then
                RS.Close()
            End If
        End If
    End Function
#End Region

    ''' <summary>
    ''' Compares the typed character with the Enter key code, 13, which is a carriage return.
    ''' Pressing Enter in the list raises EnterPressed, and the parent reads SelectedChartType for
    ''' the choice.
    ''' </summary>
    Private Sub lbChartTypes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lbChartTypes.KeyPress
        Dim EnterKey As Keys
        EnterKey = Keys.Enter
        If e.KeyChar = Chr(EnterKey) Then
            RaiseEvent EnterPressed()
        End If
    End Sub

   
End Class
