Partial Class ListContacts
    Inherits System.Windows.Forms.UserControl

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        If Me.m_BObject IsNot Nothing Then Me.RemoveListHandlers()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents grdContactList As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.grdContactList = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        CType(Me.grdContactList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grdContactList
        '
        Me.grdContactList.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.grdContactList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.grdContactList, "customer_list_search.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.grdContactList, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.grdContactList, "true")
        Me.grdContactList.Location = New System.Drawing.Point(8, 16)
        Me.grdContactList.Name = "grdContactList"
        Me.HelpProvider1.SetShowHelp(Me.grdContactList, True)
        Me.grdContactList.Size = New System.Drawing.Size(648, 288)
        Me.grdContactList.TabIndex = 2
        '
        'ListContacts
        '
        Me.Controls.Add(Me.grdContactList)
        Me.DockPadding.Bottom = 16
        Me.DockPadding.Left = 8
        Me.DockPadding.Right = 8
        Me.DockPadding.Top = 16
        Me.Name = "ListContacts"
        Me.Size = New System.Drawing.Size(664, 320)
        CType(Me.grdContactList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
