<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OpeningBals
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
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents ultraTabOpeningBals As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents ultTabPageCustomers As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents ultTabPageSuppliers As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Me.ultTabPageCustomers = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.ultTabPageSuppliers = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.ultraTabOpeningBals = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        CType(Me.ultraTabOpeningBals, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ultraTabOpeningBals.SuspendLayout()
        Me.SuspendLayout()
        '
        'ultTabPageCustomers
        '
        Me.ultTabPageCustomers.Location = New System.Drawing.Point(1, 23)
        Me.ultTabPageCustomers.Name = "ultTabPageCustomers"
        Me.ultTabPageCustomers.Size = New System.Drawing.Size(780, 478)
        '
        'ultTabPageSuppliers
        '
        Me.ultTabPageSuppliers.Location = New System.Drawing.Point(-10000, -10000)
        Me.ultTabPageSuppliers.Name = "ultTabPageSuppliers"
        Me.ultTabPageSuppliers.Size = New System.Drawing.Size(780, 478)
        '
        'ultraTabOpeningBals
        '
        Me.ultraTabOpeningBals.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ultraTabOpeningBals.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.ultraTabOpeningBals.Controls.Add(Me.ultTabPageCustomers)
        Me.ultraTabOpeningBals.Controls.Add(Me.ultTabPageSuppliers)
        Me.ultraTabOpeningBals.Location = New System.Drawing.Point(8, 16)
        Me.ultraTabOpeningBals.Name = "ultraTabOpeningBals"
        Me.ultraTabOpeningBals.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.ultraTabOpeningBals.Size = New System.Drawing.Size(784, 504)
        Me.ultraTabOpeningBals.TabIndex = 0
        UltraTab2.TabPage = Me.ultTabPageCustomers
        UltraTab2.Text = "Customers"
        UltraTab1.TabPage = Me.ultTabPageSuppliers
        UltraTab1.Text = "Suppliers"
        Me.ultraTabOpeningBals.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab2, UltraTab1})
        Me.ultraTabOpeningBals.TabStop = False
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(780, 478)
        '
        'OpeningBals
        '
        Me.Controls.Add(Me.ultraTabOpeningBals)
        Me.Name = "OpeningBals"
        Me.Size = New System.Drawing.Size(800, 528)
        CType(Me.ultraTabOpeningBals, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ultraTabOpeningBals.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
