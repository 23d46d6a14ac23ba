Option Strict Off
Option Explicit On
Partial Class ClosingAdjNomYrEnd
#Region "Windows Form Designer generated code "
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
	Public WithEvents grdClosingAdj As Infragistics.Win.UltraWinGrid.UltraGrid
	Public WithEvents NomCodeDropDown1 As BRAROZO.SME.Ledger.UI.Win.NomCodeDropDown
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.grdClosingAdj = New Infragistics.Win.UltraWinGrid.UltraGrid()
        CType(Me.grdClosingAdj, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grdClosingAdj
        '
        Me.grdClosingAdj.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdClosingAdj.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.TemplateOnTop
        Me.grdClosingAdj.Location = New System.Drawing.Point(8, 8)
        Me.grdClosingAdj.Name = "grdClosingAdj"
        Me.grdClosingAdj.Size = New System.Drawing.Size(592, 280)
        Me.grdClosingAdj.TabIndex = 1
        '
        'ClosingAdjNomYrEnd
        '
        Me.Controls.Add(Me.grdClosingAdj)
        Me.Name = "ClosingAdjNomYrEnd"
        Me.Size = New System.Drawing.Size(608, 296)
        CType(Me.grdClosingAdj, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
