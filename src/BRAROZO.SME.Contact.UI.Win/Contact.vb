' Displays and edits the contact details (name, email, telephone, fax, web, primary contact) of a
' late-bound business object that may be a customer, supplier or bank. Populating copies the
' object's values into the text boxes and picks the name label from the object's runtime type.
' Each text box edit then writes back into the object, flags a change and raises the control's
' TextChanged, and most edits also broadcast through the shared Events class. The control
' subscribes to shared selection-changed and before-save events, reacts only when its parent form
' is the windows manager's active generic form, and unsubscribes on Dispose.
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.Win.Events
Imports Infragistics.Win.UltraWinEditors

Public Class Contact
    Inherits System.Windows.Forms.UserControl

#Region "Windows Control Generated Code "

    ''' <summary>
    ''' The two handlers are attached to shared events, so every live Contact control receives every
    ''' notification. This is why the handlers compare the parent form with ActiveGenericForm.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Control Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        '  Note Form1.vb does not have a New procedure, as it simply
        '  inherits it from System.Windows.Forms.Form.

        'Creates New instance of class for firing contact events.
        m_Events = New Financials.Win.Events.Events

        'Adds contact handlers to the event
        AddHandler Financials.Win.Events.Events.OnBeforeSaveContactEvent, AddressOf Me.ProcessContactForSave
        AddHandler Financials.Win.Events.Events.OnSelectionChangedEvent, AddressOf Me.ContactSelectionChanged
    End Sub

#End Region

    ''' <summary>
    ''' Shadows the base event so that a change in any of the six boxes is reported with this
    ''' control as the sender.
    ''' </summary>
    Public Shadows Event TextChanged As EventHandler
    ''' <summary>
    ''' Passes txtEmail's ErrorEvent flag on to the host.
    ''' </summary>
    Public Event ErrorOccurredEvent(ByVal ErrorOccurred As Boolean)

    Private connectionString As String

#Region "Class Variables"


    Private m_Events As BRAROZO.SME.Financials.Win.Events.Events
    ''' <summary>
    ''' Every TextChanged handler sets this to True, including changes made by code; nothing in this
    ''' control resets it.
    ''' </summary>
    Dim b_ChangesMade As Boolean 'Stores the state or state changes on the contact screen.
    Private m_oForms As finWindowsManager

#End Region

#Region "Properties and Variables"

    Public Property WindowsManager() As finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    ' ------------------------------------------------------------------
    ' Property : BusinessObject
    '          : Object to store the Customer/ supplier/ Bank
    ' ------------------------------------------------------------------
    Private m_BObject As Object
    ''' <summary>
    ''' Members are resolved by name at runtime, so any object exposing Email, Fax, Name,
    ''' PrimaryContact, Telephone and Web can be bound here. The type only chooses the label text.
    ''' </summary>
    Public Property BusinessObject() As Object
        Get
            Return m_BObject
        End Get
        Set(ByVal Value As Object)
            m_BObject = Value
        End Set
    End Property

    Private m_AppEngine As appEngine
    Public Property AppEngine() As appEngine
        Get
            Return m_AppEngine
        End Get
        Set(ByVal Value As appEngine)
            m_AppEngine = Value
        End Set

    End Property

#End Region

#Region "Procedures"

    ''' <summary>
    ''' Fields are filled only when BusinessObject was assigned before the control loads.
    ''' </summary>
    Private Sub Contact_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Not (m_BObject Is Nothing) Then
            PopulateFields()
        End If

        txtEmail.MaxLength = 55
        txtFax.MaxLength = 20
        txtName.MaxLength = 50
        txtPrimaryContact.MaxLength = 50
        txtTel.MaxLength = 20
        txtWeb.MaxLength = 100

    End Sub

    ''' <summary>
    ''' The three instances exist only so their runtime types can be compared. A non-Nothing
    ''' argument replaces the bound object. For example, a cSupplier gives "Supplier Name:", while
    ''' an unmatched type leaves the label as it was.
    ''' </summary>
    Private Function PopulateFields(Optional pBObject As Object = Nothing) As Object
        Dim oCustomer As cCustomer
        Dim oSupplier As cSupplier
        Dim oBank As cBank

        oCustomer = New cCustomer(connectionString)
        oSupplier = New cSupplier(connectionString)
        oBank = New cBank(connectionString)

        If (Not pBObject Is Nothing) Then
            m_BObject = pBObject
        End If

        If Not m_BObject Is Nothing Then
            If m_BObject.GetType Is oBank.GetType Then
                lbName.Text = "Bank Name:"
            ElseIf m_BObject.GetType Is oSupplier.GetType Then
                lbName.Text = "Supplier Name:"
            ElseIf m_BObject.GetType Is oCustomer.GetType Then
                lbName.Text = "Customer Name:"
            End If
        End If

        ' Setting each Text fires the matching TextChanged handler below. That handler writes the
        ' same value back, sets b_ChangesMade and may broadcast, so populating counts as a change.
        txtEmail.Text() = m_BObject.Email

        txtFax.Text() = m_BObject.Fax

        txtName.Text() = m_BObject.Name

        txtPrimaryContact.Text() = m_BObject.PrimaryContact

        txtTel.Text() = m_BObject.Telephone

        txtWeb.Text() = m_BObject.Web

    End Function

