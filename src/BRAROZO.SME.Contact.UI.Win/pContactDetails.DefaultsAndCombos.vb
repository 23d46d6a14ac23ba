' Fills blank fields of the contact being edited with stored defaults and keeps the category, EC
' code and nominal combos in step with the bound m_BObject. LoadDefaults works through the fields
' in a fixed order: Cat1, Cat2, the EEC code, the nominal account, PSDisc for detail fields, then
' the credit limit. For each one it asks the application engine for the default of the given
' defaults type and mirrors the result into the matching combo. Text-change and validating
' handlers push edited values back into m_BObject. The three lookup combos share SetDisplayMember,
' which switches between code and description (or country) display.
Imports BRAROZO.SME.Contact
Imports Infragistics.Win

Partial Public Class pContactDetails
    Inherits System.Windows.Forms.UserControl

#Region "Member Variables and Enums"

    Private Enum eContactType
        Customer
        Supplier
        Bank
    End Enum

#End Region


#Region "Overridable Events"

    ''' <summary>
    ''' Only fields still blank on m_BObject (an empty Code, or an AccountID of zero) receive a
    ''' default, so calling this on a loaded record leaves its stored values alone. The credit limit
    ''' at the end is the exception: it is written whenever a default exists, whatever the box held.
    ''' </summary>
    Private Sub LoadDefaults(ByVal Type As BRAROZO.SME.DefaultsType)
        Dim sDefaultValue As String

        Dim sDefaultCreditLimit As String

        Dim oCat1 As BRAROZO.SME.Codes.cCategoryCode
        Dim oCat2 As BRAROZO.SME.Codes.cCategoryCode
        Dim oECCode As BRAROZO.SME.Codes.cECCode
        Dim oNomAcc As BRAROZO.SME.Codes.cNominalAccount

        If Not Me.m_BObject Is Nothing Then
            ' A fresh category object is assigned first so that Cat1 is never Nothing when its
            ' Code is read below.
            oCat1 = New BRAROZO.SME.Codes.cCategoryCode(Me.m_ConnectionString)
            If Me.m_BObject.Cat1 Is Nothing Then Me.m_BObject.Cat1 = oCat1

            ' The lookup of the typed text only matters in the blank branch, where it is replaced
            ' by the default lookup whenever m_AppEngine exists.
            If Not Me.m_AppEngine Is Nothing Then oCat1 = m_AppEngine.GetCategoryCode(ucmbCat1.Text.Trim)
            If Me.m_BObject.Cat1.Code = "" Then
                If Not Me.m_AppEngine Is Nothing Then
                    sDefaultValue = Me.m_AppEngine.GetDefault(Type, BRAROZO.SME.DefaultsSubType.DefaultCat1).DefaultValue
                    oCat1 = m_AppEngine.GetCategoryCode(sDefaultValue.Trim)
                End If

                ' GetCategoryCode may return Nothing for an unknown default code; Cat1 then keeps
                ' its blank placeholder and the combo text is left as it was.
                If Not oCat1 Is Nothing Then
                    Me.m_BObject.Cat1 = oCat1
                    ucmbCat1.Text = oCat1.Code
                End If
            End If
        End If

        If Not Me.m_BObject Is Nothing Then
            ' Same steps as Cat1, using the second category combo and its own default subtype.
            oCat2 = New BRAROZO.SME.Codes.cCategoryCode(Me.m_ConnectionString)
            If Me.m_BObject.Cat2 Is Nothing Then Me.m_BObject.Cat2 = oCat2

            If Not Me.m_AppEngine Is Nothing Then oCat2 = m_AppEngine.GetCategoryCode(ucmbCat2.Text.Trim)
            If Me.m_BObject.Cat2.Code = "" Then
                If Not Me.m_AppEngine Is Nothing Then
                    sDefaultValue = Me.m_AppEngine.GetDefault(Type, BRAROZO.SME.DefaultsSubType.DefaultCat2).DefaultValue
                    oCat2 = m_AppEngine.GetCategoryCode(sDefaultValue.Trim)
                End If

                If Not oCat2 Is Nothing Then
                    Me.m_BObject.Cat2 = oCat2
                    ucmbCat2.Text = oCat2.Code
                End If
            End If
        End If

        ' EECCode is now non-nullable 
        If Not Me.m_BObject Is Nothing Then
            oECCode = New BRAROZO.SME.Codes.cECCode(Me.m_ConnectionString)
            If Me.m_BObject.EECCode Is Nothing Then Me.m_BObject.EECCode = oECCode
            ' Unlike the categories, an unknown default falls back to a new blank code object, so
            ' EECCode and the combo are both assigned whenever the code was blank.
            If Me.m_BObject.EECCode.Code = "" Then
                If Not Me.m_AppEngine Is Nothing Then
                    sDefaultValue = Me.m_AppEngine.GetDefault(Type, BRAROZO.SME.DefaultsSubType.DefaultEECCode).DefaultValue
                    oECCode = m_AppEngine.GetEuroCode(sDefaultValue.Trim)
                    If oECCode Is Nothing Then oECCode = New BRAROZO.SME.Codes.cECCode(Me.m_ConnectionString)
                End If
                Me.m_BObject.EECCode = oECCode
                ucmbEECCode.Text = oECCode.Code
            End If
        End If

        If Not Me.m_BObject.NominalAccount Is Nothing Then
            ' An AccountID of 0 marks an account not yet chosen. The default is looked up by its
            ' stored value and written to the combo's Value, which selects the matching row by ID
            ' rather than by text.
            If Me.m_BObject.NominalAccount.AccountID = 0 Then
                oNomAcc = New BRAROZO.SME.Codes.cNominalAccount(m_ConnectionString)
                sDefaultValue = m_AppEngine.GetDefault(Type, BRAROZO.SME.DefaultsSubType.DefaultNominal).DefaultValue
                oNomAcc = Me.m_AppEngine.GetNominalAccount(sDefaultValue)
                DefaultNominalCodes.ucmbNominalCodes.DropDownStyle = UltraWinGrid.UltraComboStyle.DropDown
                If Not oNomAcc Is Nothing Then
                    DefaultNominalCodes.ucmbNominalCodes.Value = oNomAcc.AccountID
                End If
            End If

        End If

        ' PSDisc gets its default only for the DetailsFields defaults type, and only when its code
        ' is still blank; the text goes straight into the inner combo.
        If Type = DefaultsType.DetailsFields Then
            If Not Me.m_BObject.PSDisc Is Nothing Then
                If Me.m_BObject.PSDisc.Code = "" Then
                    ucmbPSDisc.cmbPSDisc.Text = m_AppEngine.GetDefault(Type, BRAROZO.SME.DefaultsSubType.DefaultPSDisc).DefaultValue
                End If
            End If
        End If

        ' Setting the text raises txtCreditLimit_TextChanged, which copies the number into
        ' CreditLimit for customers and suppliers. For example, a default of "500" becomes 500
        ' through CDbl and shows as "500".
        sDefaultCreditLimit = m_AppEngine.GetDefault(Type, BRAROZO.SME.DefaultsSubType.DefaultCreditLimit).DefaultValue
        If sDefaultCreditLimit.Trim.Length > 0 Then
            txtCreditLimit.Text = CDbl(sDefaultCreditLimit)
        End If
    End Sub

    Private Sub ucmbContactCodes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ucmbContactCodes.KeyPress
        ' The validator's result becomes Handled, so a True return discards the key before the
        ' combo sees it.
        e.Handled = m_Functions.ValidateContactCodeInputChar(e.KeyChar)
    End Sub

    Private Sub m_ContactCodesTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles m_ContactCodesTextBox.KeyPress

        ' Control characters such as Backspace bypass the check so that editing keys keep working
        ' in the text box.
        If Not Char.IsControl(e.KeyChar) Then
            e.Handled = m_Functions.ValidateContactCodeInputChar(e.KeyChar)
        End If

    End Sub


    ''' <summary>
    ''' Handles the TextChanged event of the txtBalNow control.
    ''' </summary>
    Private Sub txtBalNow_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBalNow.TextChanged
        ' Non-numeric text, such as an empty box, is ignored and BalNow keeps its last value.
        If IsNumeric(txtBalNow.Text) Then
            m_BObject.BalNow = Double.Parse(txtBalNow.Text)
        End If
    End Sub

    ''' <summary>
    ''' Handles the TextChanged event of the txtCreditLimit control.
    ''' </summary>
    Private Sub txtCreditLimit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCreditLimit.TextChanged
        ' These instances exist only to supply type objects for the comparisons below.
        Dim oCustomer As New cCustomer(Me.m_ConnectionString)
        Dim oSupplier As New cSupplier(Me.m_ConnectionString)
        Dim oBank As New cBank(Me.m_ConnectionString)

        If Not Me.m_BObject Is Nothing Then
            ' The match is on the exact type, so CreditLimit is written only when m_BObject is a
            ' customer or a supplier; bank contacts ignore this box.
            If Me.m_BObject.GetType Is oCustomer.GetType Then
                If IsNumeric(Me.txtCreditLimit.Text) Then
                    Me.m_BObject.CreditLimit = Double.Parse(Me.txtCreditLimit.Text)
                End If
            End If

            If Me.m_BObject.GetType Is oSupplier.GetType Then
                If IsNumeric(Me.txtCreditLimit.Text) Then
                    Me.m_BObject.CreditLimit = Double.Parse(Me.txtCreditLimit.Text)
                End If
            End If
        End If
    End Sub


    Protected Sub NominalBalanceSent(ByVal dNominalAccountBalance As Double) Handles BankAccounts1.NominalBalanceUpdated
        ' Writing the text raises txtBalNow_TextChanged, which parses it back into
        ' m_BObject.BalNow.
        Me.txtBalNow.Text = dNominalAccountBalance
    End Sub

    Private Sub m_ContactCodesTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles m_ContactCodesTextBox.Validating
        ' The uniqueness check runs only while m_StopProcesses is True. The code is copied to
        ' m_BObject either way, and Validating is never cancelled here.
        If m_StopProcesses = True Then
            UniqueContactCode(m_ContactCodesTextBox.Text)
        End If
        m_BObject.Code = m_ContactCodesTextBox.Text
    End Sub

    ''' <summary>
    ''' Copies the contact's primary contact, phone, fax and email to ContactAddress1 as its
    ''' defaults. There is no Handles clause, so it runs only for events attached to it with
    ''' AddHandler.
    ''' </summary>
    Private Sub Contact_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ContactAddress1.DefaultContact = CType(m_BObject, cContact).PrimaryContact
        ContactAddress1.DefaultTelephone = CType(m_BObject, cContact).Telephone
        ContactAddress1.DefaultFax = CType(m_BObject, cContact).Fax
        ContactAddress1.DefaultEmail = CType(m_BObject, cContact).Email
    End Sub

