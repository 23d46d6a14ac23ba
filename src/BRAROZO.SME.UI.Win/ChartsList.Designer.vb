<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChartsList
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
    Public WithEvents lbChartTypes As System.Windows.Forms.ListBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbChartTypes = New System.Windows.Forms.ListBox
        Me.SuspendLayout()
        '
        'lbChartTypes
        '
        Me.lbChartTypes.Location = New System.Drawing.Point(0, 0)
        Me.lbChartTypes.Name = "lbChartTypes"
        Me.lbChartTypes.Size = New System.Drawing.Size(240, 95)
        Me.lbChartTypes.TabIndex = 0
        '
        'ChartsList
        '
        Me.Controls.Add(Me.lbChartTypes)
        Me.Name = "ChartsList"
        Me.Size = New System.Drawing.Size(240, 96)
        Me.ResumeLayout(False)

    End Sub

End Class
