' Sets up the contact details user control for a customer, supplier or bank record held in
' m_BObject, choosing behaviour by comparing its runtime type with cCustomer, cSupplier and cBank.
' The Load handler works out the new/existing state, calls Initialise to fill the dropdowns and
' fields, applies defaults, focus, read-only mode and context help, then decides whether the
' contact code can be edited. Initialise binds the EC code and contact code combos to ArrayLists
' of lookup items, and places and configures the default nominal code picker. It switches between
' a runtime text box for a new code and the combo for existing codes. m_bSuppressEvents is held
' True while the combos are filled.
Imports BRAROZO.SME.Ledger.UI.Win

Imports BRAROZO.SME.Codes

Imports BRAROZO.SME.Financials.BusinessLogic

Imports BRAROZO.SME.Controls.Extended

Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid

Partial Public Class pContactDetails
    Inherits System.Windows.Forms.UserControl

#Region " Controls "

#End Region

#Region " Member Variables "

#End Region

    ''' <summary>
    ''' Runs once when the control loads; m_BObject and, where used, m_AppEngine must already be
    ''' assigned, because every branch below reads m_BObject.GetType and m_BObject.ContactID.
    ''' </summary>
    Private Sub pContactDetails_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'If you want your own help file to appear when you press F1
        Me.HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"

        ' m_ExistingContact keeps the opposite of the incoming m_NewContact. m_NewContact is then
        ' forced to True, so Initialise and the checks below see a new-contact state.
        If m_NewContact = True Then
            m_ExistingContact = False
        Else
            m_ExistingContact = True
        End If

        m_NewContact = True

        ' These instances serve only as type references in the GetType comparisons that follow.
        Dim objCustomer As New cCustomer(m_ConnectionString)
        Dim objSupplier As New cSupplier(m_ConnectionString)

        ' Gives the balance box the normal window background.
        txtBalNow.BackColor = System.Drawing.SystemColors.Window

        'Populate dropdowns
        Me.Initialise(Nothing)

        If m_NewContact = True Then

            'Initiate defaults
            If m_BObject.ContactID = 0 Then
                If m_BObject.GetType Is objCustomer.GetType Then
                    Me.LoadDefaults(DefaultsType.dtCustomer)
                ElseIf m_BObject.GetType Is objSupplier.GetType Then
                    Me.LoadDefaults(DefaultsType.dtSupplier)
                End If
            End If

            'Focus on the textbox
            If Not m_ContactCodesTextBox Is Nothing Then
                ' The runtime code text box takes over the combo's tab position and focus, and the
                ' combo leaves the tab order so Tab does not land on the hidden control.
                With m_ContactCodesTextBox
                    .TabStop = True
                    .TabIndex = ucmbContactCodes.TabIndex
                    .Focus()
                End With
                ucmbContactCodes.TabStop = False
            End If

        Else
            If Not ucmbContactCodes Is Nothing Then
                With ucmbContactCodes
                    .TabStop = True
                    .Focus()
                End With
            End If
        End If ' m_NewContact = True

        ''If we are in readonly mode make the controls readonly
        ''************************************************
        If AppEngine.CurrentCompany.CurrentMode = EditingMode.emLocked Then
            ' In locked company mode only these three record types are made read-only.
            If m_BObject.GetType Is GetType(cBank) Or _
                m_BObject.GetType Is GetType(cCustomer) Or _
                m_BObject.GetType Is GetType(cSupplier) Then

                MakeReadOnly()

            End If
        End If
        ''************************************************

        objCustomer = New cCustomer(m_ConnectionString)
        ' Fresh instances again serve as type references for choosing help topics.
        objSupplier = New cSupplier(m_ConnectionString)
        Dim objBank As New cBank(m_ConnectionString)

        'Display appropriate help depending locaiton
        If m_BObject.GetType Is objCustomer.GetType Then

            ' Each help keyword is a topic inside the help file set above, so the navigator is
            ' TopicId. Pressing F1 over a given area opens the matching page.
            Me.HelpProvider1.SetHelpKeyword(Me.GroupBox1, "customer_add_edit_record.htm")
            Me.HelpProvider1.SetHelpNavigator(Me.GroupBox1, HelpNavigator.TopicId)

            Me.HelpProvider1.SetHelpKeyword(Me.TabPage1, "customer_record_general.htm")
            Me.HelpProvider1.SetHelpNavigator(Me.TabPage1, HelpNavigator.TopicId)

            ' TabPage2 and tabActivity are checked for Nothing because the code allows for their
            ' absence.
            If Not Me.TabPage2 Is Nothing Then
                Me.HelpProvider1.SetHelpKeyword(Me.TabPage2, "customer_record_summary.htm")
                Me.HelpProvider1.SetHelpNavigator(Me.TabPage2, HelpNavigator.TopicId)
            End If

            If Not Me.tabActivity Is Nothing Then
                Me.HelpProvider1.SetHelpKeyword(Me.tabActivity, "customer_record_activity.htm")
                Me.HelpProvider1.SetHelpNavigator(Me.tabActivity, HelpNavigator.TopicId)
            End If

        End If

        'Display appropriate help depending locaiton
        If m_BObject.GetType Is objSupplier.GetType Then

            ' Unlike the bank branch below, the customer branch above leaves m_ObjectType as it
            ' was.
            m_ObjectType = ContactObjectType.coSupplier

            Me.HelpProvider1.SetHelpKeyword(Me.GroupBox1, "supplier_record_introduction.htm")
            Me.HelpProvider1.SetHelpNavigator(Me.GroupBox1, HelpNavigator.TopicId)

            Me.HelpProvider1.SetHelpKeyword(Me.TabPage1, "supplier_record_general.htm")
            Me.HelpProvider1.SetHelpNavigator(Me.TabPage1, HelpNavigator.TopicId)

            If Not Me.TabPage2 Is Nothing Then
                Me.HelpProvider1.SetHelpKeyword(Me.TabPage2, "supplier_record_summary.htm")
                Me.HelpProvider1.SetHelpNavigator(Me.TabPage2, HelpNavigator.TopicId)
            End If
        End If

        If m_BObject.GetType Is objBank.GetType Then

            m_ObjectType = ContactObjectType.coBank

            Me.HelpProvider1.SetHelpKeyword(Me.GroupBox1, "bank_details_introduction.htm")
            Me.HelpProvider1.SetHelpNavigator(Me.GroupBox1, HelpNavigator.TopicId)

            Me.HelpProvider1.SetHelpKeyword(Me.TabPage1, "bank_details_general_information.htm")
            Me.HelpProvider1.SetHelpNavigator(Me.TabPage1, HelpNavigator.TopicId)

            If Not Me.TabPage2 Is Nothing Then
                Me.HelpProvider1.SetHelpKeyword(Me.TabPage2, "bank_details_bank_accounts.htm")
                Me.HelpProvider1.SetHelpNavigator(Me.TabPage2, HelpNavigator.TopicId)
            End If
        End If

        ' A saved contact (ID above zero) cannot have its code changed, so the text box is
        ' disabled and focus moves to the EC code combo. A new contact gets an editable, focused
        ' code box.
        If m_BObject.ContactID > 0 Then
            Me.m_ContactCodesTextBox.Enabled = False
            Me.ucmbEECCode.Focus()
        Else
            Me.m_ContactCodesTextBox.Enabled = True
            Me.m_ContactCodesTextBox.Focus()
        End If

    End Sub

    '********************************************************************************
    ' Initialise
    '********************************************************************************
    Private Function Initialise(Optional ByVal obj As Object = Nothing) As Object

        ' m_MDIParent is only refreshed when the control sits on a form.
        If Not Me.ParentForm Is Nothing Then m_MDIParent = Me.ParentForm.MdiParent

        Dim intX As Integer
        Dim intY As Integer
        Dim intECIndex As Integer
        Dim intContactIndex As Integer
        Dim strCode As String

        ' All population work depends on m_BObject; with no business object only the EC display
        ' member is set and events are re-enabled.
        If Not m_BObject Is Nothing Then

            ' Tab pages take the control's own background colour; tabActivity may not exist.
            TabPage1.BackColor = Me.BackColor
            TabPage2.BackColor = Me.BackColor
            If Not tabActivity Is Nothing Then tabActivity.BackColor = Me.BackColor

            ' The connection string must come from the engine before the lookup, list and contact
            ' objects below are built with it. CopyObject and the toolbar load also need the
            ' engine.
            If Not m_AppEngine Is Nothing Then
                m_ConnectionString = m_AppEngine.ConnectionBroker
                CopyObject(m_BObject)
                LoadToolbar()
            End If

            Timer1.Interval = 20

            Dim objLookupCodes As New BRAROZO.SME.Financials.BusinessLogic.cLookupCodes(m_ConnectionString)
            Dim objVatCodeList As New BRAROZO.SME.Codes.cVatCodeList
            Dim objECList As New BRAROZO.SME.Codes.cECList

            ' Categories are filled before LoadCategoryCombos so the category combos have data to
            ' bind.
            objLookupCodes.Categories.Populate(m_ConnectionString)

            Dim arrECCodes As New ArrayList

            LoadCategoryCombos()

            Dim objCustomer As New cCustomer(m_ConnectionString)
            Dim objSupplier As New cSupplier(m_ConnectionString)
            Dim objBank As New cBank(m_ConnectionString)

            objLookupCodes.ECCodes.Populate(m_ConnectionString)

            Dim objNominalAccount As BRAROZO.SME.Codes.cNominalAccount
            Dim strDefault As String

            'EC codes dropdown
            If Not objLookupCodes.ECCodes Is Nothing Then
                ' The EC list is copied item by item into an ArrayList, which becomes the combo's
                ' data source. Its columns only exist after this binding, hence the column-count
                ' guards below.
                objECList = objLookupCodes.ECCodes

                For intECIndex = 0 To objECList.Count - 1
                    arrECCodes.Add(objECList(intECIndex))
                Next

                ucmbEECCode.DataSource = arrECCodes

                ' DropDownValidate makes the EC code column accept only values from the list.
                If ucmbEECCode.DisplayLayout.Bands(0).Columns.Count > 0 Then ucmbEECCode.DisplayLayout.Bands(0).Columns("Code").Style = ColumnStyle.DropDownValidate

                With ucmbEECCode.DisplayLayout
                    For intECIndex = 0 To ucmbEECCode.DisplayLayout.Bands(0).Columns.Count - 1
                        ' Hides every column whose key is neither Code nor Country. For example, a
                        ' band with Code, Country and one other column keeps just the first two
                        ' visible.
                        If Not .Bands(0).Columns(intECIndex).Key = "Code" And Not .Bands(0).Columns(intECIndex).Key = "Country" Then .Bands(0).Columns(intECIndex).Hidden = True
                    Next
                End With

                ' The same Code field is both the stored value and the shown text.
                ucmbEECCode.ValueMember = "Code"
                ucmbEECCode.DisplayMember = "Code"

                If ucmbEECCode.DisplayLayout.Bands(0).Columns.Count > 0 Then
                    With ucmbEECCode.DisplayLayout
                        ' Puts Code first and Country second, and removes cell spacing, padding
                        ' and borders for a compact list.
                        .Bands(0).Columns("Code").Header.VisiblePosition = 0
                        .Bands(0).Columns("Country").Header.VisiblePosition = 1
                        .Override.CellSpacing = 0
                        .Override.CellPadding = 0
                        .Override.BorderStyleCell = UIElementBorderStyle.None
                        .Override.BorderStyleRow = UIElementBorderStyle.None
                    End With
                End If
            End If

            If Not m_BObject Is Nothing Then
                If Not obj Is Nothing Then
                    ' Both branches call PopulateFields; Load passes Nothing, so the fields are
                    ' filled from the control's own state.
                    PopulateFields(obj)
                Else
                    PopulateFields(Nothing)
                End If
            End If

            Dim objCustomerList As New cCustomerList
            Dim objSupplierList As New cSupplierList
            Dim objBankList As New cBankList
            Dim arrCustomers As New ArrayList
            Dim arrSuppliers As New ArrayList
            Dim arrBanks As New ArrayList

            ' Stays True until the end of this method so the combo and text changes made while
            ' filling do not act as user edits.
            m_bSuppressEvents = True

            If Not m_BObject Is Nothing Then
                If m_BObject.GetType Is objCustomer.GetType Or _
                    m_BObject.GetType Is objSupplier.GetType Or _
                    m_BObject.GetType Is objBank.GetType Then
                    ' Only these three types yield a code. Otherwise strCode stays Nothing, which
                    ' VB compares equal to "", so no code is written into the controls at the end.
                    strCode = CStr(m_BObject.Code)
                End If
            End If

            If Not m_BObject Is Nothing Then

                'Default nominal code
                If Not m_BObject.GetType Is objBank.GetType Then
                    ' The nominal code picker is created once and reused on later Initialise
                    ' calls. It is positioned in the category combo's column on the label's row,
                    ' with the same width, and tabs straight after its label.
                    If DefaultNominalCodes Is Nothing Then DefaultNominalCodes = New BRAROZO.SME.Ledger.UI.Win.NominalCodes

                    ' Passes the contact's ID so the picker works for this contact.
                    DefaultNominalCodes.ContactID = CInt(m_BObject.ContactID)

                    intX = ucmbCat2.Location.X
                    intY = lbDefaultNominalCode.Location.Y

                    With DefaultNominalCodes
                        .Location = New System.Drawing.Point(intX, intY)
                    End With

                    DefaultNominalCodes.Name = "NominalCodes"
                    DefaultNominalCodes.Size = ucmbCat2.Size
                    DefaultNominalCodes.TabIndex = lbDefaultNominalCode.TabIndex + 1
                    DefaultNominalCodes.AppEngine = m_AppEngine
                    ' The picker lists every nominal code, with no bank-only filter, no duplicate
                    ' check and no exclusions.
                    DefaultNominalCodes.ShowOnlyBanks = False
                    DefaultNominalCodes.AvoidNominalCodeDuplication = False
                    DefaultNominalCodes.ExcludeNominalCodesArray = Nothing

                    ' When the contact already has a nominal account, its analysis code and
                    ' account ID preset the picker.
                    If Not m_BObject.NominalAccount Is Nothing Then
                        DefaultNominalCodes.AnalysisCodeToDisplay = CStr(m_BObject.NominalAccount.AnalysisCode)
                        DefaultNominalCodes.NominalIDAssociated = CInt(m_BObject.NominalAccount.AccountID)
                    End If
                End If

                ' Customers see only customer nominal codes and suppliers only supplier ones. Both
                ' show the picker and its label.
                If m_BObject.GetType Is objCustomer.GetType Then
                    DefaultNominalCodes.ShowOnlySuppliers = False
                    DefaultNominalCodes.ShowOnlyCustomers = True
                    lbDefaultNominalCode.Visible = True
                    DefaultNominalCodes.Visible = True
                    lbDefaultNominalCode.Text = "Nom. code"
                End If

                If m_BObject.GetType Is objSupplier.GetType Then
                    DefaultNominalCodes.ShowOnlySuppliers = True
                    DefaultNominalCodes.ShowOnlyCustomers = False
                    lbDefaultNominalCode.Visible = True
                    DefaultNominalCodes.Visible = True
                    lbDefaultNominalCode.Text = "Nom. code"
                End If

                ' Removing before adding keeps the picker from being added to GroupBox1 twice when
                ' Initialise runs again.
                If GroupBox1.Controls.Contains(DefaultNominalCodes) Then GroupBox1.Controls.Remove(DefaultNominalCodes)
                GroupBox1.Controls.Add(DefaultNominalCodes)

                ' The picker's own Initialise runs only for customers and suppliers, after its
                ' filters and association are set.
                If m_BObject.GetType Is objCustomer.GetType Or m_BObject.GetType Is objSupplier.GetType Then DefaultNominalCodes.Initialise()

                If m_BObject.GetType Is objCustomer.GetType Or m_BObject.GetType Is objSupplier.GetType Then
                    If Not m_BObject.NominalAccount Is Nothing Then
                        objNominalAccount = New BRAROZO.SME.Codes.cNominalAccount(m_ConnectionString)
                        ' Looks up the contact's account by ID. When the engine returns Nothing,
                        ' the stored nominal-code default for the ledger type is read instead.
                        objNominalAccount = m_AppEngine.GetNominalAccount(m_BObject.NominalAccount.AccountID)

                        If objNominalAccount Is Nothing Then
                            ' Assigning Nothing gives the enum its zero value; one of the two
                            ' branches below replaces it for a customer or supplier.
                            Dim enuDefaultsType As DefaultsType = Nothing

                            If m_BObject.GetType Is objCustomer.GetType Then
                                enuDefaultsType = DefaultsType.dtCustomer
                            ElseIf m_BObject.GetType Is objSupplier.GetType Then
                                enuDefaultsType = DefaultsType.dtSupplier
                            End If

                            strDefault = m_AppEngine.GetDefault(enuDefaultsType, DefaultsSubType.dstNominalCode).DefaultValue

                            ' A blank default falls back to the control account: sales for a
                            ' customer, purchase otherwise. A non-blank default leaves the current
                            ' NominalAccount in place.
                            If strDefault.Trim.Length = 0 Then
                                If m_BObject.GetType Is objCustomer.GetType Then
                                    m_BObject.NominalAccount = m_AppEngine.ControlAccounts.SalesNominalAccount
                                Else
                                    m_BObject.NominalAccount = m_AppEngine.ControlAccounts.PurchaseNominalAccount
                                End If
                            End If
                        End If

                        ' Shows the contact's analysis code as the picker's text.
                        DefaultNominalCodes.ucmbNominalCodes.Text = CStr(m_BObject.NominalAccount.AnalysisCode)
                    End If
                End If

                'Contact codes
                If Not m_NewContact Then
                    ' For an existing contact the combo replaces the text box, and customers are
                    ' loaded into it here. Suppliers and banks are bound further down whatever the
                    ' contact state.
                    If Not m_ContactCodesTextBox Is Nothing Then m_ContactCodesTextBox.Visible = False
                    ucmbContactCodes.Visible = True
                    ucmbContactCodes.Focus()

                    If m_BObject.GetType Is objCustomer.GetType Then
                        objCustomerList.Populate(m_ConnectionString)
                        For intContactIndex = 0 To objCustomerList.Count - 1
                            arrCustomers.Add(objCustomerList(intContactIndex))
                        Next
                        ucmbContactCodes.DataSource = arrCustomers
                    End If
                Else
                    If m_ContactCodesTextBox Is Nothing Then
                        ' A text box is built at runtime in the combo's place with the same
                        ' position and size. It accepts at most 10 characters, so a new code is
                        ' typed rather than picked.
                        m_ContactCodesTextBox = New System.Windows.Forms.TextBox
                        m_ContactCodesTextBox.Location = ucmbContactCodes.Location
                        m_ContactCodesTextBox.Size = ucmbContactCodes.Size
                        m_ContactCodesTextBox.MaxLength = 10
                        GroupBox1.Controls.Add(m_ContactCodesTextBox)
                        m_ContactCodesTextBox.Focus()
                    End If
                    m_ContactCodesTextBox.Visible = True
                    ucmbContactCodes.Visible = False
                End If

                ' The supplier list is copied into an ArrayList and bound to the contact combo,
                ' whether the contact is new or existing.
                If m_BObject.GetType Is objSupplier.GetType Then
                    objSupplierList.Populate(m_ConnectionString)
                    For intContactIndex = 0 To objSupplierList.Count - 1
                        arrSuppliers.Add(objSupplierList(intContactIndex))
                    Next
                    ucmbContactCodes.DataSource = arrSuppliers
                End If

                ' The bank list is copied and bound in the same way.
                If m_BObject.GetType Is objBank.GetType Then
                    objBankList.Populate(m_ConnectionString)
                    For intContactIndex = 0 To objBankList.Count - 1
                        arrBanks.Add(objBankList(intContactIndex))
                    Next
                    ucmbContactCodes.DataSource = arrBanks
                End If

                ' Turns off the combo's automatic editing behaviour.
                ucmbContactCodes.AutoEdit = False

                ' The Code column uses plain DropDown, unlike the validating style of the EC
                ' combo.
                If ucmbContactCodes.DisplayLayout.Bands(0).Columns.Count > 0 Then ucmbContactCodes.DisplayLayout.Bands(0).Columns("Code").Style = ColumnStyle.DropDown

                With ucmbContactCodes.DisplayLayout
                    For intContactIndex = 0 To ucmbContactCodes.DisplayLayout.Bands(0).Columns.Count - 1
                        ' Only the Code and Name columns stay visible.
                        If Not .Bands(0).Columns(intContactIndex).Key = "Code" And Not .Bands(0).Columns(intContactIndex).Key = "Name" Then .Bands(0).Columns(intContactIndex).Hidden = True
                    Next
                End With

                ' Code is both the bound value and the displayed text of the contact combo.
                ucmbContactCodes.ValueMember = "Code"
                ucmbContactCodes.DisplayMember = "Code"

                If ucmbContactCodes.DisplayLayout.Bands(0).Columns.Count > 0 Then
                    With ucmbContactCodes.DisplayLayout
                        .Bands(0).Columns("Code").Header.VisiblePosition = 0
                        .Bands(0).Columns("Name").Header.VisiblePosition = 1
                        .Override.CellSpacing = 0
                        .Override.CellPadding = 0
                        .Override.BorderStyleCell = UIElementBorderStyle.None
                        .Override.BorderStyleRow = UIElementBorderStyle.None
                    End With
                End If

                ' The contact's code goes into whichever control is visible. The combo is switched
                ' to DropDown style first so its text can be set directly.
                If strCode <> "" Then
                    If m_NewContact Then
                        m_ContactCodesTextBox.Text = strCode
                    Else
                        ucmbContactCodes.DropDownStyle = UltraComboStyle.DropDown
                        ucmbContactCodes.Text = strCode
                    End If
                End If
            End If
        End If

        ' Runs even when m_BObject is Nothing.
        SetDisplayMember(ucmbEECCode, "Code")

        m_bSuppressEvents = False

        ' Load does not use the return value.
        Return Nothing

    End Function

End Class
