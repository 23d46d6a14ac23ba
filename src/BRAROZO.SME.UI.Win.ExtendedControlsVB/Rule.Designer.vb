Partial Class Rule
    Private Sub InitializeComponent()
        Me.Name = "Rule"
        Me.Size = New System.Drawing.Size(150, 32)

    End Sub
End Class
