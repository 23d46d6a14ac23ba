' Edits a cCompany in a user control: setting Company fills the text boxes and the EC code combo
' from that object, and each later edit writes straight back into the same object. Populate
' detaches the handlers that AddHandlers attaches, copies the values into the controls, then
' reattaches them. Contact, telephone, email and fax edits go to both the company and its first
' address, while the invoice address boxes write only to that first address, which the Company
' setter and CreateAddress make sure exists. The public ValidateData checks the name, VAT number
' and website, and several edits raise change events for the host.
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Contact
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME.Functions

Public Class CompanyDetailsEditor
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()


        ' The EC code list comes from the lookup codes at the defaults path and is bound once
        ' here. Both ValueMember and DisplayMember are Code, so Populate can select an entry by
        ' assigning the code string to SelectedValue.
        Dim mLUC As New cLookupCodes(New DataPaths().DefaultsPath, True)
        ECCodes.DataSource = mLUC.ECCodes
        ECCodes.ValueMember = "Code"
        ECCodes.DisplayMember = "Code"
        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region


#Region "Events"

#Region "all handled by editor"

    Public Event CompanyChanged As EventHandler
    Public Event ContactChanged As EventHandler
    Public Event TelephoneChanged As EventHandler
    Public Event EmailChanged As EventHandler
    Public Event FaxChanged As EventHandler
    Public Event WebsiteChanged As EventHandler
    Public Event DeliveryAddressChanged As EventHandler
    Public Event InvoiceAddressChanged As EventHandler

#End Region


#End Region


#Region "dynamicly created fields for invoice address"

#Region "properties for screen"

    Private mSingleLicence As Boolean
    ''' <summary>
    ''' When True, the company name box is disabled so the name can't be edited. Setting it back to
    ''' False enables the box again.
    ''' </summary>
    Public Property SingleLicence() As Boolean
        Get
            Return mSingleLicence
        End Get
        Set(ByVal Value As Boolean)
            mSingleLicence = Value
            txtCompanyName.Enabled = Not (Value)
        End Set
    End Property

#End Region


#End Region


#Region " Contact "

    Private mCompany As cCompany
    ''' <summary>
    ''' Setting a company replaces the working object and refreshes every control from it. Later
    ''' edits change this same object, so the caller sees them through the reference it passed in.
    ''' </summary>
    Public Property Company() As cCompany
        Get
            Return mCompany
        End Get
        Set(ByVal Value As cCompany)
            ' A null company is replaced with a new blank one, so Company is never Nothing after
            ' any set. The Nothing checks in the VAT and EC code handlers matter only before the
            ' first set.
            If Value Is Nothing Then Value = New cCompany
            mCompany = Value
            'if no address
            If mCompany.Addresses.Count = 0 Then
                ' Populate and the invoice handlers read Addresses(0), so a company with no
                ' addresses is given one blank address described as Address 1.
                mCompany.Addresses.Add(New cAddress(mCompany.ConnectionBroker))
                mCompany.Addresses(0).Description = "Address 1"
            End If

            Populate()
        End Set
    End Property
#End Region

#Region "other methods"

