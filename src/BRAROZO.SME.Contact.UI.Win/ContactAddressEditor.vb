' Provides a dialog that creates or edits one cAddress. The caller sets the Default* properties
' and then shows the form. Constructing without an address opens it in new mode, and constructing
' with one opens it in edit mode. OnLoad fills the controls from the address or clears them.
' OK_Click validates the description, copies every control back into m_address (creating it if
' needed) and sets DialogResult. The caller then reads the result from the Address property.
Imports BRAROZO.SME.Codes.UI.Win
Imports BRAROZO.SME.Contact
Imports Brarozo.SME.Financials.BusinessLogic
Public Class ContactAddressEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stays Nothing in new mode until OK succeeds. In edit mode it refers to the caller's object,
    ''' so OK changes that object in place.
    ''' </summary>
    Private m_address As cAddress
    ''' <summary>
    ''' The four defaults are read in OnLoad and whenever UseExistingContact is ticked, so set them
    ''' before the form loads.
    ''' </summary>
    Private m_defaultContact As String
    Private m_defaultTelephone As String
    Private m_defaultFax As String
    Private m_defaultEmail As String

    Public ReadOnly Property Address() As cAddress
        Get
            Return m_address
        End Get
    End Property
    Public Property DefaultContact() As String
        Get
            Return m_defaultContact
        End Get
        Set(ByVal Value As String)
            m_defaultContact = Value
        End Set
    End Property
    Public Property DefaultTelephone() As String
        Get
            Return m_defaultTelephone
        End Get
        Set(ByVal Value As String)
            m_defaultTelephone = Value
        End Set
    End Property
    Public Property DefaultFax() As String
        Get
            Return m_defaultFax
        End Get
        Set(ByVal Value As String)
            m_defaultFax = Value
        End Set
    End Property
    Public Property DefaultEmail() As String
        Get
            Return m_defaultEmail
        End Get
        Set(ByVal Value As String)
            m_defaultEmail = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Edit-mode constructor. Me.New() must run first so the designer controls exist.
    ''' </summary>
    Public Sub New(ByVal address As cAddress)
        Me.New()
        m_address = address
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' The base call raises Load, so the help setup in ContactAddressEditor_Load runs before
        ' the fields are filled.
        MyBase.OnLoad(e)

        If Address Is Nothing Then
            Me.Text = "New Address"
            ' Ticks the box only when a default contact was supplied. If this changes the checked
            ' state, CheckedChanged fills the contact fields from the defaults. In new mode those
            ' fields are not cleared here.
            Me.UseExistingContact.Checked = (Me.DefaultContact <> "")
            Me.Description.Text = ""
            Me.Address1.Text = ""
            Me.Address2.Text = ""
            Me.Address3.Text = ""
            Me.Town.Text = ""
            Me.County.Text = ""
            Me.Postcode.Text = ""
            Me.Country.Text = ""
            Me.chkDefault.Checked = False
        Else
            Me.Text = "Edit Address"
            ' An edited address keeps its own contact details, which are loaded below instead of
            ' the defaults.
            Me.UseExistingContact.Checked = False
            Me.Description.Text = Address.Description
            Me.Address1.Text = Address.Address1
            Me.Address2.Text = Address.Address2
            Me.Address3.Text = Address.Address3
            Me.Town.Text = Address.Town
            Me.County.Text = Address.County
            Me.Postcode.Text = Address.Postcode
            Me.Country.Text = Address.Country
            Me.AddressContact.Text = Address.AddressContact
            Me.Telephone.Text = Address.Telephone
            Me.Fax.Text = Address.Fax
            Me.Email.Text = Address.EMail
            Me.chkDefault.Checked = Address.IsDefault
        End If
    End Sub

    Private Sub UseExistingContact_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseExistingContact.CheckedChanged
        ' While ticked, the contact fields are locked to the defaults so they cannot be edited
        ' separately.
        Me.ContactPanel.Enabled = Not Me.UseExistingContact.Checked
        If Me.UseExistingContact.Checked Then
            Me.AddressContact.Text = Me.DefaultContact
            Me.Telephone.Text = Me.DefaultTelephone
            Me.Fax.Text = Me.DefaultFax
            Me.Email.Text = Me.DefaultEmail
        End If
    End Sub

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        Dim Cust As New cCustomer

        ' Whitespace-only counts as empty. Exiting without setting DialogResult keeps the dialog
        ' open.
        If Description.Text.Trim = "" Then
            ' Clearing the text raises Description_TextChanged, which hides the warning, so the
            ' warning must be shown after this line.
            Description.Text = ""
            Description.Focus()
            DescriptionWarning.Visible = True
            MsgBox("Please enter a description.", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub

        Else
            If m_address Is Nothing Then
                ' In new mode the address object is created only here, once validation has passed.
                m_address = New cAddress
            End If
            With Me.m_address
                .Description = Me.Description.Text
                .Address1 = Me.Address1.Text
                .Address2 = Me.Address2.Text
                .Address3 = Me.Address3.Text
                .Town = Me.Town.Text
                .County = Me.County.Text
                .Postcode = Me.Postcode.Text
                .Country = Me.Country.Text
                .AddressContact = Me.AddressContact.Text
                .Telephone = Me.Telephone.Text
                .Fax = Me.Fax.Text
                .EMail = Me.Email.Text
                .IsDefault = (Me.chkDefault.Checked)
            End With
            ' Setting DialogResult on a modal form closes it and returns OK to the caller.
            Me.DialogResult = DialogResult.OK
        End If

    End Sub

    Private Sub Description_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Description.TextChanged
        DescriptionWarning.Visible = False
    End Sub

    Private Sub ContactAddressEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
        ' Only the form's direct child controls get the help keyword. Controls nested inside
        ' panels are not visited by this loop.
        For Each ctl As Control In Me.Controls
            HelpProvider1.SetHelpKeyword(ctl, "gen_add_edit_address_.htm")
            HelpProvider1.SetHelpNavigator(ctl, HelpNavigator.Topic)
        Next
    End Sub

End Class
