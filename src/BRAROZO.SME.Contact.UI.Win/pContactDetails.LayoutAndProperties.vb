' Lays out an account-information panel (reference code, credit limit, read-only balance, VAT
' number, EC code and category combos) above a two-page tab control, and exposes the contact's
' state through simple properties. The business object is held as a late-bound Object, so
' GetUpdatedFields can stamp the connection, change time and change flag on whichever contact
' class it holds. GetUpdatedFields acts only when a windows manager is set and reports this
' control's parent form as the active one. SaveDetails tears the panel down, closes its form and
' then resets the toolbar against the same business object.
Imports System.Data.SqlClient
Imports BRAROZO.SME.Reports.UI.Win
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB
Imports Infragistics.Win.UltraWinGrid
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Contact.cCustomer
Imports BRAROZO.SME.Contact.cSupplier
Imports BRAROZO.SME.Licences.UI.Win
Imports BRAROZO.SME.Financials.CustomExceptions
Imports BRAROZO.SME.Contact.cBank
Imports Brarozo.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Codes.UI.Win
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.UI.Win
Imports BRAROZO.SME.Financials.Win.WinManager
Imports Infragistics.Win
Imports Infragistics.Shared
Imports Infragistics.Win.UltraWinToolbars
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Controls.Extended

Partial Public Class pContactDetails
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"


    'boolean to indicate if after initial loading of values any changes have been made

    'the contact type of this account - either Customer or Supplier

    'contact unique identifier

    'has to be suboject to prevent the transaction classes being referenced at
    'all points - because they exist in the Sales Funcitons DLL which is a dependent object

    'class which handles the life of all opened windows

    'is the currently viewed contact a new record?


