' This user control edits one nominal account: its type (group), sub-type (subgroup), analysis
' code, description and VAT code. setAppEngine must be set before setNomAcc, because setNomAcc
' does nothing without an engine and the combo loaders read the connection string it supplies.
' setNomAcc fills the controls, and the change handlers then write each edit back into that same
' account object. A type change reloads the sub-type list, and a sub-type change reloads the list
' of accounts in the description combo. The formLoading flag suppresses change notifications and
' default VAT selection while values are being filled in by code, and the shared m_Events object
' carries notifications in and out.
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Functions.Functions
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Public Class NominalAccount
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' m_Events is Shared, so this subscription is held by a class-wide object and would keep
        ' the control reachable; NominalAccount_Disposed removes it.
        AddHandler m_Events.OnVATCodeSelectedEvent, AddressOf Me.VATCodeChanged
        'Add any initialization after the InitializeComponent() call
        Me.formLoading = False
    End Sub

    ''' <summary>
    ''' One instance serves every NominalAccount, so a VAT selection raised anywhere reaches
    ''' VATCodeChanged on all live controls.
    ''' </summary>
    Public Shared WithEvents m_Events As Financials.Win.Events.Events = New Financials.Win.Events.Events

    Private appFinancials As appEngine
    Private nomID As Integer
    Private nomAccount As cNominalAccount
    Private connectionString As String
    Private nomList As New cNominalList
    Private formLoading As Boolean = True
    Private formType As Integer 'Indicates the type of form hosting this control: 1 = Nominal Record
    Public Enum FormTypeEnum
        ACCOUNTNEW = 0
        ACCOUNTEDIT = 1
    End Enum
    Private booRestrictKeypress As Boolean

#End Region
#Region "Controls and Variables"
    Private m_Funcs As New Functions.Functions
