' A list box that draws each item's zero-based position in a raised box at the left of its row,
' with the item text to the right of it. Items enter through Add and InsertAt, which share
' InternalInsertItem, and leave through the two Remove overloads. Each of these, along with font
' changes and any resize that makes the control narrower, calls RefreshSizeCalculations. The
' custom drawing, which reads indexAreaSize for the width of the number box, runs only in
' OwnerDrawFixed mode.
Partial Friend Class IndexListBox
    Inherits System.Windows.Forms.ListBox

    ''' <summary>
    ''' Returned by Add when given Nothing.
    ''' </summary>
    Private Const ActionFailed As Integer = -1
    Private Const BorderWidth As Integer = 2
    Private Const Padding As Integer = 2
    ''' <summary>
    ''' Width from the previous resize, used by OnResize to detect shrinking.
    ''' </summary>
    Private lastSize As Size
    Private indexAreaSize As Size

    ' AutoAdd
    '
    Public Function Add(ByVal obj As Object) As Int32
        Dim retVal As Int32
        If obj Is Nothing Then
            ' Nothing is never added, and the caller gets -1.
            Return ActionFailed
        End If

        retVal = InternalInsertItem(MyBase.Items.Count, obj)
        Return retVal
    End Function 'Add

    ' Remove
    '
    Public Sub Remove(ByVal obj As Object)
        MyBase.Items.Remove(obj)
        RefreshSizeCalculations()
    End Sub 'Remove


    ' Remove
    '
    Public Sub Remove(ByVal index As Int32)
        ' Valid indexes are 0 to Count - 1; with three items, index 3 throws.
        If index < 0 OrElse index > MyBase.Items.Count - 1 Then
            Throw New ArgumentOutOfRangeException
        Else
            MyBase.Items.RemoveAt(index)
            RefreshSizeCalculations()
        End If
    End Sub 'Remove


    ' InsertAt
    '
    Public Sub InsertAt(ByVal index As Int32, ByVal obj As Object)
        Call InternalInsertItem(index, obj)
    End Sub 'InsertAt


    ' InternalInsertItem
    '
    Private Function InternalInsertItem(ByVal index As Int32, ByVal obj As Object) As Int32
        Dim useIndex As Int32 = index
        ' An index at or past the end appends, and the index from Items.Add is returned; with
        ' three items, index 10 appends at 3 and returns 3. Otherwise the item is inserted and the
        ' requested index is returned.
        If index >= MyBase.Items.Count Then
            useIndex = MyBase.Items.Add(obj)
        Else
            MyBase.Items.Insert(index, obj)
        End If

        Me.RefreshSizeCalculations()
        Return useIndex
    End Function 'InternalInsertItem

    ' InternalDrawItem
    '
    Private Sub InternalDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        If MyBase.Items.Count = 0 Then Return

        Dim rec As Rectangle = e.Bounds
        Dim indexArea As Rectangle = New Rectangle(rec.Location, Me.indexAreaSize)

        e.Graphics.FillRectangle(SystemBrushes.Control, indexArea)
        ControlPaint.DrawBorder3D(e.Graphics, indexArea, Border3DStyle.Raised)

        ' Insets the number text by Padding on every side; a 30-pixel-wide box gives 26 pixels
        ' starting 2 pixels in.
        indexArea.X += Padding
        indexArea.Y += Padding
        indexArea.Width -= (Padding * 2)
        indexArea.Height -= (Padding * 2)

        Dim format As New StringFormat(StringFormatFlags.NoClip Or StringFormatFlags.NoWrap Or StringFormatFlags.FitBlackBox)

        format.Alignment = StringAlignment.Center

        ' The index is drawn as it stands, so the first row shows 0.
        e.Graphics.DrawString(e.Index.ToString(), e.Font, SystemBrushes.ControlText, indexArea, format)

        ' The text occupies the rest of the row after the number box, shifted a further
        ' BorderWidth pixels.
        rec.Width -= Me.indexAreaSize.Width
        rec.X += Me.indexAreaSize.Width

        Dim textRect As Rectangle = rec
        textRect.Width -= BorderWidth
        textRect.X += BorderWidth

        Dim text As String = MyBase.Items(e.Index).ToString()
        Dim textSize As Size = Size.Ceiling(e.Graphics.MeasureString(text, e.Font, text.Length, format))
        ' Centres the text vertically with integer division; a 20-pixel row and 13-pixel text give
        ' an offset of 3.
        textRect.Y += (textRect.Height - textSize.Height) \ 2

        If text Is Nothing OrElse text.Length = 0 Then
            format.Dispose()
            Return
        End If

        Dim bzFore As Brush = Utilities.CreateSolidBrush(e.ForeColor)
        Dim bzBack As Brush = Utilities.CreateSolidBrush(e.BackColor)

        e.Graphics.FillRectangle(bzBack, rec)

        format.Alignment = StringAlignment.Near
        format.Trimming = StringTrimming.None

        e.Graphics.DrawString(text, e.Font, bzFore, textRect, format)

        bzFore.Dispose()
        bzBack.Dispose()
        format.Dispose()

        ' The focus rectangle covers only the text part of the row, leaving the number box outside
        ' it.
        If (e.State And DrawItemState.Focus) = DrawItemState.Focus Then
            ControlPaint.DrawFocusRectangle(e.Graphics, rec, e.ForeColor, e.BackColor)
        End If

    End Sub 'InternalDrawItem

    ' OnDrawItem
    '
    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        ' Custom drawing happens only in OwnerDrawFixed mode; the base call runs either way so
        ' DrawItem handlers still fire.
        If MyBase.DrawMode = DrawMode.OwnerDrawFixed Then
            Me.InternalDrawItem(e)
        End If

        MyBase.OnDrawItem(e)
    End Sub 'OnDrawItem


    ' OnFontChanged
    '
    Protected Overrides Sub OnFontChanged(ByVal e As System.EventArgs)
        RefreshSizeCalculations()
        MyBase.OnFontChanged(e)
    End Sub 'OnFontChanged


    ' OnResize
    '
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        ' Sizes are recomputed only when the control gets narrower; widening just records the new
        ' size.
        If MyBase.Width < Me.lastSize.Width Then
            Me.RefreshSizeCalculations()
        End If
        Me.lastSize = MyBase.Size
        MyBase.OnResize(e)
    End Sub 'OnResize

End Class
