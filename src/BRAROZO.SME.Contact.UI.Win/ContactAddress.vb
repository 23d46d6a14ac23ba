' Lets the user edit a contact's addresses in a working copy and then write the result back.
' Setting Contact copies each address of the contact into a private list and a combo box. Choosing
' an item sets SelectedAddress, which calls Populate to fill the text boxes and enable the
' buttons. The add, edit and delete buttons change only that private list until the host calls
' CommitChanges, which deletes addresses missing from the copy and copies the edited fields back
' onto the contact's own address objects, matched by AddressID.
Imports System.ComponentModel
Imports BRAROZO.SME.Financials.Win.Events

Public Class ContactAddress

    Private financialsEvents As BRAROZO.SME.Financials.Win.Events.Events
    ''' <summary>
    ''' Working copies of the contact's addresses; the combo box holds these same objects, so the
    ''' combo box and this list refer to one set of instances.
    ''' </summary>
    Private addresses As New cAddressList
    Private m_contact As cContact
    Private connectionString As String
    ''' <summary>
    ''' Late-bound object whose Addresses collection also receives each address added through
    ''' Button3.
    ''' </summary>
    Private m_bobject As Object
    Private m_selectedAddress As cAddress
    Private m_defaultContact As String
    Private m_defaultTelephone As String
    Private m_defaultFax As String
    Private m_defaultEmail As String
    Private m_defaultIsDefault As String
    ''' <summary>
    ''' Raised by add, edit and delete and exposed through HasChanged; nothing in this class clears
    ''' it after a commit.
    ''' </summary>
    Private m_hasChanged As Boolean

#Region "Properties"

    Property Contact() As cContact
        Get
            Return m_contact
        End Get
        Set(ByVal Value As cContact)
            m_contact = Value

            ' The working list is emptied before anything else, so copies from the previous
            ' contact never reach CommitChanges.
            addresses.Clear()

            If Not m_contact Is Nothing Then connectionString = m_contact.ConnectionBroker

            If m_contact Is Nothing OrElse m_contact.Addresses.Count = 0 Then
                cmbDescription.Items.Clear()
                SelectedAddress = Nothing
            Else
                cmbDescription.Items.Clear()
                Call GetEditAddresses()
                If cmbDescription.Items.Count > 0 Then
                    ' Selecting the first item raises SelectedIndexChanged, which routes through
                    ' SelectedAddress and so runs Populate for that address.
                    cmbDescription.SelectedItem = cmbDescription.Items.Item(0)
                Else
                    Call Populate()
                End If
            End If
        End Set
    End Property

    Property ContactObject() As Object
        Get
            Return m_bobject
        End Get
        Set(ByVal Value As Object)
            m_bobject = Value
        End Set
    End Property

    Private Property SelectedAddress() As cAddress
        Get
            Return m_selectedAddress
        End Get
        Set(ByVal Value As cAddress)
            ' Every change of selection, including to Nothing, refreshes the fields and button
            ' states through Populate.
            m_selectedAddress = Value

            Call Populate()
        End Set
    End Property

    Property DefaultContact() As String
        Get
            Return m_defaultContact
        End Get
        Set(ByVal Value As String)
            m_defaultContact = Value
        End Set
    End Property

    Property DefaultTelephone() As String
        Get
            Return m_defaultTelephone
        End Get
        Set(ByVal Value As String)
            m_defaultTelephone = Value
        End Set
    End Property

    Property DefaultFax() As String
        Get
            Return m_defaultFax
        End Get
        Set(ByVal Value As String)
            m_defaultFax = Value
        End Set
    End Property

    Property DefaultEmail() As String
        Get
            Return m_defaultEmail
        End Get
        Set(ByVal Value As String)
            m_defaultEmail = Value
        End Set
    End Property

    Property DefaultIsDefault() As String
        Get
            Return m_defaultIsDefault
        End Get
        Set(ByVal Value As String)
            m_defaultIsDefault = Value
        End Set
    End Property

    ReadOnly Property HasChanged() As Boolean
        Get
            Return m_hasChanged
        End Get
    End Property