#End Region
    ''' <summary>
    ''' A Nothing value is ignored and the previous engine kept; otherwise the connection string is
    ''' cached and the engine is passed on to the VAT combo.
    ''' </summary>
    Public Property setAppEngine() As appEngine
        Get
            Return appFinancials
        End Get
        Set(ByVal Value As appEngine)
            If Value IsNot Nothing Then
                appFinancials = Value
                If appFinancials IsNot Nothing Then
                    connectionString = appFinancials.ConnectionBroker
                    VatCombo1.setAppEngine = appFinancials
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' For an account with AccountID &gt; 0 the fields are filled from it; for a new account only a
    ''' default VAT code is set, and only when change-account is unticked and the VAT box is empty.
    ''' formLoading ends False even when no engine or account is present.
    ''' </summary>
    Public Property setNomAcc() As cNominalAccount
        Get
            Return nomAccount
        End Get
        Set(ByVal Value As cNominalAccount)
            Dim vatCode As Integer
            Dim group, subgroup As String
            nomAccount = Value
            If Not appFinancials Is Nothing Then
                If Not nomAccount Is Nothing Then
                    formLoading = True
                    ' For a new account this also selects the first group and stores it on the
                    ' account.
                    loadTypeCombo()
                    If nomAccount.AccountID > 0 Then
                        Me.txtCode.Text = nomAccount.AnalysisCode
                        Me.txtDescription.Text = nomAccount.Description
                        Me.cmbDescription.Text = nomAccount.Description
                        vatCode = nomAccount.VATCode
                        ' A VAT code of zero or less is shown as a blank box, not as code 0.
                        If vatCode > 0 Then
                            Me.VatCombo1.cmbVAT.Value = vatCode
                        Else
                            Me.VatCombo1.cmbVAT.Text = ""
                        End If

                        group = nomAccount.Group
                        ' Setting the type text fires cmbType_TextChanged, which clears and
                        ' reloads the sub-type list, so the sub-type text has to be set after it.
                        Me.cmbType.Text = appFinancials.GetNominalGroup(group).Description
                        subgroup = nomAccount.SubGroup
                        Me.cmbSubType.Text = appFinancials.GetNominalSubGroup(group, subgroup).Description
                    Else
                        If chkChangeAcc.Checked = False And Trim(VatCombo1.cmbVAT.Text).Length = 0 Then
                            VatCombo1.cmbVAT.Text = m_Funcs.GetDefaultVATCode(nomAccount.Group, nomAccount.SubGroup)
                        End If
                    End If
                End If
            End If
            formLoading = False
        End Set
    End Property
    ''' <summary>
    ''' Value 1 shows the free-text description box; any other value shows the description combo,
    ''' which lists existing accounts of the chosen type.
    ''' </summary>
    Public Property setFormType() As Integer
        Get
            Return formType
        End Get
        Set(ByVal Value As Integer)
            formType = Value
            If formType = 1 Then 'Form is a Nominal Record
                Me.txtDescription.Visible = True
                Me.cmbDescription.Visible = False
            Else
                Me.cmbDescription.Visible = True
                Me.txtDescription.Visible = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' Loads all nominal groups into the type combo and hides every column except Description. The
    ''' column key is uppercased, so the match ignores case.
    ''' </summary>
    Private Sub loadTypeCombo()
        Dim I As Integer
        Dim nomGroupsList As cNominalGroupsList
        Dim nomGroup As cNominalGroups
        Dim strCaption As String
        Dim band As Infragistics.Win.UltraWinGrid.UltraGridBand

        nomGroupsList = New cNominalGroupsList
        ' Limits are set here, on every load, not in the designer.
        Me.txtCode.MaxLength = 7
        Me.txtDescription.MaxLength = 50
        nomGroupsList.Populate(connectionString)
        Me.cmbType.DataSource = nomGroupsList
        cmbType.ValueMember = "Description"
        band = cmbType.DisplayLayout.Bands(0)
        For I = 0 To band.Columns.Count - 1
            strCaption = UCase(band.Columns(I).Key)
            Select Case strCaption
                Case "DESCRIPTION"
                    band.Columns(I).Width = 300
                    band.Columns(I).Header.VisiblePosition = 0
                Case Else
                    band.Columns(I).Hidden = True
            End Select
        Next I
        band = Nothing
        ' Only a new account with an empty type box gets a default: the first group in the list.
        ' If the list is empty nomGroup stays Nothing and nothing is set.
        If Trim(cmbType.Text).Length = 0 And nomAccount.AccountID = 0 Then
            If nomGroupsList.Count > 0 Then
                nomGroup = nomGroupsList(0)
            End If
            If nomGroup IsNot Nothing Then
                nomAccount.Group = nomGroup.Group
                Me.cmbType.Text = nomGroup.Description
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads only the subgroups of nomAccount.Group, so the group must be stored before this runs,
    ''' as cmbType_TextChanged does.
    ''' </summary>
    Private Sub loadSubTypeCombo()
        Dim I As Integer
        Dim nomSubGroupsList As cNominalSubGroupsList
        Dim nomSubGroup As cNominalSubGroups
        Dim strCaption As String
        Dim band As Infragistics.Win.UltraWinGrid.UltraGridBand

        nomSubGroupsList = New cNominalSubGroupsList
        nomSubGroup = New cNominalSubGroups(connectionString)
        nomSubGroupsList.Populate(connectionString, nomAccount.Group)
        Me.cmbSubType.DataSource = nomSubGroupsList
        cmbSubType.ValueMember = "Description"
        band = cmbSubType.DisplayLayout.Bands(0)
        For I = 0 To band.Columns.Count - 1
            strCaption = UCase(band.Columns(I).Key)
            Select Case strCaption
                Case "DESCRIPTION"
                    band.Columns(I).Width = 300
                    band.Columns(I).Header.VisiblePosition = 0
                Case Else
                    band.Columns(I).Hidden = True
            End Select
        Next I
        band = Nothing
        ' While loading an existing account (formLoading True, AccountID 5) the first row is not
        ' picked, because setNomAcc sets the sub-type text itself; for a new account, or after a
        ' user change, the first subgroup is selected.
        If nomSubGroupsList.Count > 0 And (formLoading = False Or nomAccount.AccountID = 0) Then
            nomSubGroup = nomSubGroupsList(0)
            cmbSubType.Text = nomSubGroup.Description
        End If
    End Sub
    ''' <summary>
    ''' The default VAT code is looked up from the current group and subgroup, and only applied when
    ''' the user is not moving the account and the form is not loading.
    ''' </summary>
    Private Sub SetVATCode()
        If chkChangeAcc.Checked = False Then
            If Not Me.formLoading Then
                VatCombo1.cmbVAT.Text = m_Funcs.GetDefaultVATCode(nomAccount.Group, nomAccount.SubGroup)
            End If
        End If
    End Sub
    Private Sub txtCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCode.TextChanged
        If nomAccount Is Nothing = False Then
            If Me.formLoading = False Then
                m_Events.FireChangeMadeEvent()
            End If
            ' The account is updated even while loading; only the change notification is held
            ' back.
            nomAccount.AnalysisCode = txtCode.Text
        End If
    End Sub
    Private Sub txtDescription_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDescription.TextChanged
        If nomAccount Is Nothing = False Then
            If Me.formLoading = False Then
                m_Events.FireChangeMadeEvent()
            End If
            nomAccount.Description = txtDescription.Text
        End If
    End Sub
    ''' <summary>
    ''' The group letter is trimmed and uppercased before comparison. New accounts may not be
    ''' created in the Fixed Assets or Partners groups, so the type text is reset; existing accounts
    ''' in them are accepted.
    ''' </summary>
    Private Sub cmbType_RowSelected(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowSelectedEventArgs) Handles cmbType.RowSelected
        Dim group As String
        If nomAccount Is Nothing = False Then
            If Me.formLoading = False Then
                m_Events.FireChangeMadeEvent()
            End If
            If e.Row Is Nothing = False Then
                If e.Row.Cells("Group").Text.Length > 0 Then
                    group = UCase(Trim(e.Row.Cells("Group").Text))
                    If group = GetNominalGroupLetter(NominalGroupIndex._Fixed_Assets) And nomAccount.AccountID = 0 Then
                        MessageBox.Show("New Fixed Assets cannot be added from this screen." & vbCrLf & "Select Fixed Assets from the Nominal Menu Bar.", "New Fixed Asset", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        cmbType.ResetText()
                    ElseIf group = GetNominalGroupLetter(NominalGroupIndex._Partners) And nomAccount.AccountID = 0 Then
                        MessageBox.Show("New Partners cannot be added from this screen." & vbCrLf & "Select Partners from the Nominal Menu Bar.", "New Partner", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        cmbType.ResetText()
                    Else
                        nomAccount.Group = group
                        SetVATCode()
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub cmbType_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbType.TextChanged
        Try
            ' The sub-type is cleared first so a subgroup from the previous type is not left
            ' showing.
            cmbSubType.Text = ""
            If cmbType.Text.Trim.Length > 0 Then
                ' Any exception is swallowed, for example when the typed text matches no row and
                ' SelectedRow is Nothing.
                nomAccount.Group = cmbType.SelectedRow.Cells("Group").Text.Trim
                loadSubTypeCombo()
            End If
        Catch Ex As Exception
        End Try
    End Sub
    Private Sub cmbSubType_RowSelected(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowSelectedEventArgs) Handles cmbSubType.RowSelected
        If nomAccount Is Nothing = False Then
            If Me.formLoading = False Then
                m_Events.FireChangeMadeEvent()
            End If
            If e.Row Is Nothing = False Then
                If e.Row.Cells("SubGroup").Text.Length > 0 Then
                    ' Unlike the group letter, the subgroup is uppercased but not trimmed.
                    nomAccount.SubGroup = UCase(e.Row.Cells("SubGroup").Text)
                    SetVATCode()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reached through the shared VAT-selected event. Only numeric text is stored on the account,
    ''' through conversion to its VAT code; empty text just clears the description label, and
    ''' non-numeric text changes nothing.
    ''' </summary>
    Protected Sub VATCodeChanged()
        If nomAccount Is Nothing = False Then
            If Me.formLoading = False Then
                m_Events.FireChangeMadeEvent()
            End If
            If VatCombo1.cmbVAT.Text Is Nothing = False Then
                If VatCombo1.cmbVAT.Text.Length > 0 Then
                    If IsNumeric(VatCombo1.cmbVAT.Text) Then
                        nomAccount.VATCode = VatCombo1.cmbVAT.Text
                        lblVATDesc.Text = VatCombo1.VATDescription
                    End If
                Else
                    lblVATDesc.Text = ""
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Lists the accounts in the current group and subgroup. When ChangeCode is True, the combo is
    ''' in use (formType not 1) and the form is not loading, nomAccount is replaced by the first
    ''' listed account, so the control then edits that object instead of the one passed in.
    ''' </summary>
    Private Sub LoadDescriptionCombo(ByVal ChangeCode As Boolean)
        Dim I As Integer
        Dim strCaption As String
        Dim band As Infragistics.Win.UltraWinGrid.UltraGridBand

        ' The data source is detached before the list is cleared and refilled, so the grid is not
        ' bound to a list while it is being rebuilt.
        Me.cmbDescription.DataSource = Nothing
        nomList.Clear()
        nomList.Populate(connectionString, nomAccount.Group, nomAccount.SubGroup, False)
        Me.cmbDescription.DataSource = nomList
        cmbDescription.ValueMember = "Description"
        band = cmbDescription.DisplayLayout.Bands(0)
        For I = 0 To band.Columns.Count - 1
            strCaption = UCase(band.Columns(I).Key)
            Select Case strCaption
                Case "DESCRIPTION"
                    band.Columns(I).Width = 300
                    band.Columns(I).Header.VisiblePosition = 0
                Case Else
                    band.Columns(I).Hidden = True
            End Select
        Next I
        band = Nothing
        If nomList.Count > 0 And ChangeCode = True And formType <> 1 And Me.formLoading = False Then
            nomAccount = nomList(0)
            Me.cmbDescription.Text = nomAccount.Description
            Me.txtCode.Text = nomAccount.AnalysisCode
        End If
    End Sub
    ''' <summary>
    ''' With change-account ticked the current account is being moved to another type, so the list
    ''' is refreshed without replacing the account; the same happens when the description combo is
    ''' hidden.
    ''' </summary>
    Private Sub cmbSubType_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSubType.TextChanged
        If chkChangeAcc.Checked = False And cmbDescription.Visible = True Then
            LoadDescriptionCombo(True)
        Else
            LoadDescriptionCombo(False)
        End If
    End Sub
    ''' <summary>
    ''' Ticking lets the user reclassify an existing account. Control accounts (ControlAccount &gt;
    ''' 0) and certain groups are refused by unticking the box, which re-enters this handler through
    ''' the Else branch. While ticked, description and VAT are locked so only type and sub-type can
    ''' change.
    ''' </summary>
    Private Sub chkChangeAcc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkChangeAcc.CheckedChanged
        If chkChangeAcc.Checked = True Then
            If nomAccount.ControlAccount > 0 Then
                MessageBox.Show("This is a Control Account and cannot be changed!", "Control Account", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                chkChangeAcc.Checked = False
                Exit Sub
            Else
                With appFinancials
                    ' Compares the trimmed, uppercased group and subgroup letters with the letters
                    ' for Fixed Assets, Partners, Banks and the two cash-asset subgroups.
                    If UCase(Trim(nomAccount.Group)) = GetNominalGroupLetter(NominalGroupIndex._Fixed_Assets) Or UCase(Trim(nomAccount.Group)) = GetNominalGroupLetter(NominalGroupIndex._Partners) Or UCase(Trim(nomAccount.Group)) = GetNominalGroupLetter(NominalGroupIndex._Banks) And (UCase(Trim(nomAccount.SubGroup)) = GetNominalSubGroupLetter(NominalSubGroupIndex._Capital_Cash_Asset_Assets) Or UCase(Trim(nomAccount.SubGroup)) = GetNominalSubGroupLetter(NominalSubGroupIndex._Current_Cash_Asset_Assets)) Then
                        MessageBox.Show("The Account Type or Sub-Type to which this Nominal Account belongs cannot be changed!", "Nominal Account", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        chkChangeAcc.Checked = False
                        Exit Sub
                    End If
                End With

                Me.txtDescription.Enabled = False
                Me.cmbDescription.Enabled = False
                Me.VatCombo1.cmbVAT.Enabled = False
            End If
        Else
            Me.txtDescription.Enabled = True
            Me.cmbDescription.Enabled = True
            Me.VatCombo1.cmbVAT.Enabled = True
        End If
    End Sub
    Private Sub cmbDescription_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDescription.TextChanged
        If nomAccount Is Nothing = False Then
            If Me.formLoading = False Then
                m_Events.FireChangeMadeEvent()
            End If
            nomAccount.Description = Me.cmbDescription.Text
        End If
    End Sub
    Private Sub txtCode_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCode.KeyPress
        ' Handled set to True discards the keystroke; which characters are kept is decided by
        ' ValidateNominalCodeInputChar.
        e.Handled = m_Funcs.ValidateNominalCodeInputChar(e.KeyChar)
        m_Events.FireChangeMadeEvent()
    End Sub
    Private Sub txtCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCode.KeyDown
    End Sub

    ''' <summary>
    ''' Selecting the first type row drives the sub-type reload through the combo events. Unticking
    ''' change-account re-enables the description and VAT fields.
    ''' </summary>
    Public Sub resetControl()
        If cmbType.Rows.Count > 0 Then
            cmbType.SelectedRow = cmbType.Rows(0)
        Else
            cmbType.Text = ""
        End If
        cmbSubType.Text = ""
        txtCode.Text = ""
        txtDescription.Text = ""
        cmbDescription.Text = ""
        Me.VatCombo1.cmbVAT.ResetText()
        chkChangeAcc.Checked = False
        cmbType.Focus()
    End Sub
    Private Sub NominalAccount_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        RemoveHandler m_Events.OnVATCodeSelectedEvent, AddressOf Me.VATCodeChanged
    End Sub
    Private Sub NominalAccount_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        cmbType.Focus()
    End Sub
    ''' <summary>
    ''' The chosen row is looked up again by its analysis code; only a found account (AccountID &gt;
    ''' 0) is loaded through setNomAcc and announced to listeners.
    ''' </summary>
    Private Sub cmbDescription_RowSelected(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowSelectedEventArgs) Handles cmbDescription.RowSelected
        If Not e.Row Is Nothing Then
            nomAccount = appFinancials.GetNominalAccount(e.Row.Cells("AnalysisCode").Value)
            If nomAccount.AccountID > 0 Then
                setNomAcc = nomAccount
                m_Events.FireNomAccountSelectedChangeEvent(nomAccount)
            End If
        End If
    End Sub

    Private Sub NominalAccount_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim allowEdits As Boolean
        ' Every direct child control gets the same help topic in the help file next to the
        ' executable.
        Me.HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
        For Each c As Control In Me.Controls
            Me.HelpProvider1.SetHelpKeyword(c, "nominal_record.htm")
            Me.HelpProvider1.SetHelpNavigator(c, HelpNavigator.Topic)
        Next
        ' Edits are allowed only when the current company is neither read-only nor a locked
        ' revision; with no engine allowEdits keeps its default False.
        If appFinancials IsNot Nothing Then
            If CType(appFinancials.CurrentCompany, cContact).CurrentMode <> EditingMode.READONLY And CType(appFinancials.CurrentCompany, cContact).CurrentMode <> EditingMode.LOCKED_REVISION Then
                allowEdits = True
            Else
                allowEdits = False
            End If
        End If
        If allowEdits = True Then
            Me.chkChangeAcc.Enabled = True
            Me.cmbDescription.Enabled = True
        Else
            Me.chkChangeAcc.Enabled = False
            Me.cmbDescription.Enabled = False
        End If
    End Sub
    Private Sub cmbDescription_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbDescription.KeyDown
        ' Typing detaches the list so the combo does not filter or auto-select while the user
        ' writes a new description; BeforeDropDown rebinds it.
        Me.cmbDescription.DataSource = Nothing
    End Sub
    Private Sub cmbDescription_BeforeDropDown(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmbDescription.BeforeDropDown
        If Me.cmbDescription.DataSource Is Nothing Then
            ' The list is reloaded with ChangeCode False, so opening the drop-down never replaces
            ' the account being edited.
            LoadDescriptionCombo(False)
        End If
    End Sub
End Class
