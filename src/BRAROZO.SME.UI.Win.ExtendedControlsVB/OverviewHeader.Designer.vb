Imports System.Windows.Forms
Partial Class OverviewHeader

    Private components As System.ComponentModel.IContainer

    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DockPadding.Bottom = 5
        Me.DockPadding.Right = 8
        Me.DockPadding.Top = 5
        Me.Name = "OverviewHeader"
        Me.Size = New System.Drawing.Size(600, 24)
        Me.Dock = DockStyle.Top

    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)

    End Sub 'Dispose
End Class