#Region "public"

    ''' <summary>
    ''' Returns True only when every check passes. Each failed check adds its own weight to Result:
    ''' a blank name adds 1, a rejected VAT number adds 2, and a website with no dot adds 4. The
    ''' Select below keys off that sum. For example, a blank name plus a bad website gives 5. On any
    ''' failure the function ends without a Return, so it gives back False.
    ''' </summary>
    Public Function ValidateData() As Boolean
        ' Result starts at 0 and only ever holds a sum of the weights 1, 2 and 4. It therefore
        ' ranges from 0 to 7, and 0 is the only passing value.
        Dim Result As Integer
        If txtCompanyName.Text.Trim = "" Then Result += 1
        ' An empty VAT number skips the check entirely. A non-empty one is validated against the
        ' code of the selected EC entry, so the same number can pass or fail depending on the
        ' combo.
        If Not txtVatNumber.Text = "" Then
            Dim mFN As New Functions.Functions
            If mFN.ValidateVATCode(txtVatNumber.Text, CType(ECCodes.SelectedItem, cECCode).Code) = False Then Result += 2
        End If
        If Not txtWebsite.Text = "" Then
            ' A website passes if it contains any dot at all. For example, www adds 4, while a.b
            ' adds nothing.
            If InStr(txtWebsite.Text, ".", CompareMethod.Text) = 0 Then Result += 4
        End If

        Select Case Result
            Case 1
                CompanyNameWarning.Visible = True
                VatNumberWarning.Visible = False
                WebsiteWarning.Visible = False
                MsgBox("Please enter a company name.", MsgBoxStyle.Exclamation, "Company Details")
                ' The name box is cleared of any spaces it held before focus moves to it.
                txtCompanyName.Text = ""
                txtCompanyName.Focus()
            Case 2
                CompanyNameWarning.Visible = False
                VatNumberWarning.Visible = True
                WebsiteWarning.Visible = False
                MsgBox("Please ensure you have entered a valid VAT number.", MsgBoxStyle.Exclamation, "Company Details")
                ' The VAT text is kept and selected so the user can overtype it, unlike the name
                ' and website boxes, which are cleared.
                txtVatNumber.SelectAll()
                txtVatNumber.Focus()
            Case 4
                WebsiteWarning.Visible = True
                CompanyNameWarning.Visible = False
                VatNumberWarning.Visible = False
                MsgBox("Please ensure you have entered a valid web address.", MsgBoxStyle.Exclamation, "Company Details")
                ' Clearing the website also fires its change handler, which writes the empty text
                ' to Company.Web.
                txtWebsite.Text = ""
                txtWebsite.Focus()
            ' A sum of 3, 5, 6 or 7 means more than one field failed, so the warning of each
            ' failed field is shown together.
            Case 3, 5 To 7
                CompanyNameWarning.Visible = (Result And 1) <> 0
                VatNumberWarning.Visible = (Result And 2) <> 0
                WebsiteWarning.Visible = (Result And 4) <> 0
                MsgBox("Please check the values in the highlighted fields.", MsgBoxStyle.Exclamation, "Company Details")
                If (Result And 1) <> 0 Then txtCompanyName.Text = ""
                ' Focus goes to the name box whichever fields failed. With Result 6 the name is
                ' valid and is left as it is.
                txtCompanyName.Focus()
            Case Else
                CompanyNameWarning.Visible = False
                VatNumberWarning.Visible = False
                WebsiteWarning.Visible = False
                ' Only a Result of 0 can reach here, since 1 to 7 are all covered above.
                Return True
        End Select
    End Function

#End Region

#Region " Populating "

    ''' <summary>
    ''' Copies the company fields into the controls. It needs mCompany to be set, at least one
    ''' address present, and at least one EC code in the combo.
    ''' </summary>
    Private Sub Populate()
        ' Detaches the delegates added by AddHandlers, so filling the boxes below does not run
        ' those delegates.
        RemoveHandlers()

        'populate 
        txtCompanyName.Text = Company.Name
        txtContact.Text = Company.PrimaryContact
        txtTelephone.Text = Company.Telephone

        txtFax.Text = Company.Fax
        txtEmail.Text = Company.Email

        txtWebsite.Text = Company.Web

        txtVatNumber.Text = Company.VATNumber
        'safeguard
        If Company.EECCode.Code = "" Then Company.EECCode = CType(ECCodes.Items(0), cECCode)
        ECCodes.SelectedValue = Company.EECCode.Code
        'invoice address
        txtInvoiceAddress1.Text = Company.Addresses(0).Address1.Trim
        txtInvoiceAddress2.Text = Company.Addresses(0).Address2.Trim
        txtInvoiceAddress3.Text = Company.Addresses(0).Address3.Trim
        txtInvoiceTown.Text = Company.Addresses(0).Town.Trim
        txtInvoiceCounty.Text = Company.Addresses(0).County.Trim
        txtInvoicePostcode.Text = Company.Addresses(0).Postcode.Trim
        txtInvoiceCountry.Text = Company.Addresses(0).Country.Trim

        ' Reattaches the delegates once all controls hold the company's values.
        AddHandlers()
    End Sub

#End Region

#End Region


