Partial Class TAFImport
    Inherits System.Windows.Forms.UserControl

#Region " Controls "
    Friend WithEvents tabBusinesses As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents CriticalExceptions As System.Windows.Forms.RichTextBox
    Friend WithEvents NonCriticalExceptions As System.Windows.Forms.RichTextBox
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressMessage As System.Windows.Forms.Label
    Friend WithEvents tabPeople As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents btnPopulatePeople As System.Windows.Forms.Button
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents grdPeople As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents grdBusinesses As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents btnPopulateBusinesses As System.Windows.Forms.Button
    Friend WithEvents grdTAF As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents TabControl As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents grdNominalCodeSetup As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents btnSaveMappings As System.Windows.Forms.Button
    Friend WithEvents Bank As BRAROZO.SME.Contact.UI.Win.BankAccountDropDown
    Friend WithEvents lbCritical As System.Windows.Forms.Label
    Friend WithEvents btnPopulateTransactions As System.Windows.Forms.Button
    Friend WithEvents tabExceptions As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents tabTAFTrans As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents TabDefaults As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents brnImport3 As System.Windows.Forms.Button
#End Region

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            If Not NomCodeDropDown1 Is Nothing Then NomCodeDropDown1.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab6 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Me.tabTAFTrans = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.btnPopulateTransactions = New System.Windows.Forms.Button
        Me.grdTAF = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.tabBusinesses = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.btnPopulateBusinesses = New System.Windows.Forms.Button
        Me.grdBusinesses = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.tabPeople = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.btnPopulatePeople = New System.Windows.Forms.Button
        Me.grdPeople = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.TabDefaults = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.Bank = New BRAROZO.SME.Contact.UI.Win.BankAccountDropDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.tabExceptions = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.NonCriticalExceptions = New System.Windows.Forms.RichTextBox
        Me.CriticalExceptions = New System.Windows.Forms.RichTextBox
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.btnSaveMappings = New System.Windows.Forms.Button
        Me.grdNominalCodeSetup = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.brnImport3 = New System.Windows.Forms.Button
        Me.TabControl = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.ProgressBar = New System.Windows.Forms.ProgressBar
        Me.ProgressMessage = New System.Windows.Forms.Label
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Label2 = New System.Windows.Forms.Label
        Me.lbCritical = New System.Windows.Forms.Label
        Me.tabTAFTrans.SuspendLayout()
        CType(Me.grdTAF, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabBusinesses.SuspendLayout()
        CType(Me.grdBusinesses, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPeople.SuspendLayout()
        CType(Me.grdPeople, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabDefaults.SuspendLayout()
        Me.tabExceptions.SuspendLayout()
        Me.UltraTabPageControl1.SuspendLayout()
        CType(Me.grdNominalCodeSetup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabTAFTrans
        '
        Me.tabTAFTrans.Controls.Add(Me.btnPopulateTransactions)
        Me.tabTAFTrans.Controls.Add(Me.grdTAF)
        Me.tabTAFTrans.Location = New System.Drawing.Point(-10000, -10000)
        Me.tabTAFTrans.Name = "tabTAFTrans"
        Me.tabTAFTrans.Size = New System.Drawing.Size(740, 414)
        '
        'btnPopulateTransactions
        '
        Me.btnPopulateTransactions.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnPopulateTransactions.Location = New System.Drawing.Point(24, 384)
        Me.btnPopulateTransactions.Name = "btnPopulateTransactions"
        Me.btnPopulateTransactions.TabIndex = 2
        Me.btnPopulateTransactions.Text = "Populate"
        '
        'grdTAF
        '
        Me.grdTAF.Location = New System.Drawing.Point(24, 24)
        Me.grdTAF.Name = "grdTAF"
        Me.grdTAF.Size = New System.Drawing.Size(696, 336)
        Me.grdTAF.TabIndex = 0
        Me.grdTAF.Text = "UltraGrid1"
        '
        'tabBusinesses
        '
        Me.tabBusinesses.Controls.Add(Me.btnPopulateBusinesses)
        Me.tabBusinesses.Controls.Add(Me.grdBusinesses)
        Me.tabBusinesses.Location = New System.Drawing.Point(-10000, -10000)
        Me.tabBusinesses.Name = "tabBusinesses"
        Me.tabBusinesses.Size = New System.Drawing.Size(740, 414)
        '
        'btnPopulateBusinesses
        '
        Me.btnPopulateBusinesses.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnPopulateBusinesses.Location = New System.Drawing.Point(24, 384)
        Me.btnPopulateBusinesses.Name = "btnPopulateBusinesses"
        Me.btnPopulateBusinesses.TabIndex = 2
        Me.btnPopulateBusinesses.Text = "Populate"
        '
        'grdBusinesses
        '
        Me.grdBusinesses.Location = New System.Drawing.Point(24, 24)
        Me.grdBusinesses.Name = "grdBusinesses"
        Me.grdBusinesses.Size = New System.Drawing.Size(696, 336)
        Me.grdBusinesses.TabIndex = 0
        Me.grdBusinesses.Text = "UltraGrid1"
        '
        'tabPeople
        '
        Me.tabPeople.Controls.Add(Me.btnPopulatePeople)
        Me.tabPeople.Controls.Add(Me.grdPeople)
        Me.tabPeople.Location = New System.Drawing.Point(-10000, -10000)
        Me.tabPeople.Name = "tabPeople"
        Me.tabPeople.Size = New System.Drawing.Size(740, 414)
        '
        'btnPopulatePeople
        '
        Me.btnPopulatePeople.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnPopulatePeople.Location = New System.Drawing.Point(24, 384)
        Me.btnPopulatePeople.Name = "btnPopulatePeople"
        Me.btnPopulatePeople.TabIndex = 1
        Me.btnPopulatePeople.Text = "Populate"
        '
        'grdPeople
        '
        Me.grdPeople.Location = New System.Drawing.Point(24, 24)
        Me.grdPeople.Name = "grdPeople"
        Me.grdPeople.Size = New System.Drawing.Size(696, 336)
        Me.grdPeople.TabIndex = 0
        Me.grdPeople.Text = "UltraGrid1"
        '
        'TabDefaults
        '
        Me.TabDefaults.Controls.Add(Me.Bank)
        Me.TabDefaults.Controls.Add(Me.Label1)
        Me.TabDefaults.Location = New System.Drawing.Point(1, 23)
        Me.TabDefaults.Name = "TabDefaults"
        Me.TabDefaults.Size = New System.Drawing.Size(740, 414)
        '
        'Bank
        '
        Me.Bank.ConnectionString = Nothing
        Me.Bank.ContactID = 0
        Me.Bank.Location = New System.Drawing.Point(48, 64)
        Me.Bank.Name = "Bank"
        Me.Bank.NominalCode = Nothing
        Me.Bank.NominalID = 0
        Me.Bank.Size = New System.Drawing.Size(488, 22)
        Me.Bank.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(48, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "BankAccount"
        '
        'tabExceptions
        '
        Me.tabExceptions.Controls.Add(Me.NonCriticalExceptions)
        Me.tabExceptions.Controls.Add(Me.CriticalExceptions)
        Me.tabExceptions.Location = New System.Drawing.Point(-10000, -10000)
        Me.tabExceptions.Name = "tabExceptions"
        Me.tabExceptions.Size = New System.Drawing.Size(740, 414)
        Me.tabExceptions.Controls.Add(Me.Label2)
        Me.tabExceptions.Controls.Add(Me.lbCritical)
        '
        'NonCriticalExceptions
        '
        Me.NonCriticalExceptions.Location = New System.Drawing.Point(32, 224)
        Me.NonCriticalExceptions.Name = "NonCriticalExceptions"
        Me.NonCriticalExceptions.Size = New System.Drawing.Size(680, 128)
        Me.NonCriticalExceptions.TabIndex = 1
        Me.NonCriticalExceptions.Text = "RichTextBox1"
        '
        'CriticalExceptions
        '
        Me.CriticalExceptions.Location = New System.Drawing.Point(32, 24)
        Me.CriticalExceptions.Name = "CriticalExceptions"
        Me.CriticalExceptions.Size = New System.Drawing.Size(680, 176)
        Me.CriticalExceptions.TabIndex = 0
        Me.CriticalExceptions.Text = "RichTextBox1"
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.btnSaveMappings)
        Me.UltraTabPageControl1.Controls.Add(Me.grdNominalCodeSetup)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(740, 414)
        '
        'btnSaveMappings
        '
        Me.btnSaveMappings.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSaveMappings.Location = New System.Drawing.Point(624, 384)
        Me.btnSaveMappings.Name = "btnSaveMappings"
        Me.btnSaveMappings.Size = New System.Drawing.Size(88, 24)
        Me.btnSaveMappings.TabIndex = 2
        Me.btnSaveMappings.Text = "Save Mappings"
        '
        'grdNominalCodeSetup
        '
        Me.grdNominalCodeSetup.Location = New System.Drawing.Point(22, 39)
        Me.grdNominalCodeSetup.Name = "grdNominalCodeSetup"
        Me.grdNominalCodeSetup.Size = New System.Drawing.Size(696, 336)
        Me.grdNominalCodeSetup.TabIndex = 1
        '
        'brnImport3
        '
        Me.brnImport3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.brnImport3.Location = New System.Drawing.Point(352, 472)
        Me.brnImport3.Name = "brnImport3"
        Me.brnImport3.TabIndex = 1
        Me.brnImport3.Text = "Import"
        '
        'TabControl
        '
        Me.TabControl.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.TabControl.Controls.Add(Me.tabTAFTrans)
        Me.TabControl.Controls.Add(Me.tabBusinesses)
        Me.TabControl.Controls.Add(Me.tabPeople)
        Me.TabControl.Controls.Add(Me.tabExceptions)
        Me.TabControl.Controls.Add(Me.TabDefaults)
        Me.TabControl.Controls.Add(Me.UltraTabPageControl1)
        Me.TabControl.Location = New System.Drawing.Point(24, 24)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.TabControl.Size = New System.Drawing.Size(744, 440)
        Me.TabControl.TabIndex = 1
        UltraTab1.TabPage = Me.tabTAFTrans
        UltraTab1.Text = "Time && Fees Transactions"
        UltraTab2.TabPage = Me.tabBusinesses
        UltraTab2.Text = "Business Clients"
        UltraTab3.TabPage = Me.tabPeople
        UltraTab3.Text = "Individual Clients"
        UltraTab4.TabPage = Me.TabDefaults
        UltraTab4.Text = "Defaults"
        UltraTab5.TabPage = Me.tabExceptions
        UltraTab5.Text = "Exceptions"
        UltraTab6.TabPage = Me.UltraTabPageControl1
        UltraTab6.Text = "Nominal Mapping"
        Me.TabControl.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3, UltraTab4, UltraTab5, UltraTab6})
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(740, 414)
        '
        'ProgressBar
        '
        Me.ProgressBar.Location = New System.Drawing.Point(24, 544)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(736, 23)
        Me.ProgressBar.TabIndex = 2
        Me.ProgressBar.Visible = False
        '
        'ProgressMessage
        '
        Me.ProgressMessage.Location = New System.Drawing.Point(24, 512)
        Me.ProgressMessage.Name = "ProgressMessage"
        Me.ProgressMessage.Size = New System.Drawing.Size(736, 24)
        Me.ProgressMessage.TabIndex = 3
        Me.ProgressMessage.Text = "Label2"
        Me.ProgressMessage.Visible = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(32, 208)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(416, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Non Critical Exceptions"
        '
        'lbCritical
        '
        Me.lbCritical.BackColor = System.Drawing.SystemColors.Window
        Me.lbCritical.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCritical.Location = New System.Drawing.Point(32, 8)
        Me.lbCritical.Name = "lbCritical"
        Me.lbCritical.Size = New System.Drawing.Size(416, 16)
        Me.lbCritical.TabIndex = 3
        Me.lbCritical.Text = "Critical Exceptions"
        '
        'TAFImport
        '
        Me.Controls.Add(Me.ProgressMessage)
        Me.Controls.Add(Me.ProgressBar)
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.brnImport3)
        Me.Name = "TAFImport"
        Me.Size = New System.Drawing.Size(808, 584)
        Me.tabTAFTrans.ResumeLayout(False)
        CType(Me.grdTAF, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabBusinesses.ResumeLayout(False)
        CType(Me.grdBusinesses, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabPeople.ResumeLayout(False)
        CType(Me.grdPeople, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabDefaults.ResumeLayout(False)
        Me.tabExceptions.ResumeLayout(False)
        Me.UltraTabPageControl1.ResumeLayout(False)
        CType(Me.grdNominalCodeSetup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
