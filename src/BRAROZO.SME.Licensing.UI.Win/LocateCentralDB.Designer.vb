Option Explicit On
Option Strict On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LocateCentralDB
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Locate As System.Windows.Forms.Button

    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Locate = New System.Windows.Forms.Button
        Me.Cancel = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(368, 48)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "The central licencing database cannot be located, to continue you must locate the" & _
            " database yourself."
        '
        'Locate
        '
        Me.Locate.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Locate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Locate.Location = New System.Drawing.Point(56, 64)
        Me.Locate.Name = "Locate"
        Me.Locate.Size = New System.Drawing.Size(112, 24)
        Me.Locate.TabIndex = 1
        Me.Locate.Text = "Locate"
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Abort
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel.Location = New System.Drawing.Point(208, 64)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(112, 24)
        Me.Cancel.TabIndex = 2
        Me.Cancel.Text = "Cancel"
        '
        'LocateCentralDB
        '
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.Locate)
        Me.Controls.Add(Me.Label1)
        Me.Name = "LocateCentralDB"
        Me.Size = New System.Drawing.Size(392, 96)
        Me.ResumeLayout(False)

    End Sub

End Class
