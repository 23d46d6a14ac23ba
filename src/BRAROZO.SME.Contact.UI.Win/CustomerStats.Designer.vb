Option Strict Off
Option Explicit On

Partial Class CustomerStats
	Inherits System.Windows.Forms.UserControl

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

	'UserControl overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents BalanceSummaryGrid1 As BRAROZO.SME.Contact.UI.Win.BalanceSummaryGrid
	Friend WithEvents ListContacts1 As BRAROZO.SME.Contact.UI.Win.ListContacts
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.BalanceSummaryGrid1 = New BRAROZO.SME.Contact.UI.Win.BalanceSummaryGrid
		Me.Button1 = New System.Windows.Forms.Button
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.ListContacts1 = New BRAROZO.SME.Contact.UI.Win.ListContacts
		Me.GroupBox1.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.SuspendLayout()
		'
		'GroupBox1
		'
		Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GroupBox1.Controls.Add(Me.BalanceSummaryGrid1)
		Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.GroupBox1.Location = New System.Drawing.Point(8, 232)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(784, 200)
		Me.GroupBox1.TabIndex = 1
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Balances"
		'
		'BalanceSummaryGrid1
		'
		Me.BalanceSummaryGrid1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.BalanceSummaryGrid1.AppEngine = Nothing
		Me.BalanceSummaryGrid1.BusinessObject = Nothing
		Me.BalanceSummaryGrid1.Individual = False
		Me.BalanceSummaryGrid1.Location = New System.Drawing.Point(8, 32)
		Me.BalanceSummaryGrid1.Name = "BalanceSummaryGrid1"
		Me.BalanceSummaryGrid1.Size = New System.Drawing.Size(764, 152)
		Me.BalanceSummaryGrid1.TabStop = False
		Me.BalanceSummaryGrid1.TabIndex = 0
		'
		'Button1
		'
		Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Button1.Location = New System.Drawing.Point(672, 440)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(120, 23)
		Me.Button1.TabIndex = 2
		Me.Button1.Text = "&Refresh Values"
		'
		'GroupBox2
		'
		Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GroupBox2.Controls.Add(Me.ListContacts1)
		Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.GroupBox2.Location = New System.Drawing.Point(8, 16)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(784, 200)
		Me.GroupBox2.TabIndex = 0
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Text = "Top 10 Account Balances"
		'
		'ListContacts1
		'
		Me.ListContacts1.AppEngine = Nothing
		Me.ListContacts1.BusinessObject = Nothing
		Me.ListContacts1.BusinessObjectList = Nothing
		Me.ListContacts1.ContactType = Nothing
		Me.ListContacts1.CustomerList = Nothing
		Me.ListContacts1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.ListContacts1.DockPadding.Bottom = 16
		Me.ListContacts1.DockPadding.Left = 8
		Me.ListContacts1.DockPadding.Right = 8
		Me.ListContacts1.DockPadding.Top = 16
		Me.ListContacts1.ForOverviewScreen = True
		Me.ListContacts1.ForSearchScreen = False
		Me.ListContacts1.Location = New System.Drawing.Point(3, 16)
		Me.ListContacts1.MDIParent = Nothing
		Me.ListContacts1.Name = "ListContacts1"
		Me.ListContacts1.Report = False
		Me.ListContacts1.ShowListViewCols = Nothing
		Me.ListContacts1.Size = New System.Drawing.Size(778, 181)
		Me.ListContacts1.SupplierList = Nothing
		Me.ListContacts1.TabStop = False
		Me.ListContacts1.TabIndex = 0
		Me.ListContacts1.Toolbar = Nothing
		Me.ListContacts1.ToolbarManager = Nothing
		Me.ListContacts1.UseListView = False
		Me.ListContacts1.WindowsManager = Nothing
		'
		'CustomerStats
		'
		Me.Controls.Add(Me.GroupBox2)
		Me.Controls.Add(Me.Button1)
		Me.Controls.Add(Me.GroupBox1)
		Me.Name = "CustomerStats"
		Me.Size = New System.Drawing.Size(800, 480)
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox2.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub


End Class