#Region "handlers"

    ''' <summary>
    ''' Every handler attached here is removed by RemoveHandlers, so the two lists must stay in step
    ''' when a field is added.
    ''' </summary>
    Private Sub AddHandlers()
        AddHandler ECCodes.SelectedIndexChanged, AddressOf ECCodes_SelectedIndexChanged
        AddHandler txtVatNumber.TextChanged, AddressOf txtVatNumber_TextChanged
        AddHandler txtCompanyName.TextChanged, AddressOf txtCompanyName_TextChanged
        AddHandler txtContact.TextChanged, AddressOf txtContact_TextChanged
        AddHandler txtTelephone.TextChanged, AddressOf txtTelephone_TextChanged
        AddHandler txtFax.TextChanged, AddressOf txtFax_TextChanged
        AddHandler txtEmail.TextChanged, AddressOf txtEmail_TextChanged
        AddHandler txtWebsite.TextChanged, AddressOf txtWebsite_TextChanged
        AddHandler txtInvoiceAddress1.TextChanged, AddressOf txtInvoiceAddress1_TextChanged
        AddHandler txtInvoiceAddress2.TextChanged, AddressOf txtInvoiceAddress2_TextChanged
        AddHandler txtInvoiceAddress3.TextChanged, AddressOf txtInvoiceAddress3_TextChanged
        AddHandler txtInvoiceTown.TextChanged, AddressOf txtInvoiceTown_TextChanged
        AddHandler txtInvoiceCounty.TextChanged, AddressOf txtInvoiceCounty_TextChanged
        AddHandler txtInvoicePostcode.TextChanged, AddressOf txtInvoicePostcode_TextChanged
        AddHandler txtInvoiceCountry.TextChanged, AddressOf txtInvoiceCountry_TextChanged
    End Sub

    Private Sub RemoveHandlers()
        RemoveHandler ECCodes.SelectedIndexChanged, AddressOf ECCodes_SelectedIndexChanged
        RemoveHandler txtVatNumber.TextChanged, AddressOf txtVatNumber_TextChanged
        RemoveHandler txtCompanyName.TextChanged, AddressOf txtCompanyName_TextChanged
        RemoveHandler txtContact.TextChanged, AddressOf txtContact_TextChanged
        RemoveHandler txtTelephone.TextChanged, AddressOf txtTelephone_TextChanged
        RemoveHandler txtFax.TextChanged, AddressOf txtFax_TextChanged
        RemoveHandler txtEmail.TextChanged, AddressOf txtEmail_TextChanged
        RemoveHandler txtWebsite.TextChanged, AddressOf txtWebsite_TextChanged
        RemoveHandler txtInvoiceAddress1.TextChanged, AddressOf txtInvoiceAddress1_TextChanged
        RemoveHandler txtInvoiceAddress2.TextChanged, AddressOf txtInvoiceAddress2_TextChanged
        RemoveHandler txtInvoiceAddress3.TextChanged, AddressOf txtInvoiceAddress3_TextChanged
        RemoveHandler txtInvoiceTown.TextChanged, AddressOf txtInvoiceTown_TextChanged
        RemoveHandler txtInvoiceCounty.TextChanged, AddressOf txtInvoiceCounty_TextChanged
        RemoveHandler txtInvoicePostcode.TextChanged, AddressOf txtInvoicePostcode_TextChanged
        RemoveHandler txtInvoiceCountry.TextChanged, AddressOf txtInvoiceCountry_TextChanged
    End Sub

    ''' <summary>
    ''' The combo is owner-drawn: each entry shows its code at the left edge and its country 32
    ''' pixels to the right, in the control's font.
    ''' </summary>
    Private Sub ECCodes_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ECCodes.DrawItem
        ' An index below zero means there is no item to draw, so nothing is painted.
        If e.Index < 0 Then Exit Sub
        Dim LC As cECCode
        LC = DirectCast(ECCodes.Items(e.Index), cECCode)
        e.DrawBackground()
        e.Graphics.DrawString(LC.Code, Font, SystemBrushes.ControlText, e.Bounds.X, e.Bounds.Y)
        e.Graphics.DrawString(LC.Country, Font, SystemBrushes.ControlText, e.Bounds.X + 32, e.Bounds.Y)
        e.DrawFocusRectangle()
    End Sub


