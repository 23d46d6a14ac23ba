Partial Public Class NominalRates

	'UserControl overrides dispose to clean up the component list.
	Overloads Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Public WithEvents grdNominalRates As Infragistics.Win.UltraWinGrid.UltraGrid
	Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

       'NOTE: The following procedure is required by the Windows Form Designer
       'It can be modified using the Windows Form Designer.  
       'Do not modify it using the code editor.
       <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
           Me.grdNominalRates = New Infragistics.Win.UltraWinGrid.UltraGrid
           Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
           CType(Me.grdNominalRates, System.ComponentModel.ISupportInitialize).BeginInit()
           Me.SuspendLayout()
           '
           'grdNominalRates
           '
           Me.grdNominalRates.Dock = System.Windows.Forms.DockStyle.Fill
           Me.HelpProvider1.SetHelpKeyword(Me.grdNominalRates, "fixed_assets.htm")
           Me.HelpProvider1.SetHelpNavigator(Me.grdNominalRates, System.Windows.Forms.HelpNavigator.Topic)
           Me.HelpProvider1.SetHelpString(Me.grdNominalRates, "true")
           Me.grdNominalRates.Location = New System.Drawing.Point(10, 10)
           Me.grdNominalRates.Name = "grdNominalRates"
           Me.HelpProvider1.SetShowHelp(Me.grdNominalRates, True)
           Me.grdNominalRates.Size = New System.Drawing.Size(404, 236)
           Me.grdNominalRates.TabIndex = 1
           '
           'NominalRates
           '
           Me.Controls.Add(Me.grdNominalRates)
           Me.DockPadding.All = 10
           Me.Name = "NominalRates"
           Me.Size = New System.Drawing.Size(424, 256)
           CType(Me.grdNominalRates, System.ComponentModel.ISupportInitialize).EndInit()
           Me.ResumeLayout(False)

       End Sub

End Class
