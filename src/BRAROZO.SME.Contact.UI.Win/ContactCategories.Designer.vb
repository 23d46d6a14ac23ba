Option Strict Off
Option Explicit On
Partial Class ContactCategories
	Inherits System.Windows.Forms.UserControl
#Region "Windows Form Designer generated code "
	'UserControl overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents grdCategories As Infragistics.Win.UltraWinGrid.UltraGrid
	Public WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.grdCategories = New Infragistics.Win.UltraWinGrid.UltraGrid
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.chkSelectAll = New System.Windows.Forms.CheckBox
		CType(Me.grdCategories, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Panel1.SuspendLayout()
		Me.SuspendLayout()
		'
		'grdCategories
		'
		Me.grdCategories.Dock = System.Windows.Forms.DockStyle.Fill
		Me.grdCategories.Location = New System.Drawing.Point(10, 10)
		Me.grdCategories.Name = "grdCategories"
		Me.grdCategories.Size = New System.Drawing.Size(396, 324)
		Me.grdCategories.TabIndex = 0
		'
		'Panel1
		'
		Me.Panel1.Controls.Add(Me.chkSelectAll)
		Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.Panel1.Location = New System.Drawing.Point(10, 334)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(396, 32)
		Me.Panel1.TabIndex = 1
		'
		'chkSelectAll
		'
		Me.chkSelectAll.Checked = True
		Me.chkSelectAll.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkSelectAll.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkSelectAll.Location = New System.Drawing.Point(0, 6)
		Me.chkSelectAll.Name = "chkSelectAll"
		Me.chkSelectAll.TabIndex = 0
		Me.chkSelectAll.Text = "Select All"
		'
		'ContactCategories
		'
		Me.Controls.Add(Me.grdCategories)
		Me.Controls.Add(Me.Panel1)
		Me.DockPadding.All = 10
		Me.Name = "ContactCategories"
		Me.Size = New System.Drawing.Size(416, 376)
		CType(Me.grdCategories, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Panel1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region
End Class