#End Region

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(pContactDetails))
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.CreditLimitErrorProvider = New System.Windows.Forms.ErrorProvider
        Me.BalanceErrorProvider = New System.Windows.Forms.ErrorProvider
        Me.txtCreditLimit = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.txtBalNow = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.lbPSDisc = New System.Windows.Forms.Label
        Me.lbDefaultNominalCode = New System.Windows.Forms.Label
        Me.ucmbContactCodes = New Infragistics.Win.UltraWinGrid.UltraCombo
        Me.ucmbEECCode = New Infragistics.Win.UltraWinGrid.UltraCombo
        Me.ucmbCat2 = New Infragistics.Win.UltraWinGrid.UltraCombo
        Me.ucmbCat1 = New Infragistics.Win.UltraWinGrid.UltraCombo
        Me.lbCategory2 = New System.Windows.Forms.Label
        Me.txtVatNo = New System.Windows.Forms.TextBox
        Me.lbECode = New System.Windows.Forms.Label
        Me.lbCategory1 = New System.Windows.Forms.Label
        Me.lbBalNow = New System.Windows.Forms.Label
        Me.lbCreditLimit = New System.Windows.Forms.Label
        Me.lbContCode = New System.Windows.Forms.Label
        Me.lbVatNo = New System.Windows.Forms.Label
        Me.tcContactInfo = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ucmbPSDisc = New BRAROZO.SME.Codes.UI.Win.PSDiscCombo
        Me.NominalCodeWarning = New System.Windows.Forms.PictureBox
        Me.ReferenceCodeWarning = New System.Windows.Forms.PictureBox
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        CType(Me.ucmbContactCodes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ucmbEECCode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ucmbCat2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ucmbCat1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tcContactInfo.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CreditLimitErrorProvider
        '
        Me.CreditLimitErrorProvider.ContainerControl = Me
        '
        'BalanceErrorProvider
        '
        Me.BalanceErrorProvider.ContainerControl = Me
        '
        'txtCreditLimit
        '
        Me.txtCreditLimit.DecimalPlaces = 2
        Me.txtCreditLimit.Location = New System.Drawing.Point(112, 40)
        Me.txtCreditLimit.Name = "txtCreditLimit"
        Me.txtCreditLimit.Size = New System.Drawing.Size(144, 20)
        Me.txtCreditLimit.StopNegatives = True
        Me.txtCreditLimit.TabIndex = 7
        Me.txtCreditLimit.TabStop = True
        Me.txtCreditLimit.Text = "0.00"
        Me.txtCreditLimit.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtCreditLimit.TruncatePlaces = 0
        '
        'txtBalNow
        '
        Me.txtBalNow.DecimalPlaces = 2
        Me.txtBalNow.Location = New System.Drawing.Point(112, 64)
        Me.txtBalNow.Name = "txtBalNow"
        Me.txtBalNow.ReadOnly = True
        Me.txtBalNow.Size = New System.Drawing.Size(144, 20)
        Me.txtBalNow.StopNegatives = False
        Me.txtBalNow.TabIndex = 13
        Me.txtBalNow.TabStop = False
        Me.txtBalNow.Text = "0.00"
        Me.txtBalNow.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtBalNow.TruncatePlaces = 0
        '
        'lbPSDisc
        '
        Me.lbPSDisc.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbPSDisc.Location = New System.Drawing.Point(288, 64)
        Me.lbPSDisc.Name = "lbPSDisc"
        Me.lbPSDisc.Size = New System.Drawing.Size(88, 20)
        Me.lbPSDisc.TabIndex = 14
        Me.lbPSDisc.Text = "PS discount:"
        Me.lbPSDisc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbDefaultNominalCode
        '
        Me.lbDefaultNominalCode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbDefaultNominalCode.Location = New System.Drawing.Point(544, 64)
        Me.lbDefaultNominalCode.Name = "lbDefaultNominalCode"
        Me.lbDefaultNominalCode.Size = New System.Drawing.Size(88, 20)
        Me.lbDefaultNominalCode.TabIndex = 16
        Me.lbDefaultNominalCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ucmbContactCodes
        '
        Me.ucmbContactCodes.DisplayMember = ""
        Me.ucmbContactCodes.Location = New System.Drawing.Point(112, 16)
        Me.ucmbContactCodes.Name = "ucmbContactCodes"
        Me.ucmbContactCodes.Size = New System.Drawing.Size(144, 21)
        Me.ucmbContactCodes.TabIndex = 1
        Me.ucmbContactCodes.ValueMember = ""
        '
        'ucmbEECCode
        '
        Me.ucmbEECCode.DisplayMember = ""
        Me.ucmbEECCode.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDownList
        Me.ucmbEECCode.Location = New System.Drawing.Point(376, 16)
        Me.ucmbEECCode.Name = "ucmbEECCode"
        Me.ucmbEECCode.Size = New System.Drawing.Size(136, 21)
        Me.ucmbEECCode.TabIndex = 3
        Me.ucmbEECCode.ValueMember = ""
        '
        'ucmbCat2
        '
        Me.ucmbCat2.DisplayMember = ""
        Me.ucmbCat2.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDown
        Me.ucmbCat2.Location = New System.Drawing.Point(632, 40)
        Me.ucmbCat2.Name = "ucmbCat2"
        Me.ucmbCat2.Size = New System.Drawing.Size(136, 21)
        Me.ucmbCat2.TabIndex = 11
        Me.ucmbCat2.ValueMember = ""
        '
        'ucmbCat1
        '
        Me.ucmbCat1.DisplayMember = ""
        Me.ucmbCat1.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDown
        Me.ucmbCat1.Location = New System.Drawing.Point(376, 40)
        Me.ucmbCat1.Name = "ucmbCat1"
        Me.ucmbCat1.Size = New System.Drawing.Size(136, 21)
        Me.ucmbCat1.TabIndex = 9
        Me.ucmbCat1.ValueMember = ""
        '
        'lbCategory2
        '
        Me.lbCategory2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbCategory2.Location = New System.Drawing.Point(544, 40)
        Me.lbCategory2.Name = "lbCategory2"
        Me.lbCategory2.Size = New System.Drawing.Size(88, 20)
        Me.lbCategory2.TabIndex = 10
        Me.lbCategory2.Text = "Category 2:"
        Me.lbCategory2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtVatNo
        '
        Me.txtVatNo.Location = New System.Drawing.Point(632, 16)
        Me.txtVatNo.Name = "txtVatNo"
        Me.txtVatNo.Size = New System.Drawing.Size(136, 20)
        Me.txtVatNo.TabIndex = 5
        Me.txtVatNo.Text = ""
        '
        'lbECode
        '
        Me.lbECode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbECode.Location = New System.Drawing.Point(288, 16)
        Me.lbECode.Name = "lbECode"
        Me.lbECode.Size = New System.Drawing.Size(88, 20)
        Me.lbECode.TabIndex = 2
        Me.lbECode.Text = "EC code:"
        Me.lbECode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbCategory1
        '
        Me.lbCategory1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbCategory1.Location = New System.Drawing.Point(288, 40)
        Me.lbCategory1.Name = "lbCategory1"
        Me.lbCategory1.Size = New System.Drawing.Size(88, 20)
        Me.lbCategory1.TabIndex = 8
        Me.lbCategory1.Text = "Category 1:"
        Me.lbCategory1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbBalNow
        '
        Me.lbBalNow.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbBalNow.Location = New System.Drawing.Point(8, 64)
        Me.lbBalNow.Name = "lbBalNow"
        Me.lbBalNow.Size = New System.Drawing.Size(88, 20)
        Me.lbBalNow.TabIndex = 12
        Me.lbBalNow.Text = "Balance:"
        Me.lbBalNow.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbCreditLimit
        '
        Me.lbCreditLimit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbCreditLimit.Location = New System.Drawing.Point(8, 40)
        Me.lbCreditLimit.Name = "lbCreditLimit"
        Me.lbCreditLimit.Size = New System.Drawing.Size(88, 20)
        Me.lbCreditLimit.TabIndex = 6
        Me.lbCreditLimit.Text = "Credit limit:"
        Me.lbCreditLimit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbContCode
        '
        Me.lbContCode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbContCode.Location = New System.Drawing.Point(8, 16)
        Me.lbContCode.Name = "lbContCode"
        Me.lbContCode.Size = New System.Drawing.Size(88, 20)
        Me.lbContCode.TabIndex = 0
        Me.lbContCode.Text = "Reference code:"
        Me.lbContCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbVatNo
        '
        Me.lbVatNo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbVatNo.Location = New System.Drawing.Point(544, 16)
        Me.lbVatNo.Name = "lbVatNo"
        Me.lbVatNo.Size = New System.Drawing.Size(88, 20)
        Me.lbVatNo.TabIndex = 4
        Me.lbVatNo.Text = "VAT reg. no.:"
        Me.lbVatNo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tcContactInfo
        '
        Me.tcContactInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcContactInfo.Controls.Add(Me.TabPage1)
        Me.tcContactInfo.Controls.Add(Me.TabPage2)
        Me.HelpProvider1.SetHelpKeyword(Me.tcContactInfo, "customer_add_edit_record.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.tcContactInfo, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.tcContactInfo, "Add Or Edit Customer")
        Me.tcContactInfo.ItemSize = New System.Drawing.Size(104, 18)
        Me.tcContactInfo.Location = New System.Drawing.Point(8, 128)
        Me.tcContactInfo.Name = "tcContactInfo"
        Me.tcContactInfo.SelectedIndex = 0
        Me.HelpProvider1.SetShowHelp(Me.tcContactInfo, True)
        Me.tcContactInfo.Size = New System.Drawing.Size(784, 336)
        Me.tcContactInfo.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(776, 310)
        Me.TabPage1.TabIndex = 1
        Me.TabPage1.Text = "General Information"
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(776, 310)
        Me.TabPage2.TabIndex = 2
        Me.TabPage2.Text = "Object-specifc Info"
        Me.TabPage2.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.ucmbPSDisc)
        Me.GroupBox1.Controls.Add(Me.NominalCodeWarning)
        Me.GroupBox1.Controls.Add(Me.ReferenceCodeWarning)
        Me.GroupBox1.Controls.Add(Me.ucmbEECCode)
        Me.GroupBox1.Controls.Add(Me.lbECode)
        Me.GroupBox1.Controls.Add(Me.ucmbCat2)
        Me.GroupBox1.Controls.Add(Me.ucmbCat1)
        Me.GroupBox1.Controls.Add(Me.lbCategory1)
        Me.GroupBox1.Controls.Add(Me.lbBalNow)
        Me.GroupBox1.Controls.Add(Me.lbCreditLimit)
        Me.GroupBox1.Controls.Add(Me.txtBalNow)
        Me.GroupBox1.Controls.Add(Me.txtCreditLimit)
        Me.GroupBox1.Controls.Add(Me.lbContCode)
        Me.GroupBox1.Controls.Add(Me.lbVatNo)
        Me.GroupBox1.Controls.Add(Me.lbPSDisc)
        Me.GroupBox1.Controls.Add(Me.lbDefaultNominalCode)
        Me.GroupBox1.Controls.Add(Me.lbCategory2)
        Me.GroupBox1.Controls.Add(Me.ucmbContactCodes)
        Me.GroupBox1.Controls.Add(Me.txtVatNo)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox1, "customer_add_edit_record.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox1, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.GroupBox1, "Add Or Edit Customer")
        Me.GroupBox1.Location = New System.Drawing.Point(8, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox1, True)
        Me.GroupBox1.Size = New System.Drawing.Size(784, 100)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Account Information"
        '
        'ucmbPSDisc
        '
        Me.ucmbPSDisc.Location = New System.Drawing.Point(376, 64)
        Me.ucmbPSDisc.Name = "ucmbPSDisc"
        Me.ucmbPSDisc.PSDiscPercent = Nothing
        Me.ucmbPSDisc.setAppEngine = Nothing
        Me.ucmbPSDisc.Size = New System.Drawing.Size(136, 24)
        Me.ucmbPSDisc.TabIndex = 15
        '
        'NominalCodeWarning
        '
        Me.NominalCodeWarning.Image = CType(resources.GetObject("NominalCodeWarning.Image"), System.Drawing.Image)
        Me.NominalCodeWarning.Location = New System.Drawing.Point(768, 64)
        Me.NominalCodeWarning.Name = "NominalCodeWarning"
        Me.NominalCodeWarning.Size = New System.Drawing.Size(5, 20)
        Me.NominalCodeWarning.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.NominalCodeWarning.TabIndex = 55
        Me.NominalCodeWarning.TabStop = False
        Me.NominalCodeWarning.Visible = False
        '
        'ReferenceCodeWarning
        '
        Me.ReferenceCodeWarning.Image = CType(resources.GetObject("ReferenceCodeWarning.Image"), System.Drawing.Image)
        Me.ReferenceCodeWarning.Location = New System.Drawing.Point(264, 16)
        Me.ReferenceCodeWarning.Name = "ReferenceCodeWarning"
        Me.ReferenceCodeWarning.Size = New System.Drawing.Size(5, 20)
        Me.ReferenceCodeWarning.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.ReferenceCodeWarning.TabIndex = 54
        Me.ReferenceCodeWarning.TabStop = False
        Me.ReferenceCodeWarning.Visible = False
        '
        'pContactDetails
        '
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.tcContactInfo)
        Me.DockPadding.All = 10
        Me.Name = "pContactDetails"
        Me.Size = New System.Drawing.Size(800, 480)
        CType(Me.ucmbContactCodes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ucmbEECCode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ucmbCat2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ucmbCat1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tcContactInfo.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

#Region "Properties"
    Public Property NewContact() As Boolean
        Get
            Return m_NewContact
        End Get
        Set(ByVal Value As Boolean)
            m_NewContact = Value
        End Set
    End Property

    ''' <summary>
    ''' GetUpdatedFields exits at once while this is unset, so it must be assigned before field
    ''' updates can reach the business object.
    ''' </summary>
    Public Property WindowsManager() As finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As finWindowsManager)
            m_oForms = Value
        End Set
    End Property
    Public Property ChangesMade() As Boolean
        Get
            'return the current state
            Return b_ChangesMade
        End Get
        Set(ByVal Value As Boolean)
            'change the state
            b_ChangesMade = Value

        End Set
    End Property

    Public Property AppEngine() As appEngine
        Get
            Return m_AppEngine
        End Get
        Set(ByVal Value As appEngine)
            m_AppEngine = Value
        End Set
    End Property

    Public Property ContactType() As String
        Get
            Return m_sContactType
        End Get
        Set(ByVal Value As String)
            m_sContactType = Value
        End Set
    End Property

    Public Property ContactID() As Integer
        Get
            Return m_ContactID
        End Get
        Set(ByVal Value As Integer)
            m_ContactID = Value
        End Set
    End Property

    ''' <summary>
    ''' Typed as Object so its members (ContactID, Changed, EECCode and others) are resolved at run
    ''' time; an assigned object lacking any of them makes GetUpdatedFields throw when that member
    ''' is reached.
    ''' </summary>
    Public Property BusinessObject() As Object
        Set(ByVal Value As Object)
            m_BObject = Value
        End Set
        Get
            Return m_BObject
        End Get
    End Property

#End Region

#Region "Methods"

#Region "Save / UpadetFields"
    Public Function SaveDetails(ByVal pType As String)
        Dim oToolbarMaster As ToolbarMaster
        Dim intReference As Integer
        Dim bErrorLoading As Boolean
        oToolbarMaster = New ToolbarMaster(m_AppEngine)
        bErrorLoading = True

        ' Snapshot the child controls into an array first, because disposing a control detaches it
        ' from Me.Controls and would disturb a loop over the live collection; after
        ' InitializeComponent this holds GroupBox1 and tcContactInfo, and disposing each also
        ' disposes its children.
        Dim oRemoved(Me.Controls.Count - 1) As System.Windows.Forms.Control
        Me.Controls.CopyTo(oRemoved, 0)
        Me.Controls.Clear()
        For Each oRemovedControl As System.Windows.Forms.Control In oRemoved
            oRemovedControl.Dispose()
        Next
        ' ParentForm is read after the controls are cleared but while this control is still on its
        ' form, so it must be non-null here.
        Me.ParentForm.Close()
        ' The toolbar is reset only after the form has closed, using the business object still
        ' held in m_BObject.
        oToolbarMaster.ResetToolbar(m_BObject)
        oToolbarMaster.Dispose()

        Return intReference
    End Function
    Private Function GetUpdatedFields()
        Dim bCancelInsert As Boolean
        Dim oBankCon As cBank
        Dim oCustomerCon As cCustomer
        Dim oSupplierCon As cSupplier
        Dim oCusCon As cCustomer
        Dim oECCode As cECCode

        If m_oForms Is Nothing Then
            Exit Function
        End If

        If Not m_oForms.ActiveGenericForm Is Me.ParentForm Then
            'if the active form is not this contact, then don't update its details
            'may get a cast error as comboboxes are reloaded in toolbarmaster.resettoolbar processs
            Exit Function
        End If

        oCustomerCon = New cCustomer(m_ConnectionString)
        oSupplierCon = New cSupplier(m_ConnectionString)
        oBankCon = New cBank(m_ConnectionString)

        If Not (m_BObject Is Nothing) Then
            ' These assignments are late bound and resolved at run time against whichever contact
            ' class m_BObject holds.
            m_BObject.ConnectionBroker = m_ConnectionString

            'sets the Timestamp to now, informing the rest of the system of when this contact was changed
            m_BObject.Company = True
            m_BObject.LastChange = System.DateTime.Now

            ' A non-zero ContactID marks an existing record, which is flagged Changed unless its
            ' type is exactly cBank (a GetType match, so a subclass of cBank is still flagged); a
            ' zero ID resets Changed to False. For example, a customer with ID 42 gets Changed =
            ' True, while a bank with ID 42 keeps its previous flag.
            If m_BObject.ContactID <> 0 Then

                oBankCon = New cBank(m_ConnectionString)

                If m_BObject.GetType Is oBankCon.GetType Then

                Else
                    m_BObject.Changed = True
                End If
                oCusCon = New cCustomer(m_ConnectionString)
            Else
                m_BObject.Changed = False
            End If


        End If


        If Not m_BObject Is Nothing Then
            ' An EC code is replaced only when one is already attached; the lookup uses the
            ' trimmed combo text, so " GB " is looked up as "GB". Without an app engine, the
            ' object receives the cECCode constructed just above instead.
            If Not m_BObject.EECCode Is Nothing Then
                oECCode = New cECCode(m_ConnectionString)
                If Not m_AppEngine Is Nothing Then
                    oECCode = m_AppEngine.GetEuroCode(ucmbEECCode.Text.Trim)
                End If

                m_BObject.EECCode = oECCode

            End If
        End If

    End Function
#End Region

#End Region


End Class