#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Requires Contact to be set. The deletions happen first; the update pass runs afterwards.
    ''' Example: if the base list has IDs 3, 5 and 7 and the working list has 3 and 7, address 5 is
    ''' removed from the base list and Delete is called on it, then addresses 3 and 7 receive the
    ''' edited values.
    ''' </summary>
    Public Overloads Sub CommitChanges()

        Dim AddressesToDelete As New cAddressList
        Dim inList As Boolean
        Dim checkAddress As cAddress
        Dim findAddress As cAddress
        Dim deleteAddress As cAddress

        Dim commitAddress As cAddress
        Dim updateAddress As cAddress

        ' check each address from base list is still on list of editable addresses
        ' if not add to list of addresses to be deleted

        For Each checkAddress In m_contact.Addresses
            inList = False
            For Each findAddress In addresses
                If checkAddress.AddressID = findAddress.AddressID Then inList = True
            Next

            ' Deletions are collected first so that m_contact.Addresses is not changed while it is
            ' being enumerated.
            If Not inList Then AddressesToDelete.Add(checkAddress)
        Next

        ' remove addresses for deletion from base list
        For Each deleteAddress In AddressesToDelete
            m_contact.Addresses.Remove(deleteAddress)
        Next

        ' delete addresses assigned for deletion
        For Each deleteAddress In AddressesToDelete
            deleteAddress.Delete()
        Next

        ' update each address in base list with edited values
        For Each commitAddress In Contact.Addresses
            For Each updateAddress In addresses

                ' Base addresses with an AddressID of zero or less are never overwritten here,
                ' even if a working copy has the same ID.
                If commitAddress.AddressID > 0 Then
                    If commitAddress.AddressID = updateAddress.AddressID Then
                        commitAddress.Description = updateAddress.Description
                        commitAddress.Address1 = updateAddress.Address1
                        commitAddress.Address2 = updateAddress.Address2
                        commitAddress.Address3 = updateAddress.Address3
                        commitAddress.Town = updateAddress.Town
                        commitAddress.County = updateAddress.County
                        commitAddress.Postcode = updateAddress.Postcode
                        commitAddress.Country = updateAddress.Country
                        commitAddress.AddressContact = updateAddress.AddressContact
                        commitAddress.Telephone = updateAddress.Telephone
                        commitAddress.Fax = updateAddress.Fax
                        commitAddress.EMail = updateAddress.EMail
                        commitAddress.IsDefault = updateAddress.IsDefault
                        ' Only the first working copy with a matching ID is applied to each base
                        ' address.
                        Exit For
                    End If
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Builds independent copies so edits stay out of the contact's own objects until
    ''' CommitChanges. ContactID and Summary are not copied.
    ''' </summary>
    Private Sub GetEditAddresses()

        Dim commitAddress As cAddress
        Dim editAddress As cAddress

        addresses.Clear()

        For Each commitAddress In Contact.Addresses
            editAddress = New cAddress
            editAddress.AddressID = commitAddress.AddressID
            editAddress.Description = commitAddress.Description
            editAddress.Address1 = commitAddress.Address1
            editAddress.Address2 = commitAddress.Address2
            editAddress.Address3 = commitAddress.Address3
            editAddress.Town = commitAddress.Town
            editAddress.County = commitAddress.County
            editAddress.Postcode = commitAddress.Postcode
            editAddress.Country = commitAddress.Country
            editAddress.AddressContact = commitAddress.AddressContact
            editAddress.Telephone = commitAddress.Telephone
            editAddress.Fax = commitAddress.Fax
            editAddress.EMail = commitAddress.EMail
            editAddress.IsDefault = commitAddress.IsDefault
            addresses.Add(editAddress)

            ' An address is skipped in the combo box only when an item already there matches it on
            ' every field CompareAddresses checks, AddressID included.
            If Not CompareAddresses(cmbDescription.Items, editAddress) Then
                cmbDescription.Items.Add(editAddress)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns True on the first item whose compared fields all match by Equals. The operator is
    ''' And, not AndAlso, so every comparison is evaluated for each item.
    ''' </summary>
    Private Function CompareAddresses(ByVal addressCollection As ComboBox.ObjectCollection, ByVal address2 As cAddress) As Boolean
        Dim address1 As cAddress
        For Each address1 In addressCollection
            If address1.Address1.Equals(address2.Address1) And _
                address1.Address2.Equals(address2.Address2) And _
                address1.Address3.Equals(address2.Address3) And _
                address1.AddressContact.Equals(address2.AddressContact) And _
                address1.AddressID.Equals(address2.AddressID) And _
                address1.ContactID.Equals(address2.ContactID) And _
                address1.Country.Equals(address2.Country) And _
                address1.County.Equals(address2.County) And _
                address1.Description.Equals(address2.Description) And _
                address1.EMail.Equals(address2.EMail) And _
                address1.Fax.Equals(address2.Fax) And _
                address1.Postcode.Equals(address2.Postcode) And _
                address1.Summary.Equals(address2.Summary) And _
                address1.Fax.Equals(address2.Fax) Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub Populate()

        If SelectedAddress Is Nothing Then
            txtAddress1.Text = ""
            txtAddress2.Text = ""
            txtAddress3.Text = ""
            txtTown.Text = ""
            txtCounty.Text = ""
            txtPostcode.Text = ""
            txtCountry.Text = ""
            txtContact.Text = ""
            txtTelephone.Text = ""
            txtFax.Text = ""
            txtEmail.Text = ""
            chkDefault.Checked = False
        Else
            txtAddress1.Text = SelectedAddress.Address1
            txtAddress2.Text = SelectedAddress.Address2
            txtAddress3.Text = SelectedAddress.Address3
            txtTown.Text = SelectedAddress.Town
            txtCounty.Text = SelectedAddress.County
            txtPostcode.Text = SelectedAddress.Postcode
            txtCountry.Text = SelectedAddress.Country
            txtContact.Text = SelectedAddress.AddressContact
            txtTelephone.Text = SelectedAddress.Telephone
            txtFax.Text = SelectedAddress.Fax
            txtEmail.Text = SelectedAddress.EMail
            chkDefault.Checked = SelectedAddress.IsDefault

        End If

        ' With no contact, all three buttons are disabled. With no selection, only Button3 (add)
        ' is enabled. Otherwise edit and add are enabled, and delete is enabled unless the
        ' selection is the first entry of the working list.
        If Contact Is Nothing Then
            Button1.Enabled = False
            Button2.Enabled = False
            Button3.Enabled = False
        ElseIf SelectedAddress Is Nothing Then
            Button1.Enabled = False
            Button2.Enabled = False
            Button3.Enabled = True
        Else
            Button1.Enabled = Not (addresses.Item(0) Is SelectedAddress)
            Button2.Enabled = True
            Button3.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Draws each entry with the description at the left and its position "(n/count)" at the right
    ''' edge of the item bounds.
    ''' </summary>
    Private Sub cmbDescription_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cmbDescription.DrawItem

        ' A negative index means there is no item to draw.
        If e.Index < 0 Then Exit Sub

        Dim addressDescription As String = CType(cmbDescription.Items.Item(e.Index), cAddress).Description
        Dim addressNumber As String = "(" & (e.Index + 1).ToString & "/" & cmbDescription.Items.Count.ToString & ")"
        Dim numberString As String
        Dim numberWidth As Integer
        Dim descriptionWidth As Integer
        ' The right-hand column is measured from a template of eights sized to the digit count of
        ' the total, so its start does not shift between rows. Example: with 12 items the template
        ' is "(88/88)", and the third row shows "(3/12)".
        Select Case cmbDescription.Items.Count
            Case Is < 10
                numberString = "(8/8)"
            Case Is < 100
                numberString = "(88/88)"
            Case Else
                numberString = "(888/888)"
        End Select
        Dim numberSize As New SizeF(e.Bounds.Width - 8, e.Bounds.Height)
        Dim numberStartPoint As New Point
        Dim drawSize As SizeF = e.Graphics.MeasureString(numberString, Font, numberSize, StringFormat.GenericDefault, descriptionWidth, numberWidth)

        numberStartPoint.Y = e.Bounds.Y
        ' Starts the number text at the item width minus the measured template width, which aligns
        ' it near the right edge.
        numberStartPoint.X = e.Bounds.Width - CInt(drawSize.Width)
        e.DrawBackground()
        e.Graphics.DrawString(addressDescription, Font, SystemBrushes.ControlText, e.Bounds.X, e.Bounds.Y)
        e.Graphics.DrawString(addressNumber, Font, SystemBrushes.ControlText, numberStartPoint.X, numberStartPoint.Y)
        e.DrawFocusRectangle()

    End Sub

    ''' <summary>
    ''' Converts the combo selection into SelectedAddress, so Populate follows every selection
    ''' change.
    ''' </summary>
    Private Sub CheckBox1_SelectedItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDescription.SelectedIndexChanged

        SelectedAddress = CType(cmbDescription.SelectedItem, cAddress)

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        Dim addressEditor As New ContactAddressEditor
        addressEditor.DefaultContact = DefaultContact
        addressEditor.DefaultTelephone = DefaultTelephone
        addressEditor.DefaultFax = DefaultFax
        addressEditor.DefaultEmail = DefaultEmail
        ' On OK the new address is added to the working list, the late-bound object, and the combo
        ' box. Selecting it then repopulates the fields through SelectedIndexChanged.
        If addressEditor.ShowDialog() = DialogResult.OK Then
            addresses.Add(addressEditor.Address)

            ' add the new address to the base list (user could cancel at this point)
            If Not m_bobject Is Nothing Then m_bobject.Addresses.Add(addressEditor.Address)

            ' add the new address to the combobox
            cmbDescription.Items.Add(addressEditor.Address)
            cmbDescription.SelectedItem = addressEditor.Address

            ' check for more than one default address
            Call RemovePreviousDefault(addresses.Count - 1)

            m_hasChanged = False
            m_hasChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Takes the index of the address just added or edited. It acts only when there are at least
    ''' two addresses and that one is marked default. It then clears IsDefault on the first other
    ''' default it finds and stops. Example: if index 0 is default and a new default is added at
    ''' index 2, index 0 is cleared.
    ''' </summary>
    Private Sub RemovePreviousDefault(ByVal Changed As Integer)
        Dim i As Integer
        Select Case addresses.Count
            Case Is > 1
                ' only if the changed address is set to default
                If addresses.Item(Changed).IsDefault = True Then
                    For i = 0 To addresses.Count - 1
                        ' if it's not the the one that has just been changed
                        If Changed <> i Then
                            If addresses.Item(i).IsDefault = True Then
                                addresses(i).IsDefault = False
                                Exit For
                            End If
                        End If

                    Next
                End If
        End Select
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The editor receives the selected working copy itself rather than a new object. After OK
        ' the code only redraws and repopulates, so any change arrives through that shared
        ' instance.
        Dim addressEditor As New ContactAddressEditor(SelectedAddress)
        Dim position As Integer = 0
        addressEditor.DefaultContact = DefaultContact
        addressEditor.DefaultTelephone = DefaultTelephone
        addressEditor.DefaultFax = DefaultFax
        addressEditor.DefaultEmail = DefaultEmail

        If addressEditor.ShowDialog() = DialogResult.OK Then
            cmbDescription.Refresh()
            Call Populate()
            m_hasChanged = True

        End If

        ' Finds the selection by reference in the working list, then enforces the single-default
        ' rule for it. This runs whether or not the dialog returned OK.
        For position = 0 To addresses.Count - 1
            If addresses.Item(position) Is SelectedAddress Then
                Call RemovePreviousDefault(position)
            End If
        Next

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim message As String = "Are you sure you want to delete " & CType(cmbDescription.SelectedItem, cAddress).Description & "?"

        If MsgBox(message, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Delete Address") = MsgBoxResult.Yes Then

            ' Only the working list and the combo box lose the address here. Its removal from the
            ' contact and the call to Delete wait until CommitChanges finds its AddressID missing.
            addresses.Remove(cmbDescription.SelectedItem)
            cmbDescription.Items.Remove(cmbDescription.SelectedItem)

            If cmbDescription.Items.Count > 0 Then cmbDescription.SelectedIndex = 0
            ' Re-reads the selection so the fields show the remaining first address, or clear when
            ' no address is left.
            SelectedAddress = CType(cmbDescription.SelectedItem, cAddress)

            m_hasChanged = True
            m_hasChanged = True
        End If
    End Sub

    Private Sub ContactAddress_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The help file is looked up in the application's startup folder.
        HelpProvider1.HelpNamespace = Application.StartupPath + "\bkhelp.chm"

        ' Only the direct child controls of this control get the help keyword and the Topic
        ' navigator.
        For Each ctrl As Control In Me.Controls
            HelpProvider1.SetHelpKeyword(ctrl, "gen_add_edit_address_.htm")
            HelpProvider1.SetHelpNavigator(ctrl, System.Windows.Forms.HelpNavigator.Topic)
        Next

        '*****TESTING ADDED CODE TO LIMIT MAX OF TEXT ENTERED AS SAME AS ON DATABASE
        Me.cmbDescription.MaxLength = 50
        Me.txtAddress1.MaxLength = 40
        Me.txtAddress2.MaxLength = 40
        Me.txtAddress3.MaxLength = 40
        Me.txtContact.MaxLength = 50
        Me.txtCountry.MaxLength = 20
        Me.txtCounty.MaxLength = 20
        Me.txtEmail.MaxLength = 55
        Me.txtFax.MaxLength = 20
        Me.txtPostcode.MaxLength = 8
        Me.txtTelephone.MaxLength = 20
        Me.txtTown.MaxLength = 25

    End Sub

End Class
