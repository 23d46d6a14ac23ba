' Fills the contact details screen from the business object in m_BObject and writes edits made in
' its combos and text boxes back to that object. PopulateFields does most of the work: it stores
' the object, takes the connection string from m_AppEngine when it is empty, fills the fields,
' places Contact1 and ContactAddress1 on TabPage1, and builds TabPage2 as a balance summary for
' customers and suppliers or as a bank account list for banks. The kind of contact is chosen by
' comparing m_BObject's runtime type with the type of a fresh cCustomer, cSupplier or cBank.
' LoadCategoryCombos, UniqueContactCode and the TextChanged handlers read m_BObject and
' m_ConnectionString without setting them, so they depend on those fields being filled first.
' CancelSave reloads the object from the database and reports the parent GenericForm as closed.
Partial Public Class pContactDetails
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Called with no argument, it redraws the screen from the object already held in m_BObject.
    ''' That field must then be set, because its members are read below with no null check.
    ''' </summary>
    Private Function PopulateFields(Optional ByVal pBObject As Object = Nothing)

        If Not pBObject Is Nothing Then
            ' An object with a ContactID clears the screen before it replaces m_BObject, so no
            ' values from the previous contact stay on screen.
            If ObjectHasContactID(pBObject) Then
                ClearScreenValues()
            End If
        End If

        If Not pBObject Is Nothing Then
            m_BObject = pBObject
        End If

        ' The connection string is taken from m_AppEngine only while it is empty, so a string set
        ' earlier survives later calls. It has to be resolved here, before the three constructors
        ' below receive it.
        If m_ConnectionString = "" Then
            If Not m_AppEngine Is Nothing Then
                m_ConnectionString = m_AppEngine.ConnectionBroker
            End If
        End If

        ' These instances are used only for GetType, as markers that m_BObject's type is compared
        ' against. The comparison uses Is on Type objects, so it matches the exact class only and
        ' not subclasses.
        Dim oCustomer As New cCustomer(m_ConnectionString)

        Dim oSupplier As New cSupplier(m_ConnectionString)

        Dim oBank As New cBank(m_ConnectionString)


        If Not pBObject Is Nothing Then
            m_BObject = pBObject
        End If

        ' m_BObject is typed Object, so BalNow and the other members are late-bound, and the value
        ' is converted to a string for Text.
        Me.txtBalNow.Text = m_BObject.BalNow
        ' When the contact has no PSDisc, the combo text is not set here.
        If Not m_BObject.PSDisc Is Nothing Then
            If Not Me.ucmbPSDisc Is Nothing Then
                If Not Me.ucmbPSDisc.cmbPSDisc Is Nothing Then
                    Me.ucmbPSDisc.cmbPSDisc.Text = m_BObject.PSDisc.Code
                End If
            End If
        End If


        Dim oCustomerA As New cCustomer(m_ConnectionString)


        ucmbPSDisc.setAppEngine = m_AppEngine

        Dim bControlCreated As Boolean = False

        ' ContactAddress1 is created only when it is missing. Later calls reuse the same control
        ' and only give it the new object and layout.
        If ContactAddress1 Is Nothing Then
            Me.ContactAddress1 = New ContactAddress
        End If

        Me.ContactAddress1.ContactObject = m_BObject
        Me.ContactAddress1.Location = New System.Drawing.Point(376, 16)
        Me.ContactAddress1.Name = "CompactAddress1"

        ' The TextChanged handler is attached only when Contact1 is created, so repeated calls do
        ' not subscribe Contact_TextChanged more than once.
        If Contact1 Is Nothing Then
            Contact1 = New Contact
            AddHandler Contact1.TextChanged, AddressOf Me.Contact_TextChanged
        End If
        Contact1.WindowsManager = m_oForms


        Contact1.BackColor = MyBase.BackColor
        Me.Contact1.Location = New System.Drawing.Point(16, 16)
        Me.Contact1.Name = "Contact1"
        Contact1.Size = New System.Drawing.Size(360, 224)
        Contact1.BusinessObject = m_BObject
        Me.Contact1.Dock = DockStyle.None
        Contact1.AppEngine = m_AppEngine
        ' Later calls add the same control again. A WinForms control collection does not hold a
        ' control twice, so no duplicate appears.
        Me.TabPage1.Controls.Add(Me.Contact1)

        Me.ContactAddress1.Dock = DockStyle.None
        Me.TabPage1.Controls.Add(Me.ContactAddress1)

        'Traffic Light Values------------------------------------------
        If Not m_BObject.EECCode Is Nothing Then
            ' Setting Text raises ucmbEECCode_TextChanged when the text changes. That handler
            ' replaces m_BObject.EECCode with the code looked up for the trimmed text, so filling
            ' the screen can also write to the object.
            ucmbEECCode.Text = m_BObject.EECCode.Code
        End If

        If Not m_BObject.Cat1 Is Nothing Then
            ' As with the EEC combo, a change here raises ucmbCat1_TextChanged. That handler
            ' replaces m_BObject.Cat1 with the result of m_AppEngine.GetCategoryCode for the
            ' trimmed text.
            ucmbCat1.Text = m_BObject.Cat1.Code
        End If

        If Not m_BObject.Cat2 Is Nothing Then
            ucmbCat2.Text = m_BObject.Cat2.Code
        End If

        '----------------------------------------------------
        If m_BObject.GetType Is oCustomer.GetType Or m_BObject.GetType Is oSupplier.GetType Then

            ' Customers and suppliers share this Summary tab. The bank branch further down reuses
            ' TabPage2 under another caption, and only one of the two branches can match a given
            ' type.
            Me.TabPage2.Location = New System.Drawing.Point(4, 22)
            Me.TabPage2.Name = "TabPage2"
            Me.TabPage2.Size = New System.Drawing.Size(696, 254)
            ' Tab order is chained: TabPage2 follows TabPage1, and tabActivity follows TabPage2.
            ' For example, if TabPage1.TabIndex is 0, TabPage2 gets 1 and tabActivity gets 2.
            Me.TabPage2.TabIndex = Me.TabPage1.TabIndex + 1
            Me.TabPage2.Text = "Summary"
            Me.TabPage2.Visible = True

            ' bControlCreated turns True only when the summary control is new, so it is added to
            ' TabPage2 once. The customer/supplier branch and the bank branch cannot both run in
            ' one call, so sharing the flag between them is safe.
            If ContactSummary Is Nothing Then
                ContactSummary = New ContactBalanceSummary
                bControlCreated = True
            End If
            ContactSummary.AppEngine = AppEngine
            ContactSummary.BackColor = MyBase.BackColor
            ' BusinessObject is set to Nothing and then to m_BObject, so the control gets two
            ' assignments on every call, even when the object has not changed. RefreshValues runs
            ' only after the real object is in place.
            ContactSummary.BusinessObject = Nothing

            Me.ContactSummary.Location = New System.Drawing.Point(376, 8)
            Me.ContactSummary.Name = "ContactSummary"
            Me.ContactSummary.Size = New System.Drawing.Size(328, 272)
            ContactSummary.BusinessObject = m_BObject
            Me.ContactSummary.Dock = DockStyle.Fill
            ContactSummary.RefreshValues()
            If bControlCreated Then Me.TabPage2.Controls.Add(Me.ContactSummary)
            ' The customer and supplier blocks differ only in the PSDisc label and combo, which
            ' are shown for customers and hidden for suppliers.
            If m_BObject.GetType Is oCustomer.GetType Then
                Me.txtCreditLimit.Visible = True
                Me.txtCreditLimit.Text = m_BObject.CreditLimit
                Me.lbCreditLimit.Visible = True
                Me.txtVatNo.Visible = True
                Me.txtVatNo.Text = m_BObject.VatCode
                Me.lbVatNo.Visible = True
                Me.lbVatNo.Text = "Vat Reg. No."
                Me.ucmbEECCode.Visible = True
                Me.lbECode.Visible = True
                Me.lbPSDisc.Visible = True
                Me.ucmbPSDisc.Visible = True
            End If
            If m_BObject.GetType Is oSupplier.GetType Then
                Me.txtCreditLimit.Visible = True
                Me.txtCreditLimit.Text = m_BObject.CreditLimit
                Me.lbCreditLimit.Visible = True
                Me.txtVatNo.Visible = True
                Me.txtVatNo.Text = m_BObject.VatCode
                Me.lbVatNo.Visible = True
                Me.lbVatNo.Text = "Vat Reg. No."
                Me.ucmbEECCode.Visible = True
                Me.lbECode.Visible = True
                Me.lbPSDisc.Visible = False
                Me.ucmbPSDisc.Visible = False
            End If


            ' A ContactID of 0 skips the Activity tab completely, so the tab and its control
            ' appear only once the object has a non-zero ID.
            If m_BObject.ContactID <> 0 Then
                If tabActivity Is Nothing Then
                    tabActivity = New TabPage
                    ' The tab page is added to tcContactInfo only when it is created, so it is
                    ' never added to the tab control twice.
                    Me.tabActivity.SuspendLayout()
                    Me.tcContactInfo.Controls.Add(Me.tabActivity)
                End If

                ' The control is created on the first call. Later calls give it the current
                ' object and refresh it.
                If CustSuppActivity1 Is Nothing Then
                    CustSuppActivity1 = New CustSuppActivity
                    CustSuppActivity1.BackColor = MyBase.BackColor
                    CustSuppActivity1.setAppEngine = m_AppEngine
                    CustSuppActivity1.contactAcc = m_BObject
                    CustSuppActivity1.Dock = DockStyle.Fill

                    CustSuppActivity1.Location = New System.Drawing.Point(7, 7)
                    CustSuppActivity1.Name = "CustSuppActivity1"
                    CustSuppActivity1.Size = New System.Drawing.Size(682, 240)
                    Me.tabActivity.Controls.Add(CustSuppActivity1)
                Else
                    'RefreshData added 22/10/2008
                    CustSuppActivity1.contactAcc = m_BObject
                    CustSuppActivity1.RefreshData()
                End If
                Me.tabActivity.DockPadding.All = 7
                Me.tabActivity.Location = New System.Drawing.Point(4, 22)
                Me.tabActivity.Name = "tabActivity"
                Me.tabActivity.Size = New System.Drawing.Size(696, 254)
                ' When TabPage2 is missing, a fixed TabIndex of 3 is used instead of the chained
                ' value.
                If Not TabPage2 Is Nothing Then
                    Me.tabActivity.TabIndex = Me.TabPage2.TabIndex + 1
                Else
                    Me.tabActivity.TabIndex = 3
                End If
                Me.tabActivity.Text = "Activity"
                Me.tabActivity.ResumeLayout(False)
            End If
        End If

        ' Banks hide the credit limit, VAT, EEC and PSDisc fields that the customer and supplier
        ' branch shows. This is a separate If on the exact type, so at most one of the two
        ' branches runs.
        If m_BObject.GetType Is oBank.GetType Then
            Me.txtCreditLimit.Visible = False
            Me.lbCreditLimit.Visible = False
            Me.txtVatNo.Visible = False
            Me.lbVatNo.Visible = False
            Me.ucmbEECCode.Visible = False
            Me.lbECode.Visible = False
            Me.lbPSDisc.Visible = False
            Me.ucmbPSDisc.Visible = False

            Me.TabPage2.Location = New System.Drawing.Point(4, 22)
            Me.TabPage2.Name = "TabPage2"
            Me.TabPage2.Size = New System.Drawing.Size(696, 254)
            Me.TabPage2.TabIndex = Me.TabPage1.TabIndex + 1
            Me.TabPage2.Text = "Bank Accounts"
            Me.TabPage2.Visible = True

            ' The control is created once and added to TabPage2 only then, just like
            ' ContactSummary.
            If BankAccounts1 Is Nothing Then
                BankAccounts1 = New BankAccounts
                bControlCreated = True
            End If
            BankAccounts1.BackColor = MyBase.BackColor
            BankAccounts1.BusinessObject = Nothing

            Me.BankAccounts1.Location = New System.Drawing.Point(376, 8)
            Me.BankAccounts1.Name = "BankAccounts1"
            Me.BankAccounts1.Size = New System.Drawing.Size(328, 272)
            BankAccounts1.AppEngine = m_AppEngine
            BankAccounts1.BusinessObject = m_BObject
            ' BankAccounts1 raises the Stop and Enable processes events handled below, and it gets
            ' the same windows manager as Contact1.
            BankAccounts1.WindowsManager = m_oForms
            Me.BankAccounts1.Dock = DockStyle.Fill
            If bControlCreated Then Me.TabPage2.Controls.Add(Me.BankAccounts1)
        End If

        ' ContactAddress1 was given m_BObject as ContactObject before the tabs were built. Here,
        ' at the end, it also receives it as Contact.
        Me.ContactAddress1.Contact = m_BObject

    End Function

    ''' <summary>
    ''' Binds the two category combos to lists chosen by contact type: CUSTCAT1 and CUSTCAT2 for
    ''' customers, SUPPCAT1 and SUPPCAT2 for suppliers. For banks the combos are hidden. For a bank,
    ''' or any other type, the lists stay unpopulated but are still bound.
    ''' </summary>
    Protected Sub LoadCategoryCombos()
        Dim ucmbCollection As New BRAROZO.SME.Codes.cCategoryList
        Dim ucmbCollection1 As New BRAROZO.SME.Codes.cCategoryList
        Dim layout As Infragistics.Win.UltraWinGrid.UltraGridLayout
        Dim i As Integer
        Dim oCustomer As New cCustomer(m_ConnectionString)

        Dim oSupplier As New cSupplier(m_ConnectionString)

        Dim oBank As New cBank(m_ConnectionString)

        If m_BObject.GetType Is oCustomer.GetType Then
            ucmbCollection.Populate(m_ConnectionString, CUSTCAT1)
            ucmbCollection1.Populate(m_ConnectionString, CUSTCAT2)
        ElseIf m_BObject.GetType Is oSupplier.GetType Then
            ucmbCollection.Populate(m_ConnectionString, SUPPCAT1)
            ucmbCollection1.Populate(m_ConnectionString, SUPPCAT2)
        ElseIf m_BObject.GetType Is oBank.GetType Then

            Me.ucmbCat1.Visible = False
            Me.lbCategory1.Visible = False

            Me.ucmbCat2.Visible = False
            Me.lbCategory2.Visible = False

        End If

        Me.ucmbCat1.DataSource = ucmbCollection
        Me.ucmbCat2.DataSource = ucmbCollection1


        ' Columns("Code") is read only when the band has columns. A list that was never populated
        ' can leave the band empty, and looking up the key would then fail.
        If Me.ucmbCat1.DisplayLayout.Bands(0).Columns.Count > 0 Then
            Me.ucmbCat1.DisplayLayout.Bands(0).Columns("Code").Style = 7
        End If
        If Me.ucmbCat2.DisplayLayout.Bands(0).Columns.Count > 0 Then
            Me.ucmbCat2.DisplayLayout.Bands(0).Columns("Code").Style = 7
        End If

        With Me.ucmbCat1.DisplayLayout
            ' Hides every column except Code and Description. For example, columns Code,
            ' Description and ID leave only ID hidden.
            For i = 0 To .Bands(0).Columns.Count - 1
                If Not .Bands(0).Columns(i).Key = "Code" And Not .Bands(0).Columns(i).Key = "Description" Then
                    .Bands(0).Columns(i).Hidden = True
                End If
            Next
        End With


        ' only run is there are any rowns in the combos columns collection 
        If Me.ucmbCat1.DisplayLayout.Bands(0).Columns.Count > 0 Then

            ' Both members are Code, so the combo text is the code itself, which is what
            ' ucmbCat1_TextChanged passes to GetCategoryCode.
            Me.ucmbCat1.ValueMember = "Code"
            Me.ucmbCat1.DisplayMember = "Code"
            With Me.ucmbCat1.DisplayLayout
                .Bands(0).Columns("Code").Header.VisiblePosition = 0
                .Bands(0).Columns("Description").Header.VisiblePosition = 1
                .Override.CellSpacing = 0
                .Override.CellPadding = 0
                .Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
                .Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None
            End With
        End If

        With Me.ucmbCat2.DisplayLayout
            For i = 0 To .Bands(0).Columns.Count - 1
                If Not .Bands(0).Columns(i).Key = "Code" And Not .Bands(0).Columns(i).Key = "Description" Then
                    .Bands(0).Columns(i).Hidden = True
                End If
            Next
        End With

        ' Unlike ucmbCat1, ValueMember and DisplayMember are set here even when the band has no
        ' columns.
        Me.ucmbCat2.ValueMember = "Code"
        Me.ucmbCat2.DisplayMember = "Code"
        If Me.ucmbCat2.DisplayLayout.Bands(0).Columns.Count > 0 Then

            ' layout refers to the same DisplayLayout object, so the changes below act on ucmbCat2
            ' directly.
            layout = Me.ucmbCat2.DisplayLayout
            layout.Bands(0).Columns("Code").Header.VisiblePosition = 0
            layout.Bands(0).Columns("Description").Header.VisiblePosition = 1
            layout.Override.CellSpacing = 0
            layout.Override.CellPadding = 0
            layout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
            layout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None

        End If

    End Sub

    ''' <summary>
    ''' Handles needs BankAccounts1 to be declared WithEvents. The handler then follows whichever
    ''' instance is assigned, including the one PopulateFields creates.
    ''' </summary>
    Public Sub StopProcessesEventHandler() Handles BankAccounts1.StopProcessesEvent
        StopProcesses()

    End Sub

    Public Sub EnableProcessesEventHandler() Handles BankAccounts1.EnableProcessesEvent
        EnableProcesses()

    End Sub

    ''' <summary>
    ''' Returns True when no contact of the same type has this code, or when the match is the
    ''' current object, compared without case. For example, current Code "abc" with a match coded
    ''' "Abc" gives True and enables processes. A match coded "XYZ" calls StopProcesses and gives
    ''' False.
    ''' </summary>
    Private Function UniqueContactCode(ByVal sContCode As String) As Boolean
        Dim oConvert As New BRAROZO.SME.Functions.Functions
        Dim oCustomer As New cCustomer(m_ConnectionString)

        Dim oSupplier As New cSupplier(m_ConnectionString)

        Dim oBank As New cBank(m_ConnectionString)

        ' When m_oForms is Nothing, or this control's form is not the active generic form, the
        ' function returns its default False and shows no message.
        If Not m_oForms Is Nothing Then
            If m_oForms.ActiveGenericForm Is Me.ParentForm Then
                If Not m_AppEngine Is Nothing Then
                    If m_BObject.GetType Is oCustomer.GetType Then
                        ' The code is looked up in the master list for the contact's own type, so
                        ' a customer code is checked only against customers.
                        oCustomer = m_AppEngine.CustomerMasterList(sContCode)
                        If Not oCustomer Is Nothing Then
                            If oCustomer.Code.ToUpper <> m_BObject.Code.ToUpper Then
                                StopProcesses()
                            Else
                                EnableProcesses()
                                UniqueContactCode = True
                            End If
                        Else
                            EnableProcesses()
                            UniqueContactCode = True
                        End If
                    End If

                    If m_BObject.GetType Is oSupplier.GetType Then
                        oSupplier = m_AppEngine.SupplierMasterList(sContCode)
                        If Not oSupplier Is Nothing Then
                            If oSupplier.Code.ToUpper <> m_BObject.Code.ToUpper Then

                                StopProcesses()
                            Else
                                EnableProcesses()
                                UniqueContactCode = True
                            End If
                        Else
                            EnableProcesses()
                            UniqueContactCode = True
                        End If
                    End If

                    If m_BObject.GetType Is oBank.GetType Then
                        oBank = m_AppEngine.BankMasterList(sContCode)
                        If Not oBank Is Nothing Then
                            If oBank.Code.ToUpper <> m_BObject.Code.ToUpper Then
                                StopProcesses()
                            Else
                                EnableProcesses()
                                UniqueContactCode = True
                            End If
                        Else
                            EnableProcesses()
                            UniqueContactCode = True
                        End If
                    End If
                End If

                ' The message also shows when m_AppEngine is Nothing, because no branch then set
                ' the result to True. Focus goes back to the code text box with its text selected
                ' for retyping.
                If Not UniqueContactCode Then
                    MsgBox("The reference code you have entered is already in use, please use a different one.", MsgBoxStyle.Information Or MsgBoxStyle.OKOnly, "Reference Code In Use")
                    Me.m_ContactCodesTextBox.Focus()
                    Me.m_ContactCodesTextBox.SelectAll()

                End If
            End If
        End If
    End Function


    ''' <summary>
    ''' When events are not suppressed, the typed code is looked up in a list of the contact's own
    ''' type. If the list has any items, the first becomes the selected contact: the flag is set,
    ''' the active form is renamed, and the selection event is fired.
    ''' </summary>
    Private Sub ucmbContactCodes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucmbContactCodes.TextChanged
        Dim oCustomerList As cCustomerList
        Dim oCustomer As New cCustomer(m_ConnectionString)

        Dim oSupplierList As cSupplierList
        Dim oSupplier As New cSupplier(m_ConnectionString)

        Dim oBankList As cBankList
        Dim oBank As New cBank(m_ConnectionString)

        ' Contact code change for LICENCE 
        If Not m_bSuppressEvents Then

            If m_BObject.GetType Is oCustomer.GetType Then
                oCustomerList = New cCustomerList
                oCustomerList.Populate(m_ConnectionString, ucmbContactCodes.Text)
                If oCustomerList.Count > 0 Then
                    m_bNewContactSelected = True

                    ChangeFormName(m_oForms.ActiveGenericForm, oCustomerList.Item(0), False)
                    m_Events.FireContactSelectionChanged(oCustomerList.Item(0))
                End If
            End If
            If m_BObject.GetType Is oSupplier.GetType Then
                oSupplierList = New cSupplierList
                oSupplierList.Populate(m_ConnectionString, ucmbContactCodes.Text)
                If oSupplierList.Count > 0 Then
                    m_bNewContactSelected = True
                    ChangeFormName(m_oForms.ActiveGenericForm, oSupplierList.Item(0), False)
                    m_Events.FireContactSelectionChanged(oSupplierList.Item(0))
                End If
            End If

            If m_BObject.GetType Is oBank.GetType Then
                oBankList = New cBankList
                oBankList.Populate(m_ConnectionString, ucmbContactCodes.Text)
                If oBankList.Count > 0 Then
                    m_bNewContactSelected = True
                    ChangeFormName(m_oForms.ActiveGenericForm, oBankList.Item(0), False)
                    m_Events.FireContactSelectionChanged(oBankList.Item(0))
                End If
            End If

            ' The typed text becomes m_BObject.Code even when no contact matched it.
            m_BObject.Code = ucmbContactCodes.Text
        End If

    End Sub

    ''' <summary>
    ''' The EEC code is replaced only when the object already has one, so a contact whose EECCode is
    ''' Nothing keeps Nothing. Without m_AppEngine, an empty cECCode built from the connection
    ''' string is assigned.
    ''' </summary>
    Private Sub ucmbEECCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucmbEECCode.TextChanged
        If Not m_BObject Is Nothing Then
            If Not m_BObject.EECCode Is Nothing Then
                Dim oEuroCode As New BRAROZO.SME.Codes.cECCode(m_ConnectionString)
                If Not m_AppEngine Is Nothing Then
                    oEuroCode = m_AppEngine.GetEuroCode(Me.ucmbEECCode.Text.Trim)
                End If
                m_BObject.EECCode = oEuroCode
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike EECCode, Cat1 is replaced even when it was Nothing. The object gets an empty
    ''' cCategoryCode when m_AppEngine is missing.
    ''' </summary>
    Private Sub ucmbCat1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucmbCat1.TextChanged
        If Not m_BObject Is Nothing Then
            Dim oCategory As New BRAROZO.SME.Codes.cCategoryCode(m_ConnectionString)
            If Not m_AppEngine Is Nothing Then
                oCategory = m_AppEngine.GetCategoryCode(Me.ucmbCat1.Text.Trim)
            End If
            m_BObject.Cat1 = oCategory
        End If
    End Sub

    Private Sub ucmbCat2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucmbCat2.TextChanged
        If Not m_BObject Is Nothing Then
            Dim oCategory As New BRAROZO.SME.Codes.cCategoryCode(m_ConnectionString)
            If Not m_AppEngine Is Nothing Then
                oCategory = m_AppEngine.GetCategoryCode(Me.ucmbCat2.Text.Trim)
            End If
            m_BObject.Cat2 = oCategory
        End If
    End Sub

    ''' <summary>
    ''' The VAT number is copied back only for customers and suppliers. For banks, edits to txtVatNo
    ''' do not reach the object.
    ''' </summary>
    Private Sub txtVatNo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVatNo.TextChanged
        Dim oCustomer As New cCustomer(m_ConnectionString)

        Dim oSupplier As New cSupplier(m_ConnectionString)

        Dim oBank As New cBank(m_ConnectionString)

        If m_BObject.GetType Is oCustomer.GetType Or m_BObject.GetType Is oSupplier.GetType Then
            m_BObject.VatCode = txtVatNo.Text
        End If

    End Sub

    ''' <summary>
    ''' There is no Handles clause here, so this runs only when attached with AddHandler.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveData(True, False, False)
    End Sub


    ''' <summary>
    ''' Undoes unsaved edits by reloading the object and tells listeners that the parent GenericForm
    ''' is closed. It does nothing when m_oForms is Nothing.
    ''' </summary>
    Public Sub CancelSave()
        Dim frmGenericForm As BRAROZO.SME.Financials.Win.WinManager.GenericForm
        Dim toolbar As ToolbarMaster
        If Not m_oForms Is Nothing Then
            ' The email box is cleared whenever m_oForms is set, even when this control's form is
            ' not the active one.
            Me.Contact1.txtEmail.Text = ""
            If m_oForms.ActiveGenericForm Is Me.ParentForm Then
                'Refresh Bobject from DB on cancel to make sure IsDirty flag is Reset to False
                'If IsDirty = True then previous Records will be lost.
                If Not m_BObject Is Nothing Then
                    m_BObject.Refresh()
                End If
                If Not Me.ParentForm Is Nothing Then
                    ' If the parent is not a GenericForm, this new instance stays in the variable.
                    ' FormClosing, the closed event and Dispose below then all act on that new
                    ' instance rather than on the parent.
                    frmGenericForm = New BRAROZO.SME.Financials.Win.WinManager.GenericForm

                    'If the this form is a GenericForm, then...
                    If Me.ParentForm.GetType Is frmGenericForm.GetType Then

                        '...Set as Generic
                        frmGenericForm = CType(Me.ParentForm, BRAROZO.SME.Financials.Win.WinManager.GenericForm)

                    End If

                    'If the Parent is being closed then...
                    If frmGenericForm.FormClosing Then
                        '...Reset the toolbar
                        toolbar = New ToolbarMaster(m_AppEngine)
                        ' A ToolbarMaster is built just for this reset and disposed straight after
                        ' it.
                        toolbar.ResetToolbar(m_BObject)
                        toolbar.Dispose()
                    End If

                    ' The event fires whether or not the form is closing, and before the form is
                    ' disposed.
                    m_Events.FireGenericFormClosed(frmGenericForm)

                    '04/11/2008 added dispose
                    frmGenericForm.Dispose()
                    frmGenericForm = Nothing
                End If
            End If
        End If
    End Sub

    ' some functionality required to use this workflow in frmContactWizard
    Public Function TasksCompleted() As Boolean
        ' Reports whether the current step is complete, using CheckStepIsComplete.
        Return CheckStepIsComplete()
    End Function

End Class
