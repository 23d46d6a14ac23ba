Option Explicit On 

Imports BRAROZO.SME.Licensing
Imports BRAROZO.SME
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Codes
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME.Financials.Win.Events

Partial Public Class CompanyDetails
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private WithEvents m_Events As Financials.Win.Events.Events = New Financials.Win.Events.Events

#End Region

    Private m_CompanyObj As cCompany
    Private m_AppEngine As appEngine
    Private m_ConnectionString As String
    Private m_oForms As finWindowsManager

    Private originalText As String
    Private m_Saving As Boolean

    ''' <summary>
    ''' Optional. When it is absent, VAT validation cannot block closing the window.
    ''' </summary>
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
            If Not m_AppEngine Is Nothing Then
                ' The connection string follows AppEngine whenever AppEngine is set, and Load sets
                ' it again.
                m_ConnectionString = m_AppEngine.ConnectionBroker
            End If
        End Set
    End Property

    Public Property BusinessObject() As cCompany
        Get
            Return m_CompanyObj
        End Get
        Set(ByVal Value As cCompany)
            m_CompanyObj = Value
        End Set
    End Property

    ''' <summary>
    ''' Every TextChanged handler pushes the new value straight into m_CompanyObj. The object
    ''' therefore mirrors the screen at all times, and it must exist before any text is set.
    ''' </summary>
    Private Sub txtEmail_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEmail.TextChanged

        m_CompanyObj.Email = Me.txtEmail.Text
        m_Events.FireContactDetailsAltered(ContactDetail.Email, txtEmail.Text)

    End Sub

    Private Sub txtFax_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFax.TextChanged

        m_CompanyObj.Fax = Me.txtFax.Text
        m_Events.FireContactDetailsAltered(ContactDetail.Fax, txtFax.Text)

    End Sub

    Private Sub txtPrimaryContact_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPrimaryContact.TextChanged

        m_CompanyObj.PrimaryContact = Me.txtPrimaryContact.Text
        m_Events.FireContactDetailsAltered(ContactDetail.ADDRESS_CONTACT, txtPrimaryContact.Text)

    End Sub

    Private Sub txtTelephone_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTelephone.TextChanged

        m_CompanyObj.Telephone = Me.txtTelephone.Text
        m_Events.FireContactDetailsAltered(ContactDetail.Tel, txtTelephone.Text)

    End Sub

    Private Sub txtWebsite_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWebsite.TextChanged

        m_CompanyObj.Web = Me.txtWebsite.Text

    End Sub

    Private Sub ucmbEECCodes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucmbEECCodes.TextChanged

        m_CompanyObj.EECCode.Code = ucmbEECCodes.Text

    End Sub

    ''' <summary>
    ''' A failed VAT check does not set e.Cancel, so focus can still leave the box. The only thing
    ''' that stops the user is the DoNotCloseCurrentForm flag set through StopProcesses. The text is
    ''' copied to m_CompanyObj before the check, so an invalid number is still held on the object.
    ''' </summary>
    Private Sub txtVatRegNo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtVatRegNo.Validating

        m_CompanyObj.VATNumber = Me.txtVatRegNo.Text
        ValidateVatRegNo(Me.txtVatRegNo.Text)

    End Sub

    ''' <summary>
    ''' Falls back to the default False when the number is rejected, because only the success
    ''' branches assign the result.
    ''' </summary>
    Private Function ValidateVatRegNo(ByVal sVatRegNo As String) As Boolean

        'Checks that the vat number is valid

        Dim objFunctions As New Functions.Functions

        If sVatRegNo <> "" Then
            ' Validity depends on the EC code currently shown in ucmbEECCodes. The number is
            ' checked only when txtVatRegNo is validated, not when the EC code changes. An empty
            ' VAT number is always accepted.
            If objFunctions.ValidateVATCode(sVatRegNo, ucmbEECCodes.Text) = False Then
                MsgBox("The VAT number you entered is not valid for the country selected", MsgBoxStyle.Information, "Invalid VAT Number")
                txtVatRegNo.Focus()
                StopProcesses()
            Else
                ValidateVatRegNo = True
                'If the code validates successfully, make sure processes are enabled
                EnableProcesses()
            End If
        Else
            ValidateVatRegNo = True
            EnableProcesses()

        End If

    End Function

    ''' <summary>
    ''' Without a WindowsManager this does nothing, so an invalid VAT number will not keep the
    ''' window open.
    ''' </summary>
    Private Function StopProcesses()
        'Disables any child windows etc so that the user is forced to
        'correct the invalid data, should disable first any processes
        'as nothing can run anyway

        If Not m_oForms Is Nothing Then
            m_oForms.DoNotCloseCurrentForm = True
        End If

    End Function

    Private Function EnableProcesses()
        'Enables processes that can only be enabled when data valid
        'i.e. after password validated

        If Not m_oForms Is Nothing Then
            m_oForms.DoNotCloseCurrentForm = False
        End If

    End Function

    Private Sub txtVatRegNo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVatRegNo.TextChanged

        m_CompanyObj.VATNumber = Me.txtVatRegNo.Text

    End Sub

    Private Sub ucmbRepCurrCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucmbRepCurrCode.TextChanged

        m_CompanyObj.ReportingCurrency.CurrencyCode = ucmbRepCurrCode.Text

    End Sub

    Private Sub ucmbTransCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucmbTransCode.TextChanged

        m_CompanyObj.TransactionCurrency.CurrencyCode = ucmbTransCode.Text

    End Sub

    Private Sub txtCompanyName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCompanyName.Enter

        Me.txtCompanyName.SelectAll()

    End Sub

    Private Sub txtEmail_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEmail.Enter

        Me.txtEmail.SelectAll()

    End Sub

    Private Sub txtFax_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFax.Enter

        Me.txtFax.SelectAll()

    End Sub

    Private Sub txtPrimaryContact_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPrimaryContact.Enter

        Me.txtPrimaryContact.SelectAll()

    End Sub

    Private Sub txtTelephone_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTelephone.Enter

        Me.txtTelephone.SelectAll()

    End Sub

    Private Sub txtWebsite_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWebsite.Enter

        Me.txtWebsite.SelectAll()

    End Sub

    Private Sub ucmbEECCodes_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucmbEECCodes.Enter

    End Sub

    Private Sub txtVatRegNo_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVatRegNo.Enter

        Me.txtVatRegNo.SelectAll()

    End Sub

    Private Sub ucmbRepCurrCode_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucmbRepCurrCode.Enter

    End Sub

    Private Sub ucmbTransCode_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucmbTransCode.Enter

    End Sub

    Private Sub CompanyDetails_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed

        RemoveHandlers()

    End Sub

    Private Sub RemoveHandlers()

        ' OnSaveCompanyEvent is shared, not tied to this instance. Unless the handler is removed
        ' on dispose, a closed screen would keep answering every save.
        RemoveHandler Financials.Win.Events.Events.OnSaveCompanyEvent, AddressOf SaveCompany

    End Sub

    ''' <summary>
    ''' BusinessObject must be set before the control loads, because m_CompanyObj is read here and
    ''' in FillExistingDetails. AppEngine may be missing at this point; the connection string then
    ''' falls back to the company object's own broker.
    ''' </summary>
    Private Sub CompanyDetails_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'the following line handles the saveclient event raised when the
        'save toolbar button is clicked. This allows for code solidarity if 
        'the user clicks the toolbar buttons or presses ctrl-s etc.

        AddHandler Financials.Win.Events.Events.OnSaveCompanyEvent, AddressOf SaveCompany

        'set the help provider
        Me.HelpProvider1.HelpNamespace = System.Windows.Forms.Application.StartupPath & "\bkhelp.chm"
        ' The address control shares this company object, so addresses it saves belong to the same
        ' record.
        Me.CompactAddress.BusinessObject = m_CompanyObj

        If Not m_AppEngine Is Nothing Then
            m_ConnectionString = m_AppEngine.ConnectionBroker
        Else
            m_ConnectionString = m_CompanyObj.ConnectionBroker
        End If

        'New lookupcodes object to allow connection to database
        Dim oLookupCodes As cLookupCodes
        'Object to hold currencies information
        Dim CurrencyListObj As cCurrencyList
        Dim counter As Integer

        'Object to hold Eec codes information
        Dim EECListObj As cECList = New cECList
        CurrencyListObj = New cCurrencyList

        'List to hold currencies information
        'List to hold EecCodes
        Dim AList As ArrayList

        'Paths object to retrieve WindowsDataPath
        Dim PathsObj As DataPaths = New DataPaths

        'Get licence object for validating licence
        Dim oLicence As License
        oLicence = New License
        oLicence.GetLicence(1)

        'Instantaitates Lookupcodes with connection string so that it can connect to the database
        oLookupCodes = New cLookupCodes(m_ConnectionString)

        'Get all of the intracommunoty codes for dataset
        'Makes an arraylist
        AList = New ArrayList

        If Not oLookupCodes.ECCodes Is Nothing Then

            'Makes an EC code list from the list obtained from lookups
            EECListObj = oLookupCodes.ECCodes

            'Initialises counter and loops for each of the items in the EC code list
            counter = 0
            ' The EC list is copied into an ArrayList, which is used as the combo's DataSource. If
            ' ECCodes is Nothing the combo stays unbound, and FillExistingDetails still sets its
            ' text.
            For counter = 0 To EECListObj.Count - 1
                'add each object to the array list
                AList.Add(EECListObj(counter))
            Next

            'set datasource
            Me.ucmbEECCodes.DataSource = Alist

            'link to valuemember and displaymember
            Me.ucmbEECCodes.ValueMember = "Code"
            Me.ucmbEECCodes.DisplayMember = "Code"

            'Setup columns with valid styles - This does not appear to be happening by itself.
            If Me.ucmbEECCodes.DisplayLayout.Bands(0).Columns.Count > 0 Then
                Me.ucmbEECCodes.DisplayLayout.Bands(0).Columns("Code").Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate
            End If

            'Hides all the columns apart from those that need to be shown
            With Me.ucmbEECCodes.DisplayLayout
                counter = 0
                While counter < .Bands(0).Columns.Count
                    If .Bands(0).Columns(counter).Key <> "Code" Then
                        .Bands(0).Columns(counter).Hidden = True
                    End If
                    counter = counter + 1
                End While

                'Changes the layout so that it looks reasonable

                .Override.CellSpacing = 0
                .Override.CellPadding = 0

                .Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
                .Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None

            End With
        End If

        'For the currency dropdowns
        'Resets counter to 0 and makes a new array list
        counter = 0

        AList = New ArrayList

       
            ' Get the currencies, make an arraylist and add them
            If Not oLookupCodes.Currencies Is Nothing Then

                CurrencyListObj = oLookupCodes.Currencies

                While counter < CurrencyListObj.Count

                    AList.Add(CurrencyListObj(counter))
                    counter += 1

                End While

                'Adds the datasource to the ultragrid. Links the valuemember
                'and displaymember to their appropriate columns. Gets Infragistics
                'To sort the columns
                'Also removes unwanted columns and styles the columns slightly oddly
                'to make everything look a bit nicer.

                Me.ucmbRepCurrCode.DataSource = AList
                ' Both currency combos are bound to the same ArrayList instance.
                Me.ucmbTransCode.DataSource = AList

                Me.ucmbRepCurrCode.ValueMember = "CurrencyCode"
                Me.ucmbRepCurrCode.DisplayMember = "CurrencyCode"

                Me.ucmbTransCode.ValueMember = "CurrencyCode"
                Me.ucmbTransCode.DisplayMember = "CurrencyCode"

                'Setup columns with valid styles
                If Me.ucmbRepCurrCode.DisplayLayout.Bands(0).Columns.Count > 0 Then
                    Me.ucmbRepCurrCode.DisplayLayout.Bands(0).Columns("CurrencyCode").Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate
                End If

                'make all columns invisible except the ones we want to show
                With Me.ucmbRepCurrCode.DisplayLayout
                    counter = 0
                    While counter < .Bands(0).Columns.Count
                        If .Bands(0).Columns(counter).Key <> "CurrencyCode" Then
                            .Bands(0).Columns(counter).Hidden = True
                        End If
                        counter = counter + 1
                    End While

                    'wee bit of formatting

                    .Override.CellSpacing = 0
                    .Override.CellPadding = 0

                    .Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
                    .Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None

                End With

                If Me.ucmbTransCode.DisplayLayout.Bands(0).Columns.Count > 0 Then
                    Me.ucmbTransCode.DisplayLayout.Bands(0).Columns("CurrencyCode").Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate
                End If

                With Me.ucmbTransCode.DisplayLayout
                    counter = 0
                    While counter < .Bands(0).Columns.Count
                        If .Bands(0).Columns(counter).Key <> "CurrencyCode" Then
                            .Bands(0).Columns(counter).Hidden = True
                        End If
                        counter = counter + 1
                    End While

                    .Override.CellSpacing = 0
                    .Override.CellPadding = 0

                    .Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
                    .Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None

                End With
            End If


        'Sets maximum string lengths for textboxes
        Me.txtCompanyName.MaxLength = 50
        ' These limits replace the designer values at load time, for example email 255 becomes 55
        ' and fax 35 becomes 20.
        Me.txtEmail.MaxLength = 55
        Me.txtFax.MaxLength = 20
        Me.txtPrimaryContact.MaxLength = 50
        Me.txtTelephone.MaxLength = 20
        Me.txtWebsite.MaxLength = 100

        'puts any values that already exist into the textboxes

        FillExistingDetails()
        Me.txtCompanyName.SelectAll()
        Me.txtCompanyName.Focus()

        'The following line seems to be essential, even though it shouldn't be.
        Me.txtCompanyName.Focus()

    End Sub

    Private Sub txtCompanyName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCompanyName.TextChanged

        m_CompanyObj.Name = txtCompanyName.Text
        ' Modified tracks whether the text differs from the name loaded at start. Typing the
        ' original name back clears it, so SaveCompany skips the licence prompt.
        If originalText = txtCompanyName.Text Then
            txtCompanyName.Modified = False
        Else
            txtCompanyName.Modified = True
        End If

    End Sub

    'Save Event
    'if it entered into but not made any differences to an existingCompany then it does no harm to save again

    Private Sub SaveCompany()

        Dim obj_Company As BRAROZO.SME.Licensing.Company
        Dim oCompany As cCompany
        Dim StringValidate As BRAROZO.SME.Controls.Extended.StringValidation

        'check that the text box does not equal null otherwise cancel the return

        If String.Compare(txtCompanyName.Text, "") = 0 Then
            ' The warning icon is shown only while the modal message box is open. A name made only
            ' of spaces passes this check.
            Me.CompanyNameWarning.Visible = True
            MsgBox("Company name must not be blank.  Please enter a valid company name.", MsgBoxStyle.Information, "Company Name Required")
            Me.CompanyNameWarning.Visible = False
            txtCompanyName.Focus()
            Exit Sub
        End If

        m_Saving = True

        StringValidate = New Controls.Extended.StringValidation(Me)

        ' An email that fails IsEmail stops the save before anything, including addresses, is
        ' written.
        If (Not StringValidate.IsEmail(txtEmail.Text)) Then
            txtFax.Focus()
            Exit Sub
        End If

        ' Pending address edits are saved first. GetAddresses then reloads the list so the
        ' default-address step below sees them.
        If Not Me.CompactAddress Is Nothing Then
            If Me.CompactAddress.m_SaveMode Then
                Me.CompactAddress.SaveAddress()
            End If
        End If
        m_CompanyObj.GetAddresses()
        'Checks that if we are allowed only 1 company that the user is only
        'allowed to update the w_licence table if they have entered a 
        'new licence.
        If txtCompanyName.Modified Then
            Dim le As License
            le = New License
            le.GetLicence(1)

            ' The new-licence prompt appears only when the licence allows a single company.
            If le.Limit1 = 1 Then

                If MsgBox("Changing a company name when your licence only allows 1 company will require a new licence" + ChrW(13) + ChrW(10) + "To carry out this change the new licence must be enetered now" + ChrW(13) + ChrW(10) + "Do you wish to enter the new licence now?", 4, "New licence required") = MsgBoxResult.Yes Then
                    Dim oLicEntry As LicEntry
                    oLicEntry = New LicEntry
                    ' The typed name is placed on the licence before the entry dialog opens.
                    le.CompanyName = txtCompanyName.Text
                    oLicEntry.LicenceEntry1.Licence = le
                    oLicEntry.ShowDialog()
                    ' Both the local licence and AppEngine's licence are re-read. The name saved
                    ' is whatever the reloaded licence holds, which overwrites the typed text.
                    le.GetLicence(1)
                    AppEngine.Licence.GetLicence(1)
                    Me.txtCompanyName.Text = le.CompanyName
                    Me.m_CompanyObj.Name = le.CompanyName
                Else
                    ' Declining the prompt restores the loaded name. Setting the text fires
                    ' TextChanged, which clears Modified because the text now equals originalText.
                    Me.txtCompanyName.Text = Me.originalText
                    Me.m_CompanyObj.Name = Me.originalText
                End If

            End If
        End If


        ' BusinessObject returns m_CompanyObj, so this saves the object every handler has been
        ' updating.
        BusinessObject.Save()
        'If There is an address set to default and this is not set as the 
        'default address for the company then do it.
        If m_CompanyObj.Addresses.Count > 0 AndAlso m_AppEngine.CompanyDefaultsList.defaultAddressId = "0" Then
            m_AppEngine.CurrentCompany.addressId = CType(m_CompanyObj.Addresses.Item(0), cAddress).AddressID.ToString
        Else
            m_AppEngine.CurrentCompany.addressId = m_AppEngine.CompanyDefaultsList.defaultAddressId
        End If

        'Updates the w_Licence table
        If Not m_AppEngine Is Nothing Then
            ' Only the first licence entry whose stamp matches the current company GUID is
            ' renamed, and it takes the box's final text. Lists and overview are refreshed for
            ' that entry only.
            For Each obj_Company In m_AppEngine.Licence.Companies
                If obj_Company.CompanyStamp = m_AppEngine.CompanyGuid Then
                    obj_Company.CompanyName = txtCompanyName.Text
                    m_AppEngine.Licence.UpdateCompany(obj_Company)
                    m_AppEngine.CurrentCompany.Refresh()
                    m_Events.FireRefreshCompanyListEvent()
                    m_Events.FireRefreshCompanyOverviewEvent(Me.AppEngine)
                    Exit For
                End If
            Next
        End If

        ' When the control is hosted without a parent form, it stays open after saving.
        If Not ParentForm Is Nothing Then
            Me.ParentForm.Close()
        End If

    End Sub

    Private Sub FillExistingDetails()

        Me.originalText = m_CompanyObj.Name
        Me.txtCompanyName.Text = Me.m_CompanyObj.Name
        Me.txtEmail.Text = m_CompanyObj.Email
        Me.txtFax.Text = m_CompanyObj.Fax

        Me.txtPrimaryContact.Text = m_CompanyObj.PrimaryContact
        Me.txtTelephone.Text = m_CompanyObj.Telephone
        Me.txtVatRegNo.Text = m_CompanyObj.VATNumber
        Me.txtWebsite.Text = m_CompanyObj.Web
        Me.ucmbEECCodes.Text = m_CompanyObj.EECCode.Code
        Me.ucmbRepCurrCode.Text = m_CompanyObj.ReportingCurrency.CurrencyCode
        Me.ucmbTransCode.Text = m_CompanyObj.TransactionCurrency.CurrencyCode

    End Sub

    Private Sub txtCompanyName_TextChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCompanyName.TextChanged

    End Sub
End Class
