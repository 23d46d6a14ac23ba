Friend Class UltraGridColumnListBox
    Inherits IndexListBox

    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        ' If the column is bound, then draw it disabled in the list box of columns.
        '
        Dim dieToUse As DrawItemEventArgs = e
        ' The index can fall outside the items, such as -1 for an empty list, so it is
        ' range-checked before use.
        If e.Index >= 0 AndAlso e.Index < MyBase.Items.Count Then
            Dim column As UltraGridColumn = TryCast(MyBase.Items(e.Index), UltraGridColumn)

            If Not column Is Nothing AndAlso column.IsBound Then
                ' We want the column to appear disabled since it is bound.
                '
                dieToUse = New DrawItemEventArgs(e.Graphics, e.Font, e.Bounds, e.Index, e.State, SystemColors.GrayText, e.BackColor)

            End If
        End If

        MyBase.OnDrawItem(dieToUse)

    End Sub

    Public Sub New()
    End Sub

End Class