#Region "ucmbCat1 Events and Procedures"
    ''' <summary>
    ''' Closing the list, opening it and leaving the combo all restore code display, so the F8
    ''' description view lasts only while the closed combo has focus.
    ''' </summary>
    Private Sub ucmbCat1_AfterCloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucmbCat1.AfterCloseUp
        Me.SetDisplayMember(Me.ucmbCat1, "Code")
    End Sub

    Private Sub ucmbCat1_BeforeDropDown(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ucmbCat1.BeforeDropDown
        Me.SetDisplayMember(Me.ucmbCat1, "Code")
    End Sub

    Private Sub ucmbCat1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ucmbCat1.KeyDown
        ' F8 toggles the shown column between Code and Description.
        If (e.KeyCode = Keys.F8) Then
            If Me.ucmbCat1.DisplayMember = "Code" Then
                Me.SetDisplayMember(ucmbCat1, "Description")
            Else
                Me.SetDisplayMember(ucmbCat1, "Code")
            End If
        End If
    End Sub

    Private Sub ucmbCat1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucmbCat1.Leave
        Me.SetDisplayMember(ucmbCat1, "Code")
    End Sub

    Private Sub ucmbCat1_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles ucmbCat1.InitializeLayout
        ' A width of -1 lets the drop-down size itself to its columns instead of matching the
        ' combo's width.
        Me.ucmbCat1.DropDownWidth = -1
    End Sub
#End Region

#Region "ucmbCat2 Events and Procedures"
    ''' <summary>
    ''' The second category combo follows the same display rules as the Cat1 combo.
    ''' </summary>
    Private Sub ucmbCat2_AfterCloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucmbCat2.AfterCloseUp
        Me.SetDisplayMember(Me.ucmbCat2, "Code")
    End Sub

    Private Sub ucmbCat2_BeforeDropDown(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ucmbCat2.BeforeDropDown
        Me.SetDisplayMember(Me.ucmbCat2, "Code")
    End Sub

    Private Sub ucmbCat2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ucmbCat2.KeyDown
        If (e.KeyCode = Keys.F8) Then
            If Me.ucmbCat2.DisplayMember = "Code" Then
                Me.SetDisplayMember(ucmbCat2, "Description")
            Else
                Me.SetDisplayMember(ucmbCat2, "Code")
            End If
        End If
    End Sub

    Private Sub ucmbCat2_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucmbCat2.Leave
        Me.SetDisplayMember(Me.ucmbCat2, "Code")
    End Sub

    Private Sub ucmbCat2_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles ucmbCat2.InitializeLayout
        Me.ucmbCat2.DropDownWidth = -1
    End Sub
#End Region

#Region "ucmbEECCode Events and Procedures"
    Private Sub ucmbEECCode_AfterCloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucmbEECCode.AfterCloseUp
        Me.SetDisplayMember(Me.ucmbEECCode, "Code")
        ' A non-empty VAT number is re-validated each time the list closes, so it is checked again
        ' once a new EC code may have been chosen.
        If txtVatNo.Text.Length > 0 Then Me.ValidateVatRegNo(txtVatNo.Text)
    End Sub

    Private Sub ucmbEECCode_BeforeDropDown(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ucmbEECCode.BeforeDropDown
        Me.SetDisplayMember(Me.ucmbEECCode, "Code")
    End Sub

    Private Sub ucmbEECCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ucmbEECCode.KeyDown
        If (e.KeyCode = Keys.F8) Then
            If Me.ucmbEECCode.DisplayMember = "Code" Then
                ' EC codes have a Country column instead of Description, and F8 switches to that
                ' column.
                Me.SetDisplayMember(ucmbEECCode, "Country")
            Else
                Me.SetDisplayMember(ucmbEECCode, "Code")
            End If
        End If
    End Sub

    Private Sub ucmbEECCode_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucmbEECCode.Leave
        Me.SetDisplayMember(Me.ucmbEECCode, "Code")
    End Sub

    Private Sub ucmbEECCode_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles ucmbEECCode.InitializeLayout
        Me.ucmbEECCode.DropDownWidth = -1
    End Sub
#End Region

    ''' <summary>
    ''' Any key other than "Code" selects the alternate view. The combo's Name, compared in upper
    ''' case, decides whether that view is Country (ucmbEECCode) or Description. The sort indicator
    ''' moves to the displayed column and is cleared on the other one. For example, F8 on ucmbCat2
    ''' sets DisplayMember to Description, puts an ascending indicator on Description and sets Code
    ''' to none.
    ''' </summary>
    Private Sub SetDisplayMember(ByVal comboBox As UltraWinGrid.UltraCombo, ByVal columnKey As String)
        If columnKey = "Code" Then
            comboBox.DisplayMember = "Code"
            comboBox.DisplayLayout.Bands(0).Columns("Code").SortIndicator = UltraWinGrid.SortIndicator.Ascending
            If comboBox.Name.ToUpper = "UCMBEECCODE" Then
                comboBox.DisplayLayout.Bands(0).Columns("Country").SortIndicator = UltraWinGrid.SortIndicator.None
            Else
                comboBox.DisplayLayout.Bands.Item(0).Columns("Description").SortIndicator = UltraWinGrid.SortIndicator.None
            End If
        Else
            If comboBox.Name.ToUpper = "UCMBEECCODE" Then
                comboBox.DisplayMember = "Country"
                comboBox.DisplayLayout.Bands(0).Columns("Country").SortIndicator = UltraWinGrid.SortIndicator.Ascending
            Else
                comboBox.DisplayMember = "Description"
                comboBox.DisplayLayout.Bands.Item(0).Columns("Description").SortIndicator = UltraWinGrid.SortIndicator.Ascending
            End If
            comboBox.DisplayLayout.Bands(0).Columns("Code").SortIndicator = UltraWinGrid.SortIndicator.None
        End If
    End Sub

#End Region

End Class
