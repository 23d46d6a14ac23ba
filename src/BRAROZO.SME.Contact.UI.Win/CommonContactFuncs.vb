' Provides contact and company actions for the Windows client: opening blank customer, supplier or
' bank detail forms, switching the active company, and creating default bank contacts from nominal
' accounts. An instance holds the application engine, the MDI parent and a windows manager created
' on first use, which every contact form it opens shares. While the instance is alive it handles
' the shared open, new and register/migrate company events. OpenSpecifiedCompany switches company
' in a fixed order: upgrade check, password check through GrantApplicationAccess, load and attach,
' then licence and GUID update. Dispose unhooks the events.
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.Win.WinManager
Imports Brarozo.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Ledger.UI.Win

Public Class CommonContactFuncs

    Private WithEvents m_Events As New Events
    Private m_AppEngine As appEngine
    ''' <summary>
    ''' Copied from the engine's ConnectionBroker only in the constructor and used to build contact
    ''' and ledger objects; OpenSpecifiedCompany does not change it.
    ''' </summary>
    Private m_ConnectionString As String
    Private m_MDIParent As Form
    ''' <summary>
    ''' Created by CreateNewContact on first use and then reused, so every contact form opened here
    ''' goes through one manager; CloseOpenWindows treats Nothing as no open forms.
    ''' </summary>
    Private m_oForms As finWindowsManager
    Private oleDBConn As OleDb.OleDbConnection

#Region "Properties..."
    Public Property WindowsManager() As finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    Public Property AppEngine() As appEngine
        Get
            Return m_AppEngine
        End Get
        Set(ByVal Value As appEngine)
            m_AppEngine = Value
        End Set
    End Property

    Public Property MDIParent() As Form
        Get
            Return m_MDIParent
        End Get
        Set(ByVal Value As Form)
            m_MDIParent = Value
        End Set
    End Property


