Partial Class ContactBalanceSummary
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

#Region " Class Declarations "
    Friend WithEvents LastInvoiced As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BalanceSummaryGrid1 As BalanceSummaryGrid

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.BalanceSummaryGrid1 = New BalanceSummaryGrid
        Me.LastInvoiced = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.GroupBox1.Controls.Add(Me.BalanceSummaryGrid1)
        Me.GroupBox1.Controls.Add(Me.LastInvoiced)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(8, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(496, 240)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'BalanceSummaryGrid1
        '
        Me.BalanceSummaryGrid1.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.BalanceSummaryGrid1.AppEngine = Nothing
        Me.BalanceSummaryGrid1.BusinessObject = Nothing
        Me.BalanceSummaryGrid1.Individual = True
        Me.BalanceSummaryGrid1.Location = New System.Drawing.Point(16, 32)
        Me.BalanceSummaryGrid1.Name = "BalanceSummaryGrid1"
        Me.BalanceSummaryGrid1.Size = New System.Drawing.Size(472, 160)
        Me.BalanceSummaryGrid1.TabIndex = 2
        '
        'LastInvoiced
        '
        Me.LastInvoiced.Anchor = (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.LastInvoiced.Location = New System.Drawing.Point(104, 200)
        Me.LastInvoiced.Name = "LastInvoiced"
        Me.LastInvoiced.Size = New System.Drawing.Size(248, 20)
        Me.LastInvoiced.TabIndex = 1
        Me.LastInvoiced.Text = "xxx"
        Me.LastInvoiced.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label14
        '
        Me.Label14.Anchor = (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.Label14.Location = New System.Drawing.Point(10, 200)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(78, 20)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Last invoiced:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ContactBalanceSummary
        '
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "ContactBalanceSummary"
        Me.Size = New System.Drawing.Size(512, 272)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

#End Region

End Class
