' Shows and edits the postal addresses of one contact held in BusinessObject, which can be a
' customer, supplier, bank or company. PopulateFields reads the stored addresses into oAddresses.
' GetEditAddresses fills the description combo with copies of them. Choosing an entry sets
' m_iCurrentAddress, and ShowAddress copies that slot into the text boxes. New and Edit open
' ContactAddressEditor, copy its fields into the current slot and call SaveAddress. SaveAddress
' stores the address at once when the contact has an ID; otherwise it switches to batch mode, and
' SaveBatchAddresses stores every held address when HaveContactID receives the ID.
Imports Infragistics.Win.UltraWinToolbars
Imports BRAROZO.SME.Contact.BusinessLogic
Imports Infragistics.Win.UltraWinGrid
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.Win.Tools
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.BusinessLogic

Public Class CompactAddress

    ''' <summary>
    ''' Contact-level details that are offered as defaults to the address editor and copied into the
    ''' contact fields while cbUseDetails is ticked. NewContactDetailsAvailable sets them.
    ''' SetCheckBox looks them up when all four are still Nothing.
    ''' </summary>
    Private m_sDefaultAddressContact As String
    Private m_sDefaultTel As String
    Private m_sDefaultFax As String
    Private m_sDefaultEmail As String
    ''' <summary>
    ''' Copied from AppEngine.ConnectionBroker when AppEngine is set and again on Load. The business
    ''' objects created here are built with it, so AppEngine must be set before anything is loaded
    ''' or saved.
    ''' </summary>
    Private m_ConnectionString As String
    Private b_ChangesMade As Boolean
    ''' <summary>
    ''' The contact whose addresses are shown. It is read late-bound for ContactID, Code and
    ''' Addresses, and its runtime type picks the customer, supplier, bank or company branch.
    ''' </summary>
    Private m_BObject As Object
    Private m_AppEngine As appEngine
    Private m_BatchAddresses() As cAddress
    ''' <summary>
    ''' True while the contact has no ID yet. In that mode a delete only drops the address from
    ''' memory, a default tick is remembered in m_BatchDefaultAddress, and HaveContactID stores the
    ''' list and then clears the flag.
    ''' </summary>
    Private m_bIsBatchSave As Boolean
    ''' <summary>
    ''' The address ticked as default while in batch mode. It has no ID until SaveBatchAddresses
    ''' stores it, which then records it as the default.
    ''' </summary>
    Private m_BatchDefaultAddress As cAddress
    ''' <summary>
    ''' Shared count of live controls. New raises it and CompactAddress_Disposed lowers it.
    ''' </summary>
    Shared m_InstancesOfMe As Integer
    ''' <summary>
    ''' Instance used to fire the company-overview refresh after a company address is saved; the
    ''' handlers themselves are attached to shared events.
    ''' </summary>
    Private m_Events As BRAROZO.SME.Financials.Win.Events.Events
    ''' <summary>
    ''' Index into oAddresses of the address on screen, set from the combo's SelectedIndex. The two
    ''' line up only while every slot is in the combo, because GetEditAddresses leaves out slots
    ''' flagged CancelDelete.
    ''' </summary>
    Private m_iCurrentAddress As Integer
    ''' <summary>
    ''' True after New or Edit until the address is stored, False for Delete. It chooses the SaveAddress branch and decides
    ''' whether DoSave prompts.
    ''' </summary>
    Public m_SaveMode As Boolean
    Private SaveModeOverride As Boolean
    ''' <summary>
    ''' Working list of the contact's addresses, or Nothing when none are held. PopulateFields
    ''' rebuilds it, AddNewAddress grows it and the delete branch of SaveAddress shrinks it. The
    ''' combo holds copies of these objects, not the objects themselves.
    ''' </summary>
    Public oAddresses() As cAddress
    ''' <summary>
    ''' Scratch reference for the address being saved. SaveAddress and SaveBatchAddresses point it
    ''' at a slot of oAddresses and afterwards replace it with a fresh cAddress.
    ''' </summary>
    Public oNewAddress As cAddress = New cAddress(m_ConnectionString)

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' Attaches handlers to the shared events. CompactAddress_Disposed removes the same four,
        ' so any handler added here needs a matching RemoveHandler there; otherwise the shared
        ' event keeps calling a disposed control.
        m_Events = New BRAROZO.SME.Financials.Win.Events.Events
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnBeforeSaveContactEvent, AddressOf ProcessContactForSave
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSelectionChangedEvent, AddressOf ContactSelectionChanged
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnContactDetailsAlteredEvent, AddressOf NewContactDetailsAvailable
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSendContactIDEvent, AddressOf HaveContactID

        m_InstancesOfMe = m_InstancesOfMe + 1

    End Sub

    ''' <summary>
    ''' Set this before Load so the control reads the contact's addresses at load time.
    ''' PopulateControl and contact selection changes replace it later.
    ''' </summary>
    Public Property BusinessObject() As Object
        Get
            Return m_BObject
        End Get
        Set(ByVal value As Object)
            m_BObject = value
        End Set
    End Property
    ''' <summary>
    ''' Lets the host start the control in batch mode for a contact that is not yet stored.
    ''' SaveAddress also turns it on when the contact's ID is 0.
    ''' </summary>
    Public Property BatchSaveMode() As Boolean
        Get
            Return m_bIsBatchSave
        End Get
        Set(ByVal value As Boolean)
            m_bIsBatchSave = value
        End Set
    End Property
    ''' <summary>
    ''' Setting an engine copies its ConnectionBroker into m_ConnectionString. Setting Nothing keeps
    ''' the earlier connection string.
    ''' </summary>
    Public Property AppEngine() As appEngine 'used to hold the appEngine instance
        Get
            Return m_AppEngine
        End Get
        Set(ByVal value As appEngine)

            m_AppEngine = value
            If Not m_AppEngine Is Nothing Then
                m_ConnectionString = m_AppEngine.ConnectionBroker
            Else
                Return
            End If

        End Set
    End Property
    ''' <summary>
    ''' Reloads for a newly selected contact. PopulateFields reads its addresses and shows the first
    ''' one, then the combo is refilled, and Edit and Delete are enabled only when the combo has
    ''' entries.
    ''' </summary>
    Protected Sub ContactSelectionChanged(ByVal m_contact As Object)
        PopulateFields(m_contact)
        cmbDescription.Items.Clear()
        GetEditAddresses()
        If cmbDescription.Items.Count > 0 Then
            cmbDescription.SelectedIndex = 0
        End If
        btnEdit.Enabled = cmbDescription.Items.Count > 0
        btnSaveDelete.Enabled = btnEdit.Enabled
    End Sub
    ''' <summary>
    ''' Public entry for loading a given contact. Unlike ContactSelectionChanged, it does not
    ''' rebuild the combo.
    ''' </summary>
    Public Sub PopulateControl(ByVal obj As Object)
        PopulateFields(obj)
    End Sub
    ''' <summary>
    ''' Stores the contact-level detail that changed, then DoCheckBox re-copies all four details
    ''' into the fields if cbUseDetails is ticked, so a linked address follows the contact.
    ''' ContactDetail values not listed here are ignored.
    ''' </summary>
    Protected Sub NewContactDetailsAvailable(ByVal DETAIL As ContactDetail, ByVal sNewDetail As String)
        Select Case DETAIL
            Case ContactDetail.ADDRESS_CONTACT
                m_sDefaultAddressContact = sNewDetail

            Case ContactDetail.Email
                m_sDefaultEmail = sNewDetail

            Case ContactDetail.Fax
                m_sDefaultFax = sNewDetail

            Case ContactDetail.Tel
                m_sDefaultTel = sNewDetail

        End Select
        DoCheckBox()
    End Sub
    ''' <summary>
    ''' Raised once the contact has been stored and has an ID. Only in batch mode does it write the
    ''' held addresses; it then leaves batch mode, so later saves go straight to storage.
    ''' </summary>
    Protected Sub HaveContactID(ByVal pContactID As Integer)
        If m_bIsBatchSave Then
            SaveBatchAddresses(pContactID)
            m_bIsBatchSave = False
        End If
    End Sub
    ''' <summary>
    ''' Before the contact is saved, offers to store an address left unsaved after New or Edit.
    ''' </summary>
    Protected Sub ProcessContactForSave(ByRef m_contact As Object)
        DoSave()
    End Sub
    Private Sub CompactAddress_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Repeats the connection-string copy, so an engine set before the control loaded is still
        ' used here.
        If Not m_AppEngine Is Nothing Then
            m_ConnectionString = m_AppEngine.ConnectionBroker

        End If

        ' Addresses are read at load only when both the engine and the contact are present;
        ' otherwise oAddresses keeps whatever it held.
        If Not m_AppEngine Is Nothing Then

            If Not m_BObject Is Nothing Then

                Me.PopulateFields()

            End If

        End If

        txtAddress.MaxLength = 40
        txtAddress1.MaxLength = 40
        txtAddress2.MaxLength = 40
        txtAddress3.MaxLength = 40
        txtAddressContact.MaxLength = 50
        txtCountry.MaxLength = 20
        txtCounty.MaxLength = 20
        txtEmail.MaxLength = 55
        txtFax.MaxLength = 20
        txtPostCode.MaxLength = 8
        txtTel.MaxLength = 20
        txtTown.MaxLength = 25

        cmbDescription.Items.Clear()

        ' Refilling the combo after clearing it keeps one combo entry per address not flagged
        ' CancelDelete.
        Call GetEditAddresses()

        ' Setting SelectedIndex to 0 throws when oAddresses holds slots but the combo is empty.
        ' The Catch then disables Edit and Delete instead of failing the load.
        Try

            If Not oAddresses Is Nothing Then

                cmbDescription.SelectedIndex = 0
                m_iCurrentAddress = 0
                btnEdit.Enabled = True
                btnSaveDelete.Enabled = True

            Else

                btnEdit.Enabled = False
                btnSaveDelete.Enabled = False

            End If

        Catch ex As Exception

            btnEdit.Enabled = False
            btnSaveDelete.Enabled = False

        End Try

        ' Redraws the fields from m_iCurrentAddress. A Nothing list leaves the fields as
        ' PopulateFields left them.
        ShowAddress()


    End Sub
    ''' <summary>
    ''' Replaces oAddresses with the addresses stored for m_BObject's ContactID. The loader is
    ''' chosen by comparing the object's runtime type with a freshly built customer, company,
    ''' supplier or bank; an object of any other type leaves oAddresses Nothing. m_BObject must
    ''' already be set, because it is read without a Nothing check. The first address is shown with
    ''' m_iCurrentAddress reset to 0; otherwise the fields are cleared.
    ''' </summary>
    Private Function PopulateFields(Optional ByVal pBObject As Object = Nothing)

        Dim iContactID As Integer
        Dim n As Integer
        Dim dbAddress As New cAddress(m_ConnectionString)
        Dim dbCustomer As New cCustomer(m_ConnectionString)
        Dim dbSupplier As New cSupplier(m_ConnectionString)
        Dim dbBank As New cBank(m_ConnectionString)
        Dim dbCompany As New cCompany(m_ConnectionString)

        If Not pBObject Is Nothing Then
            m_BObject = pBObject
        End If


        iContactID = m_BObject.ContactID
        ' Cleared first, so a contact with no stored addresses does not keep the previous
        ' contact's list.
        oAddresses = Nothing

        ' At most one of these type tests can match, so the shared counter n starts at 0 for
        ' whichever branch runs.
        If m_BObject.GetType Is dbCustomer.GetType Then
            dbCustomer.Addresses.Populate(m_ConnectionString, iContactID)
            If dbCustomer.Addresses.Count > 0 Then
                ' ReDim Preserve on a Nothing array simply creates it. For example, 3 stored
                ' addresses give slots 0 to 2.
                ReDim Preserve oAddresses(dbCustomer.Addresses.Count - 1)
                Do While n < dbCustomer.Addresses.Count
                    oAddresses(n) = dbCustomer.Addresses.Items(n)
                    dbAddress.Address1 = oAddresses(n).Address1
                    dbAddress.Address2 = oAddresses(n).Address2
                    dbAddress.Address3 = oAddresses(n).Address3
                    dbAddress.Town = oAddresses(n).Town
                    dbAddress.County = oAddresses(n).County
                    dbAddress.Postcode = oAddresses(n).Postcode
                    dbAddress.Country = oAddresses(n).Country
                    dbAddress.AddressContact = oAddresses(n).AddressContact
                    dbAddress.Fax = oAddresses(n).Fax
                    dbAddress.Telephone = oAddresses(n).Telephone
                    dbAddress.EMail = oAddresses(n).EMail
                    n = n + 1
                Loop
            End If
        End If

        If m_BObject.GetType Is dbCompany.GetType Then
            dbCompany.Addresses.Populate(m_ConnectionString, iContactID)
            If dbCompany.Addresses.Count > 0 Then
                ReDim Preserve oAddresses(dbCompany.Addresses.Count - 1)
                Do While n < dbCompany.Addresses.Count
                    oAddresses(n) = dbCompany.Addresses.Items(n)
                    n = n + 1
                Loop
            End If
        End If

        If m_BObject.GetType Is dbSupplier.GetType Then
            dbSupplier.Addresses.Populate(m_ConnectionString, iContactID)
            If dbSupplier.Addresses.Count > 0 Then
                ReDim Preserve oAddresses(dbSupplier.Addresses.Count - 1)

                Do While n < dbSupplier.Addresses.Count
                    oAddresses(n) = dbSupplier.Addresses.Items(n)
                    n = n + 1
                Loop
            End If
        End If


        If m_BObject.GetType Is dbBank.GetType Then
            dbBank.Addresses.Populate(m_ConnectionString, iContactID)
            If dbBank.Addresses.Count > 0 Then
                ReDim Preserve oAddresses(dbBank.Addresses.Count - 1)
                While n < dbBank.Addresses.Count
                    oAddresses(n) = dbBank.Addresses.Items(n)
                    n = n + 1
                End While
            End If
        End If

        If Not oAddresses Is Nothing Then
            If oAddresses.Length > 0 Then
                m_iCurrentAddress = 0
                txtAddress1.Text = oAddresses(m_iCurrentAddress).Address1
                txtAddress2.Text = oAddresses(m_iCurrentAddress).Address2
                txtAddress3.Text = oAddresses(m_iCurrentAddress).Address3
                txtTown.Text = oAddresses(m_iCurrentAddress).Town
                txtCounty.Text = oAddresses(m_iCurrentAddress).County
                txtPostCode.Text = oAddresses(m_iCurrentAddress).Postcode
                txtCountry.Text = oAddresses(m_iCurrentAddress).Country
                txtAddressContact.Text = oAddresses(m_iCurrentAddress).AddressContact

                ' The contact fields are overwritten only when at least one of fax, telephone or
                ' email is set. If all three are empty, those boxes keep their earlier text.
                If oAddresses(m_iCurrentAddress).Fax <> "" Or oAddresses(m_iCurrentAddress).Telephone <> "" Or oAddresses(m_iCurrentAddress).EMail <> "" Then
                    txtFax.Text = oAddresses(m_iCurrentAddress).Fax
                    txtTel.Text = oAddresses(m_iCurrentAddress).Telephone
                    txtEmail.Text = oAddresses(m_iCurrentAddress).EMail
                End If

                Call ShowSaveMode(False)

            Else
                Call ClearScreenValues()
                Call ShowSaveMode(True)

            End If
        Else
            Call ClearScreenValues()
            Call ShowSaveMode(True)

        End If

    End Function
    Private Sub btnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNew.Click

        ' The current default is read first, because its result tells UpdateDefaultAddress whether
        ' to update the existing default record or create a new one.
        Dim bOriginalDefaultAddress As Boolean = Me.GetDefaultAddress()
        Dim frmAddress As ContactAddressEditor

        ' Marks an unsaved New, so SaveAddress takes its store branch and DoSave would prompt.
        m_SaveMode = True

        frmAddress = New ContactAddressEditor
        frmAddress.DefaultContact = m_sDefaultAddressContact
        frmAddress.DefaultTelephone = m_sDefaultTel
        frmAddress.DefaultFax = m_sDefaultFax
        frmAddress.DefaultEmail = m_sDefaultEmail
        frmAddress.chkDefault.Visible = True

        If frmAddress.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The editor's Address goes into the combo directly rather than through
            ' GetEditAddresses.
            cmbDescription.Items.Add(frmAddress.Address)
            ' Appends an empty slot at the end and points m_iCurrentAddress at it, so the lines
            ' below fill the new slot. It also clears the fields and unticks cbUseDetails.
            AddNewAddress()
            oAddresses(m_iCurrentAddress).Description = frmAddress.Description.Text
            oAddresses(m_iCurrentAddress).Address1 = frmAddress.Address1.Text
            oAddresses(m_iCurrentAddress).Address2 = frmAddress.Address2.Text
            oAddresses(m_iCurrentAddress).Address3 = frmAddress.Address3.Text
            oAddresses(m_iCurrentAddress).Town = frmAddress.Town.Text
            oAddresses(m_iCurrentAddress).County = frmAddress.County.Text
            oAddresses(m_iCurrentAddress).Postcode = frmAddress.Postcode.Text
            oAddresses(m_iCurrentAddress).Country = frmAddress.Country.Text
            oAddresses(m_iCurrentAddress).AddressContact = frmAddress.AddressContact.Text
            oAddresses(m_iCurrentAddress).Telephone = frmAddress.Telephone.Text
            oAddresses(m_iCurrentAddress).Fax = frmAddress.Fax.Text
            oAddresses(m_iCurrentAddress).EMail = frmAddress.Email.Text
            ' AddressID 0 makes SaveAddress insert rather than update.
            oAddresses(m_iCurrentAddress).AddressID = 0
            ' With a stored contact this inserts the address now. With ContactID 0 it only
            ' switches on batch mode and keeps the address in memory.
            SaveAddress()
            ' If the selection changes, SelectedIndexChanged moves m_iCurrentAddress to the combo
            ' index and redraws the fields.
            cmbDescription.SelectedItem = frmAddress.Address
            ' This check comes after SaveAddress, so a contact without an ID is already in batch
            ' mode and the tick is remembered for SaveBatchAddresses. Otherwise the AddressID of
            ' the last slot, the new address, is written as the default.
            If frmAddress.chkDefault.Checked = True Then
                If m_bIsBatchSave Then
                    m_BatchDefaultAddress = oAddresses(oAddresses.Length - 1)
                Else
                    UpdateDefaultAddress(oAddresses(oAddresses.Length - 1).AddressID.ToString, bOriginalDefaultAddress)
                End If
            End If
        End If
        frmAddress.Dispose()
    End Sub
    Private Sub btnSaveDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveDelete.Click

        ' Clearing m_SaveMode sends SaveAddress down its delete branch for the address on screen.
        m_SaveMode = False

        SaveAddress()

    End Sub
    Private Sub txtEmail_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEmail.TextChanged

    End Sub
    Private Sub txtTel_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTel.TextChanged

    End Sub
    Private Sub txtFax_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFax.TextChanged

    End Sub
    ''' <summary>
    ''' Ticking copies the contact-level details into the fields and locks them. Unticking unlocks
    ''' the fields and blanks them.
    ''' </summary>
    Private Sub cbUseDetails_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbUseDetails.CheckedChanged

        FetchContactDetails(cbUseDetails.Checked)

    End Sub
    ''' <summary>
    ''' Builds a copy of oAddresses without the slot at iPlaceHolder; it is used in batch mode,
    ''' where the address was never stored. When the copy has a single slot it becomes oAddresses,
    ''' or Nothing if that slot is empty. The fields are redrawn afterwards.
    ''' </summary>
    Private Function RemoveAddressFromMemory(ByVal iPlaceHolder As Integer)

        Dim n As Integer
        Dim j As Integer
        Dim dbAddress As New cAddress(m_ConnectionString)

        Dim oTempAddress() As cAddress

        If Not oAddresses Is Nothing Then

            ReDim Preserve oTempAddress(oAddresses.Length - 1)

            ' n walks the source and j the copy, and n skips iPlaceHolder without advancing j. For
            ' example, removing index 1 of 3 copies slots 0 and 2 into positions 0 and 1.
            Do While j < oTempAddress.Length - 1

                If n <> iPlaceHolder Then

                    oTempAddress(j) = dbAddress
                    oTempAddress(j) = oAddresses(n)
                    j += 1

                End If

                n += 1

            Loop

        End If

        If oTempAddress.Length = 1 Then

            If oTempAddress(0) Is Nothing Then

                oTempAddress = Nothing
                oAddresses = Nothing

            Else

                ReDim oAddresses(oTempAddress.Length - 1)
                oAddresses = oTempAddress

            End If

        End If

        Call ShowAddress()

    End Function
    ''' <summary>
    ''' Grows oAddresses by one slot, keeping the existing entries, and makes that last slot current
    ''' with a blank cAddress. For example, 2 held addresses become 3 slots with m_iCurrentAddress =
    ''' 2, and no list becomes a single slot 0.
    ''' </summary>
    Private Function AddNewAddress()

        Dim iDummy As Integer
        Dim dbAddress As New cAddress(m_ConnectionString)

        If Not oAddresses Is Nothing Then
            iDummy = oAddresses.Length
        End If

        If oAddresses Is Nothing Then
            ReDim Preserve oAddresses(0)
        Else
            ReDim Preserve oAddresses(oAddresses.Length)
        End If

        m_iCurrentAddress = iDummy
        oAddresses(m_iCurrentAddress) = dbAddress

        Call ClearScreenValues()

        cbUseDetails.Checked = False

    End Function
    ''' <summary>
    ''' Copies the current slot into every text box and skips an empty slot. A zero-length array
    ''' clears the boxes, and a Nothing list leaves them unchanged. m_iCurrentAddress must lie
    ''' within the array.
    ''' </summary>
    Private Function ShowAddress()

        If Not oAddresses Is Nothing Then

            If oAddresses.Length > 0 Then

                If Not oAddresses(m_iCurrentAddress) Is Nothing Then


                    txtAddress1.Text = oAddresses(m_iCurrentAddress).Address1
                    txtAddress2.Text = oAddresses(m_iCurrentAddress).Address2
                    txtAddress3.Text = oAddresses(m_iCurrentAddress).Address3
                    txtTown.Text = oAddresses(m_iCurrentAddress).Town
                    txtCounty.Text = oAddresses(m_iCurrentAddress).County
                    txtPostCode.Text = oAddresses(m_iCurrentAddress).Postcode
                    txtCountry.Text = oAddresses(m_iCurrentAddress).Country
                    txtAddressContact.Text = oAddresses(m_iCurrentAddress).AddressContact
                    txtFax.Text = oAddresses(m_iCurrentAddress).Fax
                    txtTel.Text = oAddresses(m_iCurrentAddress).Telephone
                    txtEmail.Text = oAddresses(m_iCurrentAddress).EMail

                End If

            Else
                txtAddress1.Text = ""
                txtAddress2.Text = ""
                txtAddress3.Text = ""
                txtTown.Text = ""
                txtCounty.Text = ""
                txtPostCode.Text = ""
                txtCountry.Text = ""
                txtAddressContact.Text = ""
                txtFax.Text = ""
                txtTel.Text = ""
                txtEmail.Text = ""

            End If

        End If

    End Function
    Private Function ShowSaveMode(ByVal b_Save As Boolean)

    End Function
    ''' <summary>
    ''' The four contact fields are locked while they mirror the contact-level details, so typing
    ''' cannot break the link. Unlinking blanks them rather than restoring earlier text.
    ''' </summary>
    Private Sub FetchContactDetails(ByVal b_checked As Boolean)

        If b_checked = True Then

            Me.txtAddressContact.Enabled = False
            Me.txtTel.Enabled = False
            Me.txtFax.Enabled = False
            Me.txtEmail.Enabled = False
            txtAddressContact.Text = m_sDefaultAddressContact
            txtTel.Text = m_sDefaultTel
            txtFax.Text = m_sDefaultFax
            txtEmail.Text = m_sDefaultEmail

        Else

            Me.txtAddressContact.Enabled = True
            Me.txtTel.Enabled = True
            Me.txtFax.Enabled = True
            Me.txtEmail.Enabled = True
            txtAddressContact.Text = ""
            txtTel.Text = ""
            txtFax.Text = ""
            txtEmail.Text = ""

        End If

    End Sub
    ''' <summary>
    ''' Runs once the contact has its ID. A Nothing slot is skipped. AddressID 0 decides insert
    ''' against update for each address, as in SaveAddress. The address ticked as default in
    ''' batch mode becomes the default once stored.
    ''' </summary>
    Private Function SaveBatchAddresses(ByVal pContactID As Integer)

        Dim n As Integer
        Dim dbDummyAddress As New cAddress(m_ConnectionString)

        If Not oAddresses Is Nothing Then
            Do While n < oAddresses.Length

                oNewAddress = Nothing

                If oNewAddress Is Nothing Then
                    oNewAddress = New cAddress(m_ConnectionString)
                End If

                If Not oAddresses(n) Is Nothing Then

                    ' From here oNewAddress refers to the slot itself, so whatever is set through
                    ' it lands on the object in oAddresses.
                    oNewAddress = oAddresses(n)
                    oNewAddress.ConnectionBroker = m_ConnectionString
                    oNewAddress.ContactID = pContactID
                    oNewAddress.LastChange = Date.Now()

                    If oNewAddress.AddressID = 0 Then

                        oNewAddress.NewRecord = True

                    Else

                        oNewAddress.NewRecord = False

                    End If

                    oNewAddress.Save()

                    ' A reference comparison. m_BatchDefaultAddress was taken from oAddresses by
                    ' New or Edit, so only that same object matches. GetDefaultAddress decides
                    ' whether the default record is updated or created.
                    If oNewAddress Is m_BatchDefaultAddress Then
                        UpdateDefaultAddress(CStr(oNewAddress.AddressID), GetDefaultAddress())
                    End If

                    oNewAddress = Nothing
                    oNewAddress = New cAddress(m_ConnectionString)

                End If

                n = n + 1

            Loop

        End If

    End Function
    ''' <summary>
    ''' Two branches chosen by m_SaveMode. When True and the contact is stored, the current slot is
    ''' inserted or updated, the contact's Addresses list is reloaded from storage, a company also
    ''' fires the overview refresh, and the function returns. When True with ContactID 0, it only
    ''' switches on batch mode. When False, the current address is deleted, from storage or, in
    ''' batch mode, from memory, and the list, combo and buttons are rebuilt.
    ''' </summary>
    Public Function SaveAddress()

        Dim dbDummyAddress2 As New cAddress(m_ConnectionString)
        Dim dbNewAddressList As cAddressList
        Dim n As Integer
        Dim oAddress_Cancel_Delete As cAddress
        Dim dbCompany As cCompany
        Dim oTempAddresses() As cAddress

        If m_SaveMode = True Then

            If Not m_BObject Is Nothing Then

                ' A ContactID of 0 means the contact itself has not been stored yet.
                If m_BObject.ContactID <> 0 Then

                    If Not oAddresses Is Nothing Then

                        oNewAddress = oAddresses(m_iCurrentAddress)
                        oNewAddress.ConnectionBroker = m_ConnectionString
                        oNewAddress.ContactID = CInt(m_BObject.ContactID)
                        oNewAddress.LastChange = Date.Now()

                        ' An AddressID of 0 marks a slot that was never stored, as set by btnNew;
                        ' any other ID is updated in place.
                        If oNewAddress.AddressID = 0 Then
                            oNewAddress.NewRecord = True
                        Else
                            oNewAddress.NewRecord = False
                        End If

                        oNewAddress.Save()

                        ' Reloaded from storage so m_BObject's Addresses matches what was just
                        ' saved; oAddresses itself is not reloaded.
                        dbNewAddressList = New cAddressList
                        dbNewAddressList.Populate(m_ConnectionString, CInt(m_BObject.ContactID))
                        m_BObject.Addresses.clear()
                        m_BObject.Addresses = dbNewAddressList

                        If Not m_BObject Is Nothing Then
                            dbCompany = New cCompany(m_ConnectionString)
                            If m_BObject.GetType Is dbCompany.GetType Then
                                m_Events.FireRefreshCompanyOverviewEvent(m_AppEngine)
                            End If
                        End If

                        oNewAddress = Nothing
                        oNewAddress = New cAddress(m_ConnectionString)

                        ' The address is stored, so nothing is left for DoSave to prompt about.
                        m_SaveMode = False
                        ShowSaveMode(False)
                        Exit Function

                    End If

                Else

                    'Is in a 'BatchSave' mode
                    m_bIsBatchSave = True

                End If

            End If

        End If


        If m_SaveMode = False Then

            oAddress_Cancel_Delete = New cAddress(m_ConnectionString)

            'We are 'Deleting'

            If Not oAddresses Is Nothing Then

                ' Holds the object being removed, so it can be flagged after the delete.
                oAddress_Cancel_Delete = oAddresses(m_iCurrentAddress)

                If m_bIsBatchSave Then

                    RemoveAddressFromMemory(m_iCurrentAddress)

                Else

                    oAddress_Cancel_Delete.Delete()

                End If

                ' Flagging the removed object lets the rebuild below and GetEditAddresses leave it
                ' out.
                oAddress_Cancel_Delete.CancelDelete = True

                n = 0

                If Not oAddresses Is Nothing Then

                    ' The copy is one slot shorter than oAddresses, leaving room for everything
                    ' except the flagged entry. For example, deleting index 1 of 3 copies slots 0
                    ' and 2.
                    ReDim Preserve oTempAddresses(oAddresses.Length - 2)

                    For Each dbAddress As cAddress In oAddresses

                        If dbAddress.CancelDelete <> True Then

                            oTempAddresses(n) = dbDummyAddress2
                            oTempAddresses(n) = dbAddress
                            n = n + 1

                        End If

                    Next

                Else

                    ReDim oTempAddresses(-1)

                End If

                ReDim oAddresses(oTempAddresses.Length - 1)
                oAddresses = oTempAddresses

                ' The combo is refilled so its indexes match oAddresses again, and the first
                ' remaining address is selected if one exists.
                cmbDescription.Items.Clear()
                GetEditAddresses()

                If oAddresses.Length <> 0 Then

                    cmbDescription.SelectedIndex = 0
                    m_iCurrentAddress = 0

                    btnEdit.Enabled = True
                    btnSaveDelete.Enabled = True

                Else
                    btnEdit.Enabled = False
                    btnSaveDelete.Enabled = False

                End If

                ShowAddress()

            End If

        End If

        ShowSaveMode(False)

    End Function
    ''' <summary>
    ''' Ticks cbUseDetails when all four contact fields match the contact-level details, ignoring
    ''' case, and does nothing unless all four fields are non-empty. When no details have arrived
    ''' yet, they are read from the stored customer, supplier or bank by Code, or from a refreshed
    ''' company object.
    ''' </summary>
    Private Function SetCheckBox()

        If txtAddressContact.Text <> "" And txtEmail.Text <> "" And txtTel.Text <> "" And txtFax.Text <> "" Then

            ' The lookup runs only while all four are Nothing. Once a detail event has set any of
            ' them, no lookup is made.
            If m_sDefaultAddressContact Is Nothing And m_sDefaultEmail Is Nothing And m_sDefaultFax Is Nothing And m_sDefaultTel Is Nothing Then

                Dim dbCustomer As New cCustomer(m_ConnectionString)
                Dim dbCustomerList As New cCustomerList
                Dim dbSupplier As New cSupplier(m_ConnectionString)
                Dim dbSupplierList As New cSupplierList
                Dim dbBank As New cBank(m_ConnectionString)
                Dim dbBankList As New cBankList
                Dim dbCompany As New cCompany(m_ConnectionString)

                If m_BObject.GetType Is dbCustomer.GetType Then
                    dbCustomerList.Populate(m_ConnectionString, m_BObject.Code)
                    ' Takes the first record that the code returns.
                    dbCustomer = dbCustomerList(0)
                    m_sDefaultAddressContact = dbCustomer.PrimaryContact
                    m_sDefaultEmail = dbCustomer.Email
                    m_sDefaultTel = dbCustomer.Telephone
                    m_sDefaultFax = dbCustomer.Fax
                End If

                If m_BObject.GetType Is dbSupplier.GetType Then
                    dbSupplierList.Populate(m_ConnectionString, m_BObject.Code)
                    dbSupplier = dbSupplierList(0)
                    m_sDefaultAddressContact = dbSupplier.PrimaryContact
                    m_sDefaultEmail = dbSupplier.Email
                    m_sDefaultTel = dbSupplier.Telephone
                    m_sDefaultFax = dbSupplier.Fax
                End If

                If m_BObject.GetType Is dbBank.GetType Then
                    dbBankList.Populate(m_ConnectionString, m_BObject.Code)
                    dbBank = dbBankList(0)
                    m_sDefaultAddressContact = dbBank.PrimaryContact
                    m_sDefaultEmail = dbBank.Email
                    m_sDefaultTel = dbBank.Telephone
                    m_sDefaultFax = dbBank.Fax
                End If

                If m_BObject.GetType Is dbCompany.GetType Then
                    dbCompany.Refresh()
                    m_sDefaultAddressContact = dbCompany.PrimaryContact
                    m_sDefaultEmail = dbCompany.Email
                    m_sDefaultTel = dbCompany.Telephone
                    m_sDefaultFax = dbCompany.Fax
                End If


            End If


            ' Case is ignored, so "SMITH" and "Smith" count as equal. All four fields must match.
            If UCase(m_sDefaultAddressContact) = UCase(txtAddressContact.Text) And UCase(m_sDefaultEmail) = UCase(txtEmail.Text) And UCase(m_sDefaultTel) = UCase(txtTel.Text) And UCase(m_sDefaultFax) = UCase(txtFax.Text) Then

                cbUseDetails.Checked = True

            Else

                cbUseDetails.Checked = False

            End If

        End If

    End Function
    ''' <summary>
    ''' Prompts only after a New or Edit not yet stored and when at least one address is held. Answering No leaves
    ''' the changes unsaved.
    ''' </summary>
    Private Sub DoSave()


        Dim MSG As MsgBoxResult


        If m_SaveMode = True Then

            If Not oAddresses Is Nothing Then

                If oAddresses.Length > 0 Then

                    ' The message box holds up the contact save until it is answered. Yes runs the
                    ' store branch of SaveAddress for the current slot.
                    MSG = MsgBox("Would you like to save your new address details?" & vbCrLf & "Choosing not to save will cause you to lose your work.", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Save")

                    If MSG = MsgBoxResult.Yes Then

                        SaveAddress()

                    End If

                End If

            End If

        End If

    End Sub
    ''' <summary>
    ''' Refreshes the linked fields only while cbUseDetails is ticked. An unticked box is left
    ''' alone, because FetchContactDetails(False) would blank the fields.
    ''' </summary>
    Private Sub DoCheckBox()

        If cbUseDetails.Checked Then
            FetchContactDetails(True)
        End If

    End Sub
    Private Enum AddressSegment
        ADDRESS1
        ADDRESS2
        ADDRESS3
        TOWN
        COUNTY
        POSTCODE
        COUNTRY
    End Enum
    ''' <summary>
    ''' Switches the first band of ugAddressCard to card view and then reapplies the look.
    ''' </summary>
    Private Sub SetupForNewBand()
        ugAddressCard.DisplayLayout.Bands(0).CardView = True

        ApplyCurrentLook()
    End Sub
    ''' <summary>
    ''' Resets the band's card and override settings before applying merged-label cards with single
    ''' borders and no cell spacing, so repeated calls do not pile settings on top of each other.
    ''' </summary>
    Private Sub ApplyCurrentLook()

        Dim band As Infragistics.Win.UltraWinGrid.UltraGridBand = Me.ugAddressCard.DisplayLayout.Bands(0)

        band.CardSettings.Reset()
        band.Override.Reset()

        band.ResetHeaderVisible()

        Me.ugAddressCard.SupportThemes = True
        band.Override.HeaderAppearance.AlphaLevel = 128 ' for XP Scenic style
        band.CardSettings.Style = Infragistics.Win.UltraWinGrid.CardStyle.MergedLabels
        band.Override.CellSpacing = 0
        band.Override.BorderStyleRow = Windows.Forms.BorderStyle.FixedSingle


    End Sub

    ''' <summary>
    ''' Sets up a single card of fixed size, captioned by the Address field and without scrollbars.
    ''' It reads m_AppEngine.ConnectionBroker directly, so an engine must be set first.
    ''' </summary>
    Private Function ConfigureAddressView()

        SetupForNewBand()
        ApplyCurrentLook()

        Dim band As Infragistics.Win.UltraWinGrid.UltraGridBand = ugAddressCard.DisplayLayout.Bands(0)

        band.CardView = True
        band.CardSettings.CaptionLines = 1
        band.CardSettings.AllowSizing = False
        Dim dbAddress As New cAddress(m_AppEngine.ConnectionBroker)
        band.CardSettings.CaptionField = "Address"
        band.CardSettings.CardScrollbars = Infragistics.Win.UltraWinGrid.CardScrollbars.None
        band.CardSettings.MaxCardAreaCols = 1
        band.CardSettings.MaxCardAreaRows = 1
        band.CardSettings.Style = Infragistics.Win.UltraWinGrid.CardStyle.MergedLabels
        band.CardSettings.AutoFit = True
        band = Nothing


    End Function

    Private Sub ugAddressCard_InitializeLayout(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles ugAddressCard.InitializeLayout


    End Sub

    ''' <summary>
    ''' Context-menu tooling, rebuilt on each right-click by ugAddressCard_MouseDown.
    ''' </summary>
    Private WithEvents uToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Private WithEvents uToolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("uToolbar")
    Private WithEvents uContextMenu As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("uContextMenu")
    Private WithEvents btNewAddress As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btDeleteAddress As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btNewBankAccount As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btDeleteBankAccount As Infragistics.Win.UltraWinToolbars.ButtonTool

    ''' <summary>
    ''' Only a right-click does anything: it rebuilds the toolbar manager's tools and the popup menu
    ''' from Tools.CreateAddressButtons, then shows the menu. Every other button returns without
    ''' change.
    ''' </summary>
    Private Sub ugAddressCard_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ugAddressCard.MouseDown

        Dim dtpTop As System.Drawing.Point = New System.Drawing.Point
        Dim dtpBottom As System.Drawing.Point = New System.Drawing.Point
        Dim btnSingleTool As Infragistics.Win.UltraWinToolbars.ButtonTool
        Dim mcToolButton As Microsoft.VisualBasic.Collection
        Dim oTools As Tools
        Dim dbDummyCustomer As New cCustomer(m_ConnectionString)
        Dim dbDummySupplier As New cSupplier(m_ConnectionString)
        Dim dbDummyBank As New cBank(m_ConnectionString)

        dtpTop.X = e.X
        dtpTop.Y = e.Y

        ' SetupContextButtons runs only while either button field is Nothing, so the two buttons
        ' are built once.
        If btNewAddress Is Nothing Or btDeleteAddress Is Nothing Then

            Call SetupContextButtons()

        End If

        Select Case e.Button

            Case Windows.Forms.MouseButtons.Left
                Exit Sub

            Case Windows.Forms.MouseButtons.Right

                'Clear all existing contextual buttons
                uContextMenu.Tools.Clear()
                ' Everything is cleared first, so each right-click rebuilds the menu from nothing
                ' instead of adding to the previous one.
                uToolbar.Tools.Clear()
                uToolbarManager.Tools.Clear()
                uToolbarManager.Toolbars.Clear()

                ' AddToolbar creates a new toolbar under the old one's key, and uToolbar is
                ' pointed at that new toolbar.
                uToolbar = uToolbarManager.Toolbars.AddToolbar(uToolbar.Key)
                uToolbarManager.DockWithinContainer = Me

                uContextMenu.SharedProps.DisplayStyle = ToolDisplayStyle.ImageAndText
                uContextMenu.Settings.PopupStyle = PopupStyle.Menu
                uContextMenu.Settings.IsSideStripVisible = Infragistics.Win.DefaultableBoolean.False

                uToolbarManager.Tools.Add(uContextMenu)
                uToolbar.Tools.AddTool(uContextMenu.Key)
                oTools = New Tools(m_AppEngine)
                'Lets add in the buttons
                mcToolButton = oTools.CreateAddressButtons

                ' Each button is registered with the manager before the menu refers to it by key.
                ' Nothing entries in the collection are skipped.
                For Each btnSingleTool In mcToolButton
                    If Not btnSingleTool Is Nothing Then
                        uToolbarManager.Tools.Add(btnSingleTool)
                        uContextMenu.Tools.AddTool(btnSingleTool.Key)

                    End If
                Next

                uContextMenu.ShowPopup()

            Case Windows.Forms.MouseButtons.Middle
                Exit Sub

            Case Windows.Forms.MouseButtons.XButton1
                Exit Sub

            Case Windows.Forms.MouseButtons.XButton2
                Exit Sub

            Case Windows.Forms.MouseButtons.None

        End Select


    End Sub
    ''' <summary>
    ''' Builds the New and Delete address buttons, keyed by their ToolbuttonKey names, both with the
    ''' same image.
    ''' </summary>
    Private Function SetupContextButtons()

        btNewAddress = New Infragistics.Win.UltraWinToolbars.ButtonTool(BRAROZO.SME.ToolbuttonKey.CONTACT_ADDRESS_NEW.ToString)
        btNewAddress.SharedProps.Caption = "New Address"
        btNewAddress.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        btNewAddress.SharedProps.AppearancesSmall.Appearance.Image = Images.Image(ImageName.Document_New)

        btDeleteAddress = New Infragistics.Win.UltraWinToolbars.ButtonTool(BRAROZO.SME.ToolbuttonKey.CONTACT_ADDRESS_DELETE.ToString)
        btDeleteAddress.SharedProps.Caption = "Delete Address"
        btDeleteAddress.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        btDeleteAddress.SharedProps.AppearancesSmall.Appearance.Image = Images.Image(ImageName.Document_New)


    End Function
    ''' <summary>
    ''' Detaches the four shared-event handlers added in New. Without this, the shared events would
    ''' keep calling into the disposed control.
    ''' </summary>
    Private Sub CompactAddress_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed

        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnBeforeSaveContactEvent, AddressOf ProcessContactForSave
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSelectionChangedEvent, AddressOf ContactSelectionChanged
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnContactDetailsAlteredEvent, AddressOf NewContactDetailsAvailable
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSendContactIDEvent, AddressOf HaveContactID

        ' Keeps the shared count of live controls in step with New.
        m_InstancesOfMe = m_InstancesOfMe - 1


    End Sub
    ''' <summary>
    ''' Blanks every address field and unticks cbUseDetails. If the box was ticked, its
    ''' CheckedChanged then runs FetchContactDetails(False) and unlocks the contact fields.
    ''' </summary>
    Public Function ClearScreenValues()
        txtAddress1.Text = ""
        txtAddress2.Text = ""
        txtAddress3.Text = ""
        txtTown.Text = ""
        txtCounty.Text = ""
        txtPostCode.Text = ""
        txtCountry.Text = ""
        txtAddressContact.Text = ""
        txtEmail.Text = ""
        txtFax.Text = ""
        txtTel.Text = ""
        cbUseDetails.Checked = False

    End Function

    Private Sub txtPostcode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPostCode.TextChanged


    End Sub

    Private Sub txtAddress1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAddress1.TextChanged


    End Sub

    Private Sub txtAddress2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAddress2.TextChanged


    End Sub

    Private Sub txtAddress3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAddress3.TextChanged


    End Sub

    Private Sub txtAddressContact_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAddressContact.TextChanged


    End Sub

    Private Sub txtTown_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTown.TextChanged


    End Sub

    Private Sub txtCounty_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCounty.TextChanged


    End Sub

    Private Sub txtCountry_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCountry.TextChanged


    End Sub

    ''' <summary>
    ''' Owner-draws each combo entry, with the address description on the left and its position as
    ''' (n/total) on the right. The position is measured from a fixed sample sized to the number of
    ''' digits in the total, so the column does not shift between entries. For example, 12 items
    ''' measure "(88/88)" and item 3 prints "(3/12)".
    ''' </summary>
    Private Sub cmbDescription_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cmbDescription.DrawItem
        ' An index below 0 has no item to read, so nothing is drawn.
        If e.Index < 0 Then
            Return
        End If

        ' Items must be cAddress, because the cast throws for any other type.
        Dim sDescription As String = CType(cmbDescription.Items(e.Index), cAddress).Description

        Dim sIndex As String = "(" & (e.Index + 1).ToString & "/" & cmbDescription.Items.Count.ToString & ")"

        Dim iNewX As Integer
        Dim iLinesFilled As Integer
        Dim iCharsFilled As Integer

        Dim sExample As String
        Select Case cmbDescription.Items.Count
            Case Is < 10
                sExample = "(8/8)"
            Case Is < 100
                sExample = "(88/88)"
            Case Else
                sExample = "(888/888)"
        End Select
        Dim szf As SizeF = New SizeF(e.Bounds.Width - 8, e.Bounds.Height)
        Dim sz As SizeF = e.Graphics.MeasureString(sExample, Me.Font, szf, StringFormat.GenericDefault, iLinesFilled, iCharsFilled)

        Dim pt As Point = New Point
        pt.Y = e.Bounds.Y
        ' Right-aligns the position. For example, a 200-pixel-wide item and a 40-pixel sample
        ' start the position at X 160.
        pt.X = e.Bounds.Width - sz.Width

        e.DrawBackground()

        e.Graphics.DrawString(sDescription, Me.Font, SystemBrushes.ControlText, e.Bounds.X, e.Bounds.Y)
        e.Graphics.DrawString(sIndex, Me.Font, SystemBrushes.ControlText, pt.X, pt.Y)

        e.DrawFocusRectangle()
    End Sub

    ''' <summary>
    ''' Keeps m_iCurrentAddress equal to the combo index. The change is ignored while no list is
    ''' held.
    ''' </summary>
    Private Sub cmbDescription_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDescription.SelectedIndexChanged
        If Not oAddresses Is Nothing Then
            m_iCurrentAddress = cmbDescription.SelectedIndex
            ShowAddress()
        End If
    End Sub

    ''' <summary>
    ''' Adds one combo item per address not flagged CancelDelete, each a field-by-field copy.
    ''' Drawing and selection therefore never touch the objects in oAddresses, and edits show in the
    ''' combo only after it is rebuilt.
    ''' </summary>
    Private Sub GetEditAddresses()

        If oAddresses Is Nothing Then
            Return
        End If

        Dim o_tempAddress As cAddress
        Dim o_localAddress As cAddress

        For Each o_tempAddress In oAddresses

            If Not o_tempAddress.CancelDelete Then

                o_localAddress = New cAddress
                o_localAddress.AddressID = o_tempAddress.AddressID
                o_localAddress.Description = o_tempAddress.Description
                o_localAddress.Address1 = o_tempAddress.Address1
                o_localAddress.Address2 = o_tempAddress.Address2
                o_localAddress.Address3 = o_tempAddress.Address3
                o_localAddress.Town = o_tempAddress.Town
                o_localAddress.County = o_tempAddress.County
                o_localAddress.Postcode = o_tempAddress.Postcode
                o_localAddress.Country = o_tempAddress.Country
                o_localAddress.AddressContact = o_tempAddress.AddressContact
                o_localAddress.Telephone = o_tempAddress.Telephone
                o_localAddress.Fax = o_tempAddress.Fax
                o_localAddress.EMail = o_tempAddress.EMail

                cmbDescription.Items.Add(o_localAddress)

            End If

        Next

    End Sub
    ''' <summary>
    ''' Reads the stored default address ID from the cDefaults record with Type 5 and SubType 17,
    ''' the same pair UpdateDefaultAddress writes. A non-empty value returns True, sets IsDefault on
    ''' the held address with that AddressID and clears it on the rest. An empty value returns False
    ''' and leaves the flags alone. The AppEngine property must already hold an engine.
    ''' </summary>
    Private Function GetDefaultAddress() As Boolean

        Dim dbDefault As BRAROZO.SME.Financials.BusinessLogic.cDefaults = New BRAROZO.SME.Financials.BusinessLogic.cDefaults(AppEngine.ConnectionBroker)
        Dim oCurrentAddress As cAddress
        Dim sAddressID As String
        dbDefault.Type = 5
        dbDefault.SubType = 17
        dbDefault.Refresh()
        sAddressID = dbDefault.DefaultValue

        If sAddressID.Length > 0 Then
            'A default address has been set 
            '(I keep this address list populated why anyway - to make user able to have more than one default address overlap in future)
            GetDefaultAddress = True

            If Not oAddresses Is Nothing Then
                For Each oCurrentAddress In oAddresses
                    ' The stored value must convert with CDbl. For example, a stored "42" marks
                    ' the address whose AddressID is 42.
                    If CDbl(sAddressID) = oCurrentAddress.AddressID Then
                        oCurrentAddress.IsDefault = True
                    Else
                        oCurrentAddress.IsDefault = False
                    End If
                Next
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Writes addressId as the default. It updates the existing record when isUpdate is True,
    ''' meaning GetDefaultAddress found one, and creates the record otherwise. It then stores the
    ''' same ID on the current company and saves that company.
    ''' </summary>
    Private Sub UpdateDefaultAddress(ByVal addressId As String, ByVal isUpdate As Boolean)

        Dim dbDefault As BRAROZO.SME.Financials.BusinessLogic.cDefaults = New BRAROZO.SME.Financials.BusinessLogic.cDefaults(m_AppEngine.ConnectionBroker)
        dbDefault.Type = 5
        dbDefault.SubType = 17
        dbDefault.DefaultValue = addressId

        If isUpdate = True Then
            dbDefault.IsNew = False
        Else
            dbDefault.IsNew = True
        End If
        dbDefault.Save()
        m_AppEngine.CurrentCompany.addressId = addressId
        m_AppEngine.CurrentCompany.Save()


    End Sub

    ''' <summary>
    ''' Opens the editor on the current slot. On OK it copies the editor's fields back into that
    ''' slot, stores it through SaveAddress, and rebuilds the combo so the combo's copy shows the
    ''' new description. The default tick is handled before the save: in batch mode the slot is
    ''' remembered for SaveBatchAddresses, and otherwise the slot's existing AddressID is written as
    ''' the default.
    ''' </summary>
    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click

        Dim bOriginalDefaultAddress As Boolean = Me.GetDefaultAddress()
        Dim frmAddress As ContactAddressEditor

        ' Marks an unsaved Edit, so SaveAddress takes its store branch and DoSave would prompt.
        m_SaveMode = True

        frmAddress = New ContactAddressEditor(oAddresses(m_iCurrentAddress))
        frmAddress.DefaultContact = m_sDefaultAddressContact
        frmAddress.DefaultTelephone = m_sDefaultTel
        frmAddress.DefaultFax = m_sDefaultFax
        frmAddress.DefaultEmail = m_sDefaultEmail

        If frmAddress.ShowDialog = Windows.Forms.DialogResult.OK Then

            If frmAddress.chkDefault.Checked = True Then
                If m_bIsBatchSave Then
                    m_BatchDefaultAddress = oAddresses(m_iCurrentAddress)
                Else
                    UpdateDefaultAddress(CStr(oAddresses(m_iCurrentAddress).AddressID), bOriginalDefaultAddress)
                End If
            End If

            oAddresses(m_iCurrentAddress).Description = frmAddress.Description.Text
            oAddresses(m_iCurrentAddress).Address1 = frmAddress.Address1.Text
            oAddresses(m_iCurrentAddress).Address2 = frmAddress.Address2.Text
            oAddresses(m_iCurrentAddress).Address3 = frmAddress.Address3.Text
            oAddresses(m_iCurrentAddress).Town = frmAddress.Town.Text
            oAddresses(m_iCurrentAddress).County = frmAddress.County.Text
            oAddresses(m_iCurrentAddress).Postcode = frmAddress.Postcode.Text
            oAddresses(m_iCurrentAddress).Country = frmAddress.Country.Text
            oAddresses(m_iCurrentAddress).AddressContact = frmAddress.AddressContact.Text
            oAddresses(m_iCurrentAddress).Telephone = frmAddress.Telephone.Text
            oAddresses(m_iCurrentAddress).Fax = frmAddress.Fax.Text
            oAddresses(m_iCurrentAddress).EMail = frmAddress.Email.Text

            Call SaveAddress()

            ' Rebuilds the combo's item copies from oAddresses and repaints it.
            Dim iSelected As Integer = m_iCurrentAddress
            ' The current index was saved above because refilling the combo loses its selection;
            ' it is restored below.
            cmbDescription.Items.Clear()
            GetEditAddresses()
            cmbDescription.SelectedIndex = iSelected
            cmbDescription.Refresh()

            ' Redraws the fields from the updated slot.
            ShowAddress()

        End If

        frmAddress.Dispose()

    End Sub
End Class
