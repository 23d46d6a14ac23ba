Option Explicit On
Option Strict On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LocateCentralDBDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents LocateCentralDB1 As LocateCentralDB

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LocateCentralDB1 = New BRAROZO.SME.Licensing.UI.Win.LocateCentralDB
        Me.SuspendLayout()
        '
        'LocateCentralDB1
        '
        Me.LocateCentralDB1.Location = New System.Drawing.Point(0, 0)
        Me.LocateCentralDB1.Name = "LocateCentralDB1"
        Me.LocateCentralDB1.Size = New System.Drawing.Size(392, 96)
        Me.LocateCentralDB1.TabIndex = 0
        '
        'LocateCentralDBDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.GhostWhite
        Me.ClientSize = New System.Drawing.Size(392, 94)
        Me.Controls.Add(Me.LocateCentralDB1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LocateCentralDBDialog"
        Me.ShowInTaskbar = False
        Me.Text = "Locate Central Database"
        Me.ResumeLayout(False)

    End Sub

End Class
