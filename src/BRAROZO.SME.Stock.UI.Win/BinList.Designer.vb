<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BinList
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
    Public WithEvents grdBinList As Infragistics.Win.UltraWinGrid.UltraGrid

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grdBinList = New Infragistics.Win.UltraWinGrid.UltraGrid()
        CType(Me.grdBinList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grdBinList
        '
        Me.grdBinList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdBinList.Location = New System.Drawing.Point(0, 0)
        Me.grdBinList.Name = "grdBinList"
        Me.grdBinList.Size = New System.Drawing.Size(352, 280)
        Me.grdBinList.TabIndex = 0
        Me.grdBinList.Text = "Bin List"
        '
        'BinList
        '
        Me.Controls.Add(Me.grdBinList)
        Me.Name = "BinList"
        Me.Size = New System.Drawing.Size(352, 280)
        CType(Me.grdBinList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