#End Region

    Public Sub New(ByVal pAppEngine As appEngine, ByVal pMDIParent As Form)
        m_AppEngine = pAppEngine
        m_MDIParent = pMDIParent
        ' With no engine, m_ConnectionString stays Nothing for the life of the instance.
        If Not m_AppEngine Is Nothing Then
            m_ConnectionString = m_AppEngine.ConnectionBroker
        End If

        ' Removing before adding leaves one subscription of each handler for this instance. The
        ' events are reached through the type name, so they hold these delegates until Dispose
        ' removes them.
        RemoveHandler Events.OnOpenCompanyEvent, AddressOf OpenCompany
        RemoveHandler Events.OnNewCompanyEvent, AddressOf NewCompany
        RemoveHandler Events.OnRegisterMigrateCompanyEvent, AddressOf RegisterOrMigrateCompany

        AddHandler Events.OnOpenCompanyEvent, AddressOf OpenCompany
        AddHandler Events.OnNewCompanyEvent, AddressOf NewCompany
        AddHandler Events.OnRegisterMigrateCompanyEvent, AddressOf RegisterOrMigrateCompany

    End Sub

    ''' <summary>
    ''' Opens an empty details form in new-contact mode for the kind of contact whose type matches
    ''' PBObject. The form is bound to a freshly built business object, not to PBObject, which only
    ''' selects the kind.
    ''' </summary>
    Public Sub CreateNewContact(ByVal PBObject As Object)
        Dim oCustomer As New cCustomer(m_ConnectionString)
        Dim oSupplier As New cSupplier(m_ConnectionString)
        Dim oBank As New cBank(m_ConnectionString)
        Dim oContactdetails As New pContactDetails

        If m_oForms Is Nothing Then
            m_oForms = New finWindowsManager(m_MDIParent)
        End If

        oContactdetails.WindowsManager = m_oForms
        oContactdetails.AppEngine = m_AppEngine
        oContactdetails.NewContact = True

        ' Nothing opens no form.
        If PBObject Is Nothing Then
        Else
            ' Matching is by exact runtime type, so an object of a derived type, or of any other
            ' type, opens no form.
            If PBObject.GetType Is oCustomer.GetType Then
                oContactdetails.BusinessObject = oCustomer
                m_oForms.CreateForm(oContactdetails, _
                                        "Customers", _
                                        "Customer", _
                                        GenericForm.genTabs.Advanced, _
                                        GenericForm.genTabs.ShowAllTabs, _
                                        "NO GUID", _
                                        BRAROZO.SME.DuplicateFormTypes.None)
            End If
            If PBObject.GetType Is oSupplier.GetType Then
                oContactdetails.BusinessObject = oSupplier
                m_oForms.CreateForm(oContactdetails, _
                                        "Suppliers", _
                                        "Supplier", _
                                        GenericForm.genTabs.Advanced, _
                                        GenericForm.genTabs.ShowAllTabs, _
                                        "NO GUID", _
                                        BRAROZO.SME.DuplicateFormTypes.None)
            End If
            If PBObject.GetType Is oBank.GetType Then
                oContactdetails.BusinessObject = oBank
                m_oForms.CreateForm(oContactdetails, _
                                     "Banks", _
                                     "Bank", _
                                     GenericForm.genTabs.Advanced, _
                                     GenericForm.genTabs.ShowAllTabs, _
                                     "NO GUID", _
                                     BRAROZO.SME.DuplicateFormTypes.None)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handler for the shared open-company event; shows the company picker without blocking.
    ''' </summary>
    Public Sub OpenCompany()
        Dim oOCF As New OpenExistingCompany

        oOCF.pMDIParent = m_MDIParent
        oOCF.AppEngine = m_AppEngine
        oOCF.Show()
    End Sub

    ''' <summary>
    ''' Returns True when no generic forms are open, or when the user agrees to close them, in which
    ''' case they are closed here first. Returns False if the user declines, and the forms stay
    ''' open.
    ''' </summary>
    Public Function CloseOpenWindows() As Boolean
        Dim MsgBoxResult As MsgBoxResult
        Dim oForm As GenericForm


        'Check if there are forms open and ask user if they would like to continue as this will close them...
        If Not m_oForms Is Nothing Then
            If m_oForms.FormArray.Count > 0 Then
                MsgBoxResult = MsgBox("There are other forms currently open. Would you like to create the company anyway? You will be prompted to save your data.", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, "Other Windows Are Open")
                If MsgBoxResult = MsgBoxResult.Yes Then
                    CloseOpenWindows = True
                    'Now close all windows.
                    m_oForms.CloseAllGenericForms()
                Else
                    Return False
                End If
            Else
                Return True
            End If
        Else
            Return True
        End If

    End Function

    Public Sub NewCompany()
    End Sub

    ''' <summary>
    ''' RegtisterCompany and MigrateCompany both show the same registration form.
    ''' </summary>
    Public Sub RegtisterCompany()
        Call RegisterOrMigrateCompany()
    End Sub

    Public Sub MigrateCompany()
        Call RegisterOrMigrateCompany()
    End Sub

    Public Sub RegisterOrMigrateCompany()
        Dim oRegComp As New RegisterCompany

        oRegComp.AppEngine = m_AppEngine
        oRegComp.Show()
    End Sub

    Public Sub Dispose()

        RemoveHandler Events.OnOpenCompanyEvent, AddressOf OpenCompany
        RemoveHandler Events.OnNewCompanyEvent, AddressOf NewCompany
        RemoveHandler Events.OnRegisterMigrateCompanyEvent, AddressOf RegisterOrMigrateCompany

    End Sub

    ''' <summary>
    ''' Stores dbFile as the last selected company in the normal config file.
    ''' </summary>
    Public Function WriteConfigVals(ByVal dbFile As String)
        Dim cnf As New BRAROZO.SME.Functions.ConfigReaderWriter

        cnf.WriteXMLData("LastCompanySelected", "LastSelection", BRAROZO.SME.Functions.ConfigReaderWriter.ConfigFileType.Normal, dbFile)

    End Function

    ''' <summary>
    ''' Switches the engine to the company at connString. Returns False if the data file upgrade
    ''' throws or the nominal password is refused, and True once the password is accepted.
    ''' </summary>
    Public Function OpenSpecifiedCompany(ByVal connString As String) As Boolean

        Dim companyToAttach As New cCompany(connString)
        Dim company As BRAROZO.SME.Licensing.Company
        Dim oldCompGuid As String
        Dim ver As BRAROZO.Core.DataAccess.UpgradeDatafile
        Dim success As Boolean

        ' Clears the nominal password flag of the currently connected database before the switch;
        ' an empty broker string skips this.
        If Not m_AppEngine Is Nothing Then
            If m_AppEngine.ConnectionBroker = "" Then
            Else
                m_AppEngine.SaveNominalPasswordFlag(m_AppEngine.ConnectionBroker, False)
            End If
        End If
        companyToAttach.Refresh()
        ' With no engine yet, one is built for the target database, so the steps below always have
        ' an engine.
        If m_AppEngine Is Nothing Then
            m_AppEngine = New appEngine(connString, False)
        End If
        m_AppEngine.Licence = New BRAROZO.SME.Licensing.License
        m_AppEngine.Licence.GetLicence(BRAROZO.SME.Licensing.Products.Financials)
        company = New BRAROZO.SME.Licensing.Company
        ' Constructing UpgradeDatafile runs the upgrade check. Only UpgradeException is caught and
        ' shown; other exceptions propagate to the caller.
        Try
            ver = New BRAROZO.Core.DataAccess.UpgradeDatafile(connString)
            success = True
        Catch ex As BRAROZO.SME.Financials.CustomExceptions.UpgradeException
            MsgBox(ex.UserFriendlyErrorMessage, MsgBoxStyle.Exclamation, "Upgrade Error")
            success = False
        End Try
        If success Then
            ' The GUID is swapped before the password prompt and restored if access is refused, so
            ' a failed attempt leaves the previous company's GUID in place.
            oldCompGuid = AppEngine.CompanyGuid
            AppEngine.CompanyGuid = companyToAttach.CompanyGUID
            If GrantApplicationAccess(m_AppEngine, m_MDIParent, connString) Then
                Call m_AppEngine.LoadCompany(connString)
                Call m_AppEngine.AttachCompany(connString, companyToAttach)
                ' The licence and stored GUID are updated only when the attached company is in
                ' Unlock mode; in other modes the method still returns True.
                If m_AppEngine.CurrentCompany.CurrentMode = EditingMode.Unlock Then
                    'Get the license and refresh the company attributes
                    company.CompanyName = m_AppEngine.CurrentCompany.Name
                    ' Takes the text after the last "=" as the data path. For example,
                    ' "Provider=X;Data Source=C:\co.mdb" gives "C:\co.mdb".
                    company.DataPath = connString.Substring(connString.LastIndexOf("=") + 1)
                    company.DataPath = company.DataPath.Substring(0, company.DataPath.Length)
                    company.CompanyStamp = m_AppEngine.CurrentCompany.CompanyGUID
                    m_AppEngine.Licence.TakeLicense(company)

                    ' The company record is refreshed with the current ContactID and then saved
                    ' with the licence stamp as its GUID. The engine is given the same value, so
                    ' both end up holding the stamp.
                    companyToAttach.ContactID = m_AppEngine.CurrentCompany.ContactID
                    companyToAttach.Refresh()
                    companyToAttach.CompanyGUID = company.CompanyStamp
                    companyToAttach.Save()
                    m_AppEngine.CompanyGuid = company.CompanyStamp

                End If
                ' Reached whenever the password was accepted, whatever the editing mode.
                Return True
            Else 'Invalid password...
                OpenSpecifiedCompany = False
                AppEngine.CompanyGuid = oldCompGuid
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' A nominal account may be deleted only when its ledger has no entries and, if a bank account
    ''' is given, that account has no posted transactions. For example, 0 ledger rows with
    ''' TransactionsPosted True gives False.
    ''' </summary>
    Public Function AllowDelete(ByVal iNominalID As Integer, Optional ByVal oBankAcc As cBankAccount = Nothing) As Boolean
        Dim oLdg As New BRAROZO.SME.Ledger.cLedger
        Dim iRecords As Integer
        Dim bDelete As Boolean

        oLdg.Populate(m_ConnectionString, iNominalID, True)

        iRecords = oLdg.Count

        If iRecords > 0 Then
            bDelete = False
        Else
            bDelete = True
        End If

        If bDelete = True Then
            If Not oBankAcc Is Nothing Then
                'Bank account specified. Check the transactions posted flag
                If oBankAcc.TransactionsPosted Then
                    bDelete = False
                Else
                    bDelete = True
                End If
            End If
        End If

        Return bDelete

    End Function


    ''' <summary>
    ''' Creates a bank contact and bank account for each nominal account whose analysis code is one
    ''' of four codes for the chart type and code format. The Brarozo chart ignores the format; a
    ''' Traditional chart uses the four-digit or three-digit set. Any other combination creates
    ''' nothing.
    ''' </summary>
    Public Function CreateDefaultBankAccounts(ByVal pConnectionString As String, ByVal pChartType As BRAROZO.SME.ChartType, ByVal pNominalFormat As Integer)
        Dim oNL As New BRAROZO.SME.Codes.cNominalList
        Dim oNA As BRAROZO.SME.Codes.cNominalAccount

        oNL.Populate(pConnectionString, False)

        For Each oNA In oNL
            If pChartType = BRAROZO.SME.ChartType.BrarozoChart Then
                Select Case oNA.AnalysisCode
                    ' For example, on the Brarozo chart a nominal with code "5300" becomes a bank
                    ' with code "BAC5300".
                    Case "5400", "5300", "5310", "5320"
                        SaveBankDetails(pConnectionString, oNA)
                End Select
            ElseIf pChartType = BRAROZO.SME.ChartType.Traditional And pNominalFormat = BRAROZO.SME.NominalCodeFormat.Four Then
                Select Case oNA.AnalysisCode
                    Case "6400", "6460", "6470", "6480"
                        SaveBankDetails(pConnectionString, oNA)
                End Select
            ElseIf pChartType = BRAROZO.SME.ChartType.Traditional And pNominalFormat = BRAROZO.SME.NominalCodeFormat.Three Then
                Select Case oNA.AnalysisCode
                    Case "6680", "6920", "6930", "6940"
                        SaveBankDetails(pConnectionString, oNA)
                End Select
            End If
        Next
    End Function

    ''' <summary>
    ''' Saves a new bank named after the nominal description, then a bank account on the same
    ''' nominal.
    ''' </summary>
    Private Function SaveBankDetails(ByVal pConnectionString As String, ByVal pNomAcc As BRAROZO.SME.Codes.cNominalAccount)
        Dim oBank As New cBank(pConnectionString)
        Dim oBankAccount As cBankAccount

        With oBank
            .Name = pNomAcc.Description
            .Code = "BAC" & (pNomAcc.AnalysisCode)
            .NominalAccount.AccountID = pNomAcc.AccountID

            .IsNew = True

            .Save()
        End With

        ' The account is linked through the bank's ContactID, which is read after the bank has
        ' been saved.
        oBankAccount = New cBankAccount(pConnectionString)

        With oBankAccount
            .NominalAccount.AccountID = pNomAcc.AccountID
            .NewRecord = True
            .IsNew = True
            .ContactID = oBank.ContactID

            .Save()
        End With

    End Function

    ''' <summary>
    ''' Prompts for the nominal password of the database at sConnectionString and returns the
    ''' checker's result; OpenSpecifiedCompany relies on this to decide whether to attach.
    ''' </summary>
    Public Function GrantApplicationAccess(ByVal appE As appEngine, ByVal parentF As Form, ByVal sConnectionString As String) As Boolean
        Dim oPasswordChecker As New PasswordChecker(appE, parentF)
        Dim bGrant As Boolean

        With oPasswordChecker
            .PasswordType = PasswordType.NominalPassword
            .ConnectionStringToCheck = sConnectionString
            bGrant = (.EnterDatabasePassword)
        End With

        Return bGrant

    End Function

    ''' <summary>
    ''' Joins the non-empty address parts in fixed order, Address1 through Country, each followed by
    ''' ", " when WordWrap is True or by a new line otherwise. For example, Address1 "1 High St",
    ''' Town "Leeds" and the rest empty give "1 High St, Leeds, ". All parts empty gives Nothing.
    ''' </summary>
    Public Function FormatAddress(ByVal Address As cAddress, ByVal WordWrap As Boolean) As String
        Dim FormattedAddress As String

        If Not Address.Address1 = "" Then
            FormattedAddress = FormattedAddress & Address.Address1
            If WordWrap Then
                FormattedAddress = FormattedAddress & ", "
            Else
                FormattedAddress = FormattedAddress & vbNewLine
            End If
        End If
        If Not Address.Address2 = "" Then
            FormattedAddress = FormattedAddress & Address.Address2
            If WordWrap Then
                FormattedAddress = FormattedAddress & ", "
            Else
                FormattedAddress = FormattedAddress & vbNewLine
            End If
        End If
        If Not Address.Address3 = "" Then
            FormattedAddress = FormattedAddress & Address.Address3
            If WordWrap Then
                FormattedAddress = FormattedAddress & ", "
            Else
                FormattedAddress = FormattedAddress & vbNewLine
            End If
        End If
        If Not Address.Town = "" Then
            FormattedAddress = FormattedAddress & Address.Town
            If WordWrap Then
                FormattedAddress = FormattedAddress & ", "
            Else
                FormattedAddress = FormattedAddress & vbNewLine
            End If
        End If
        If Not Address.County = "" Then
            FormattedAddress = FormattedAddress & Address.County
            If WordWrap Then
                FormattedAddress = FormattedAddress & ", "
            Else
                FormattedAddress = FormattedAddress & vbNewLine
            End If
        End If
        If Not Address.Postcode = "" Then
            FormattedAddress = FormattedAddress & Address.Postcode
            If WordWrap Then
                FormattedAddress = FormattedAddress & ", "
            Else
                FormattedAddress = FormattedAddress & vbNewLine
            End If
        End If
        If Not Address.Country = "" Then
            FormattedAddress = FormattedAddress & Address.Country
            If WordWrap Then
                FormattedAddress = FormattedAddress & ", "
            Else
                FormattedAddress = FormattedAddress & vbNewLine
            End If
        End If

        Return FormattedAddress
    End Function

End Class
