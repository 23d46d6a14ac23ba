' Lets the user pick a company database file, checks it and opens it through the shared
' company-opening helper. On Load the form compares the licence's company limit with the
' registered companies, and either closes itself or joins the MDI parent supplied through
' pMDIParent. On OK the typed path is checked for existence, a backup extension and
' virtualisation. The central register (bk.dat under CentralDBPath) is then re-pointed at the
' file, and the Jet version check decides whether the company is opened. CentralDBPath reads
' Common.XML and writes a default location when it finds none.
Option Explicit On 

Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Functions
Imports Brarozo.SME.Financials.BusinessLogic
Imports System.Data.OleDb
Imports System.IO
Imports BRAROZO.SME.Licensing

Public Class OpenExistingCompany
    ''' <summary>
    ''' Last chosen database path. Browse sets it, and OK sets it again only when the file proves to
    ''' be a new-format database.
    ''' </summary>
    Public m_dbFile As String
    ''' <summary>
    ''' Passed to CommonContactFuncs when opening, and read at Load for its ConnectionBroker, so it
    ''' must be assigned through AppEngine before the form is shown.
    ''' </summary>
    Public m_AppEngine As appEngine
    Private m_ConnectionString As String
    Private m_Events As New Events
    ''' <summary>
    ''' Backing value for CentralDBPath. The getter recomputes it on every read, so a value given to
    ''' the setter is replaced at the next Get.
    ''' </summary>
    Private pCentralDBPath As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click


        ' enlargerings til søgning processen
        Dim fd As New System.Windows.Forms.OpenFileDialog

        'the database is no longer stored in the program folder
        fd.InitialDirectory = Environment.SpecialFolder.Personal

        ' The .ACC filter comes first, so it is the one selected when the dialog opens.
        fd.Filter = "Bookkeeping Company Files (*.ACC)|*.ACC|Bookkeeping Accountant Files (*.ACR)|*.ACR|All Files (*.*)|*.*"


        ' If the user cancels, FileName stays empty, so the check below leaves the current path
        ' and text box as they were.
        fd.ShowDialog()


        If fd.FileName <> "" Then
            m_dbFile = fd.FileName
            txtPathFilename.Text = m_dbFile
        End If

    End Sub
    ''' <summary>
    ''' Y or y gives True and N or n gives False. Any other value, including Nothing, falls out of
    ''' the Select and returns the Boolean default, False.
    ''' </summary>
    Private Function ConvertToBoolean(ByVal pValue As String) As Boolean
        Select Case pValue
            Case "Y", "y"
                Return True
            Case "N", "n"
                Return False
        End Select


    End Function

    ''' <summary>
    ''' Returns the text after the last backslash. For "C:\Data\Shop.ACC", InStrRev gives 8 and the
    ''' length is 16, so Mid(s, 9, 8) is "Shop.ACC". With no backslash, InStrRev is 0 and the whole
    ''' string comes back.
    ''' </summary>
    Public Function GetFilename(ByVal sFullFilename As String)
        Dim sPathSeparator As String
        sPathSeparator = "\"
        GetFilename = Mid(sFullFilename, InStrRev(sFullFilename, sPathSeparator) + 1, Len(sFullFilename) - InStrRev(sFullFilename, sPathSeparator))
    End Function
    ''' <summary>
    ''' Keeps everything up to and including the last backslash, so "C:\Data\Shop.ACC" gives
    ''' "C:\Data\". With no backslash the length is 0 and the result is empty.
    ''' </summary>
    Public Function GetPath(ByVal sFullFilename As String) As String
        GetPath = Mid(sFullFilename, 1, InStrRev(sFullFilename, "\"))
    End Function

    Public Property CentralDBPath() As String
        Get

            Dim pathfound As Boolean = True
            Dim path As String
            path = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            path = path.Insert(path.Length, "\\")
            path = path.Insert(path.Length, System.Windows.Forms.Application.CompanyName)
            path = path.Insert(path.Length, "\\")
            path = path.Insert(path.Length, "Common.XML")

            If Not System.IO.File.Exists(path) Then
                pathfound = False
                pCentralDBPath = Nothing
            End If

            If pathfound = True Then
                Dim doc As New System.Xml.XmlDocument
                doc.Load(path)
                Dim configurationNodes As System.Xml.XmlNodeList = doc.GetElementsByTagName("configuration")
                Dim i As Integer
                i = 0
                pCentralDBPath = Nothing

                For i = 0 To configurationNodes.Count - 1
                    ' Only the first child of each configuration element is examined. When several
                    ' elements match, the last one wins.
                    If configurationNodes.Item(i).ChildNodes.Item(0).Name = "CommonFilesLocation" Then
                        pCentralDBPath = configurationNodes.Item(i).ChildNodes.Item(0).InnerXml
                    End If

                Next i
            End If

            ' In VB a Nothing string compares equal to "", so this branch also runs when
            ' Common.XML is missing or has no CommonFilesLocation entry. The default folder is
            ' saved through ConfigReaderWriter so that later reads can find it.
            If pCentralDBPath = "" Then
                Dim s As String
                Dim cnfg_file As New Functions.ConfigReaderWriter
                s = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                s = s.Insert(s.Length, "\\")
                s = s.Insert(s.Length, System.Windows.Forms.Application.CompanyName)
                s = s.Insert(s.Length, "\\")


                cnfg_file.WriteXMLData("configuration", "CommonFilesLocation", Functions.ConfigReaderWriter.ConfigFileType.CommonFile, s)

                pCentralDBPath = System.String.Concat("", s, "")
            End If
            ' Substring from 0 for the full length returns the whole path unchanged.
            Return pCentralDBPath.Substring(0, pCentralDBPath.Length)
        End Get
        Set(ByVal Value As String)
            pCentralDBPath = Value
        End Set
    End Property

    Private Sub txtPathFilename_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPathFilename.Leave

    End Sub
    Private Sub btnOpenCompany_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim fncs As Functions.Functions
        Dim dbType As Functions.Functions.DatabaseType

        fncs = New Functions.Functions
        ' An empty text box does nothing at all, with no message.
        If txtPathFilename.Text <> "" Then
            If Not System.IO.File.Exists(txtPathFilename.Text) Then
                txtPathFilename.SelectionStart = 0
                txtPathFilename.SelectionLength = Len(txtPathFilename.Text)
                MsgBox("The path you have specified is invalid. Please re-check the path and filename to make sure it is valid", MsgBoxStyle.Exclamation, "Invalid Path Or Filename")
                txtPathFilename.Focus()
            Else
                'check file is not a backup file
                If txtPathFilename.Text.EndsWith(".FBF") Then
                    ' EndsWith here is case-sensitive, so only an upper-case .FBF name is
                    ' rejected. Exit Sub skips every later check.
                    txtPathFilename.SelectionStart = 0
                    txtPathFilename.SelectionLength = Len(txtPathFilename.Text)
                    MsgBox("The file you have specified is a backup of an existing database, this file must be restored before it can be loaded", MsgBoxStyle.Critical)
                    txtPathFilename.Focus()
                    Exit Sub
                End If


                'does the file exist on a vista removable drive
                If VirtualisationTests.TestVirtualisation(CStr(Path.GetDirectoryName(txtPathFilename.Text))) = False Then

                    ' The register is updated before the version check, so it is re-pointed even
                    ' when the file later proves old or invalid.
                    UpdatePath(txtPathFilename.Text)

                    dbType = fncs.VerifyOldDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & txtPathFilename.Text) ' verifies the database version: 0=old, 1=new, 2=incorrect format
                    Select Case dbType
                        Case Functions.Functions.DatabaseType.NewDatabase
                            m_dbFile = txtPathFilename.Text

                            Dim sConn As String
                            Me.Close()
                            sConn = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source="
                            sConn = sConn & m_dbFile

                            ' fire the db selection here.
                            Dim _OpenSpecifiedCompany As CommonContactFuncs
                            ' The helper gets the application engine and this form's ParentForm.
                            _OpenSpecifiedCompany = New CommonContactFuncs(Me.m_AppEngine, Me.ParentForm)
                            Me.Cursor = Cursors.WaitCursor
                            m_Events.FireUpdateStatusBar("Opening Company...please wait.", StatusBarPanels.Panel1)
                            ' Only a successful open writes the config values and raises
                            ' CompanySelection with the same connection string. The cursor and
                            ' status bar are reset, and the helper disposed, whatever the outcome.
                            If _OpenSpecifiedCompany.OpenSpecifiedCompany(sConn) Then
                                _OpenSpecifiedCompany.WriteConfigVals(m_dbFile)
                                m_Events.FireCompanySelection(sConn)
                            End If
                            Me.Cursor = Cursors.Default
                            m_Events.FireUpdateStatusBar("", StatusBarPanels.Panel1)
                            _OpenSpecifiedCompany.Dispose()
                            _OpenSpecifiedCompany = Nothing

                        Case Functions.Functions.DatabaseType.InvalidFile

                            MsgBox("This file cannot be identified as a valid BRAROZO Bookeeping file,  Please re-check the path and filename to make sure it is valid", MsgBoxStyle.Information, "Invalid File")
                            ' Focus returns to the path box so the user can correct the entry.
                            txtPathFilename.Focus()

                        Case Functions.Functions.DatabaseType.OldDatabase

                            MsgBox("This file is in the old format, please use the upgrade company option to open this file", MsgBoxStyle.Information, "Old Database")
                            ' Old-format files are not opened here. Focus returns to the path box.
                            txtPathFilename.Focus()

                    End Select
                Else
                    'file is not a vista jet file
                    Functions.Functions.VistaFileOpenAccessDeniedMessage(txtPathFilename.Text)
                End If
            End If
        End If


    End Sub


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' ændring til den nye cancel process
        Me.Cursor = Cursors.Default
        Me.Close()

    End Sub


    ''' <summary>
    ''' Finds the CompanyDetails row in the central register whose stored file name matches this
    ''' file's name, then rewrites that company's FilePath to the new full path. A company file that
    ''' was moved or copied elsewhere is therefore re-pointed to where it was opened from.
    ''' </summary>
    Private Sub UpdatePath(ByVal path As String)
        Dim objConnection As OleDbConnection
        Try
            Dim objCommand As OleDbCommand
            Dim sExistingCompanyName As String
            Dim sConn As String
            sConn = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source="
            ' CentralDBPath is used as a prefix for "bk.dat", so it has to end with a path
            ' separator.
            sConn = sConn.Insert(sConn.Length, CentralDBPath)
            sConn = sConn.Insert(sConn.Length, "bk.dat")
            sConn = sConn.Insert(sConn.Length, "")
            sConn = sConn.Insert(sConn.Length, ";Jet OLEDB:Database Password=YOUR_DB_PASSWORD")
            objConnection = New OleDbConnection(sConn)
            objCommand = New OleDbCommand
            objCommand.Connection = objConnection
            objCommand.CommandType = CommandType.Text
            Dim reader As OleDbDataReader
            Dim filename As String
            filename = System.IO.Path.GetFileName(path)
            ' LIKE with % on both sides matches any stored FilePath that contains the file name,
            ' so "Shop.ACC" also matches "D:\Old\MyShop.ACC"; only a row whose file is named
            ' "Shop.ACC" is taken below.
            objCommand.CommandText = "Select * from CompanyDetails where FilePath like ?"
            objCommand.Parameters.AddWithValue("@FilePath", "%" & filename & "%")
            objConnection.Open()
            reader = objCommand.ExecuteReader()
            While reader.Read()
                ' The comparison ignores case. If several rows match, the last one read supplies
                ' the company name.
                If String.Compare(System.IO.Path.GetFileName(Convert.ToString(reader("FilePath"))), filename, True) = 0 Then
                    sExistingCompanyName = Convert.ToString(reader("CompanyName"))
                End If
            End While

            ' Closing the connection also ends the open reader, which has to happen before the
            ' same command is reused for the update.
            objConnection.Close()
            ' An unassigned string is Nothing, which equals vbNullString, so no matching row means
            ' no update.
            If sExistingCompanyName <> vbNullString Then
                objConnection.Open()

                objCommand.Parameters.Clear()
                ' Every row carrying that company name gets the new path.
                objCommand.CommandText = "Update CompanyDetails set FilePath=? where CompanyName=?"
                objCommand.Parameters.AddWithValue("@FilePath", path)
                objCommand.Parameters.AddWithValue("@CompanyName", sExistingCompanyName)
                Dim rowseffected As Integer
                rowseffected = objCommand.ExecuteNonQuery()
                objConnection.Close()
            Else
                objConnection.Close()

            End If

        Catch ex As Exception
            ' Any failure while updating the register is swallowed, so opening the company carries
            ' on regardless. A failure before the connection is made leaves none to close.
            If objConnection IsNot Nothing Then objConnection.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Holds the engine that Load and the OK handler depend on.
    ''' </summary>
    Property AppEngine() As appEngine
        Get
            Return m_AppEngine
        End Get

        Set(ByVal Value As appEngine)
            m_AppEngine = Value

        End Set
    End Property
    Private Sub OpenExistingComp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Context sensitive help has been added as per BugId:353
        Me.HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
        Dim _licence As New BRAROZO.SME.Licensing.License
        _licence.GetLicence(1)
        ' Loads the companies registered under this licence, so their count can be compared with
        ' the limit.
        _licence.Companies.Populate(_licence.LicenceID)
        ' The comparison is strict: with Limit1 = 5, four registered companies let the form open,
        ' while five close it.
        If _licence.Limit1 > _licence.Companies.Count Then

            ' pMDIParent has to be set before the form is shown for it to appear inside the MDI
            ' parent.
            Me.MdiParent = m_MDIParent

            If Not m_AppEngine Is Nothing Then
                ' m_ConnectionString is only ever set here, and only when an application engine
                ' was supplied.
                m_ConnectionString = m_AppEngine.ConnectionBroker
            End If
            Me.StartPosition = FormStartPosition.CenterScreen
        Else
            ' Style 16 shows the critical icon. Chr(13) breaks the message into lines.
            MsgBox("Your licence only allows the creation of " & _licence.Limit1.ToString & " companies" + Chr(13) + "This number of companies have been registered already, Please contact BRAROZO Sales" + Chr(13) + " on 0800 000 0000 to extend the licence limit", 16, "Licence limit reached")
            Me.Close()

        End If
    End Sub
    ''' <summary>
    ''' Supplies the MDI parent that Load assigns to MdiParent.
    ''' </summary>
    Public Property pMDIParent() As System.Windows.Forms.Form
        Get
            Return m_MDIParent
        End Get
        Set(ByVal Value As System.Windows.Forms.Form)
            m_MDIParent = Value
        End Set
    End Property

    ''' <summary>
    ''' Stays Nothing until pMDIParent is assigned.
    ''' </summary>
    Private m_MDIParent As System.Windows.Forms.Form
End Class