#End Region

    'Called when the customer/supplier/bank has been changed in another instance of the form
    Protected Sub ContactSelectionChanged(m_contact As Object)
        If Not m_oForms Is Nothing Then
            ' Only the instance on the active form rebinds, although every instance receives the
            ' shared event.
            If m_oForms.ActiveGenericForm Is Me.ParentForm Then
                PopulateFields(m_contact)
            End If
        End If
    End Sub

    Private Sub EmailErrorOccurred(ByVal sender As System.Object, ByVal errOccurred As Boolean) Handles txtEmail.ErrorEvent
        RaiseEvent ErrorOccurredEvent(errOccurred)
    End Sub

    ''' <summary>
    ''' The ByRef parameter returns the bound object to the code that raised the before-save event.
    ''' </summary>
    Protected Sub ProcessContactForSave(ByRef m_contact As Object)
        If m_oForms.ActiveGenericForm Is Me.ParentForm Then

            ' When txtEmail was edited last, focus moves to txtWeb and back, so the email editor
            ' loses and regains focus before the object is handed over.
            If lastControlWithFocus Is txtEmail Then
                txtWeb.Focus()
                txtEmail.Focus()

            End If

            Dim oCustomer As cCustomer
            Dim oSupplier As cSupplier
            Dim oBank As cBank

            oCustomer = New cCustomer(m_AppEngine.ConnectionBroker)
            oSupplier = New cSupplier(m_AppEngine.ConnectionBroker)
            oBank = New cBank(m_AppEngine.ConnectionBroker)

            'Find Out what Object is saving the Contact

            m_contact = m_BObject

            If m_contact.GetType Is oCustomer.GetType Then
            End If

            If m_contact.GetType Is oSupplier.GetType Then
            End If

            If m_contact.GetType Is oBank.GetType Then
            End If

        End If

    End Sub

    ''' <summary>
    ''' Each TextChanged handler follows the same order: flag the change, write back to the object,
    ''' broadcast, record the sender, raise TextChanged.
    ''' </summary>
    Private Sub txtEmail_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEmail.TextChanged
        b_ChangesMade = True
        If Not m_BObject Is Nothing Then m_BObject.Email = txtEmail.Text
        m_Events.FireContactDetailsAltered(ContactDetail.Email, txtEmail.Text)
        lastControlWithFocus = sender
        RaiseEvent TextChanged(Me, e)
    End Sub

    Private Sub txtTel_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTel.TextChanged
        b_ChangesMade = True
        If Not m_BObject Is Nothing Then m_BObject.Telephone = txtTel.Text
        m_Events.FireContactDetailsAltered(ContactDetail.Tel, txtTel.Text)
        lastControlWithFocus = sender
        RaiseEvent TextChanged(Me, e)
    End Sub

    Private Sub txtFax_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFax.TextChanged
        b_ChangesMade = True
        If Not m_BObject Is Nothing Then m_BObject.Fax = txtFax.Text()
        m_Events.FireContactDetailsAltered(ContactDetail.Fax, txtFax.Text)
        lastControlWithFocus = sender
        RaiseEvent TextChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Name is not broadcast. A non-empty name hides NameWarning, but clearing the name does not
    ''' show the warning again.
    ''' </summary>
    Private Sub txtName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        b_ChangesMade = True
        If Not m_BObject Is Nothing Then m_BObject.Name = txtName.Text
        If txtName.Text <> "" Then
            NameWarning.Visible = False
        End If
        lastControlWithFocus = sender
        RaiseEvent TextChanged(Me, e)
    End Sub

    Private Sub txtPrimaryContact_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPrimaryContact.TextChanged
        b_ChangesMade = True
        If Not m_BObject Is Nothing Then m_BObject.PrimaryContact = txtPrimaryContact.Text
        m_Events.FireContactDetailsAltered(ContactDetail.ADDRESS_CONTACT, txtPrimaryContact.Text)
        lastControlWithFocus = sender
        RaiseEvent TextChanged(Me, e)
    End Sub

    ''' <summary>
    ''' The web address is written back but not broadcast.
    ''' </summary>
    Private Sub txtWeb_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtWeb.TextChanged
        b_ChangesMade = True
        If Not m_BObject Is Nothing Then m_BObject.Web = txtWeb.Text
        lastControlWithFocus = sender
        RaiseEvent TextChanged(Me, e)
    End Sub

    ' Begins clear screen values and makes sure all fields are empty.

    Public Function ClearScreenValues()
        ' Clearing runs every TextChanged handler, so the bound object's fields also become empty
        ' strings and a change is flagged.
        txtEmail.Text = ""
        txtFax.Text = ""
        txtName.Text = ""
        txtPrimaryContact.Text = ""
        txtTel.Text = ""
        txtWeb.Text = ""

    End Function

    ' Removes handlers to avoid locking of controls.

    Private Sub Contact_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' The AddressOf delegates match the ones added in the constructor. Without this, the
        ' shared events would keep the disposed control referenced and keep calling it.
        RemoveHandler Financials.Win.Events.Events.OnBeforeSaveContactEvent, AddressOf Me.ProcessContactForSave
        RemoveHandler Financials.Win.Events.Events.OnSelectionChangedEvent, AddressOf Me.ContactSelectionChanged
    End Sub

    ''' <summary>
    ''' Each TextChanged handler sets this from its sender, and ProcessContactForSave reads it.
    ''' </summary>
    Private lastControlWithFocus As Control
End Class