#End Region


    ''' <summary>
    ''' The warning is hidden only once the name has non-blank text. The name itself is stored
    ''' untrimmed, spaces included.
    ''' </summary>
    Private Sub txtCompanyName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCompanyName.TextChanged
        'hide the warning
        If Not CType(sender, TextBox).Text.Trim = "" Then CompanyNameWarning.Visible = False
        'update
        Company.Name = CType(sender, TextBox).Text
        RaiseEvent CompanyChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' The primary contact is also copied into the contact of the first address, when that address
    ''' exists.
    ''' </summary>
    Private Sub txtContact_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtContact.TextChanged
        'update
        Company.PrimaryContact = CType(sender, TextBox).Text
        'also update invoice address contact
        If Not Company.Addresses Is Nothing AndAlso Company.Addresses.Count > 0 Then
            Company.Addresses(0).AddressContact = CType(sender, TextBox).Text
        End If
        RaiseEvent ContactChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Uses the same mirroring as the contact: the telephone goes to the company and to the first
    ''' address.
    ''' </summary>
    Private Sub txtTelephone_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTelephone.TextChanged
        'update
        Company.Telephone = CType(sender, TextBox).Text
        'also update invoice address contact
        If Not Company.Addresses Is Nothing AndAlso Company.Addresses.Count > 0 Then
            Company.Addresses(0).Telephone = CType(sender, TextBox).Text
        End If
        RaiseEvent TelephoneChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' The email is written to the company and to the first address's EMail field.
    ''' </summary>
    Private Sub txtEmail_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEmail.TextChanged
        'update
        Company.Email = CType(sender, TextBox).Text
        'also update invoice address contact
        If Not Company.Addresses Is Nothing AndAlso Company.Addresses.Count > 0 Then
            Company.Addresses(0).EMail = CType(sender, TextBox).Text
        End If
        RaiseEvent EmailChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' The fax is written to the company and to the first address.
    ''' </summary>
    Private Sub txtFax_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFax.TextChanged
        'update
        Company.Fax = CType(sender, TextBox).Text
        'also update invoice address contact
        If Not Company.Addresses Is Nothing AndAlso Company.Addresses.Count > 0 Then
            Company.Addresses(0).Fax = CType(sender, TextBox).Text
        End If
        RaiseEvent FaxChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' The website is stored only on the company, not on any address, and is checked for a dot only
    ''' in ValidateData.
    ''' </summary>
    Private Sub txtWebsite_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWebsite.TextChanged
        'update
        Company.Web = CType(sender, TextBox).Text
        RaiseEvent WebsiteChanged(Me, EventArgs.Empty)
    End Sub

    Private Sub ECCodes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ECCodes.SelectedIndexChanged
        ' Company is Nothing until the property is first set, so selection changes before that are
        ' ignored.
        If Company Is Nothing Then Exit Sub
        'update
        Company.EECCode = CType(ECCodes.SelectedItem, cECCode)
    End Sub

    ''' <summary>
    ''' Any edit clears the VAT warning, even if the new text is still invalid; the next
    ''' ValidateData decides again.
    ''' </summary>
    Private Sub txtVatNumber_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVatNumber.TextChanged
        VatNumberWarning.Visible = False
        If Company Is Nothing Then Exit Sub
        'update 
        Company.VATNumber = CType(sender, TextBox).Text
    End Sub


    ''' <summary>
    ''' Each invoice address box writes only to the first address, creating it first if the company
    ''' has none.
    ''' </summary>
    Private Sub txtInvoiceAddress1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInvoiceAddress1.TextChanged
        CreateAddress()
        Company.Addresses(0).Address1 = CType(sender, TextBox).Text
    End Sub

    Private Sub txtInvoiceAddress2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInvoiceAddress2.TextChanged
        CreateAddress()
        Company.Addresses(0).Address2 = CType(sender, TextBox).Text
    End Sub

    Private Sub txtInvoiceAddress3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInvoiceAddress3.TextChanged
        CreateAddress()
        Company.Addresses(0).Address3 = CType(sender, TextBox).Text
    End Sub

    Private Sub txtInvoiceTown_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInvoiceTown.TextChanged
        CreateAddress()
        Company.Addresses(0).Town = CType(sender, TextBox).Text
    End Sub

    Private Sub txtInvoiceCounty_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInvoiceCounty.TextChanged
        CreateAddress()
        Company.Addresses(0).County = CType(sender, TextBox).Text
    End Sub

    Private Sub txtInvoicePostcode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInvoicePostcode.TextChanged
        CreateAddress()
        Company.Addresses(0).Postcode = CType(sender, TextBox).Text
    End Sub

    Private Sub txtInvoiceCountry_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInvoiceCountry.TextChanged
        CreateAddress()
        Company.Addresses(0).Country = CType(sender, TextBox).Text
    End Sub

    ''' <summary>
    ''' Applies the same guard as the Company setter. It reads mCompany directly, so a company must
    ''' have been set before any address box changes.
    ''' </summary>
    Private Sub CreateAddress()
        'if no address
        If mCompany.Addresses.Count = 0 Then
            mCompany.Addresses.Add(New cAddress(mCompany.ConnectionBroker))
            mCompany.Addresses(0).Description = "Address 1"
        End If
    End Sub


    ''' <summary>
    ''' Sets the maximum lengths of the boxes. MaxLength limits only typed text, so values already
    ''' placed in a box by code are not cut.
    ''' </summary>
    Private Sub CompanyDetailsEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Help is looked up in bkhelp.chm in the application's startup folder.
        HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
        'field lengths
        txtCompanyName.MaxLength = 50
        txtContact.MaxLength = 50
        txtEmail.MaxLength = 55
        txtFax.MaxLength = 20
        txtInvoiceAddress1.MaxLength = 40
        txtInvoiceAddress2.MaxLength = 40
        txtInvoiceAddress3.MaxLength = 40
        txtInvoiceCountry.MaxLength = 20
        txtInvoiceCounty.MaxLength = 20
        txtInvoicePostcode.MaxLength = 8
        txtInvoiceTown.MaxLength = 25
        txtTelephone.MaxLength = 20
        txtWebsite.MaxLength = 100
    End Sub
End Class
