' Provides a drop-down list of accounting periods that draws each entry itself. Populate loads a
' cPeriodList from a connection string, adds each period as an item and selects the first one.
' SelectedPeriod casts the selection back to cPeriod. The open list shows the period number
' followed by its start and end dates, while the closed box shows only the number.
Imports BRAROZO.SME.Period

Public Class PeriodComboBox
        Inherits System.Windows.Forms.ComboBox

        Private periods As cPeriodList


#Region " Properties "
        Public ReadOnly Property SelectedPeriod() As cPeriod
            Get
                If SelectedItem Is Nothing Then Return Nothing
                Return CType(SelectedItem, cPeriod)
            End Get
        End Property

#End Region

#Region " Constructors "

        Public Sub New()
            Me.DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed
            Me.DropDownStyle = Windows.Forms.ComboBoxStyle.DropDownList
            Dim g As System.Drawing.Graphics = Me.CreateGraphics
            ' Sizes the drop-down to fit a sample entry made of a three-digit number and two
            ' dates, plus 5 pixels of margin.
            Me.DropDownWidth = CInt(g.MeasureString("999 (30/12/2000 - 30/12/2000)", Me.Font, New SizeF(1000, 1000)).Width) + 5
            g.Dispose()
        End Sub
#End Region

#Region " Methods "

        Public Sub Populate(ByVal connectionString As String)

            Dim objPeriod As cPeriod

            Me.Items.Clear()
            Me.periods = New cPeriodList
            Me.periods.Populate(connectionString)

            For Each objPeriod In Me.periods
                Me.Items.Add(objPeriod)
            Next

            If Me.Items.Count > 0 Then
                Me.SelectedItem = Me.Items(0)
            End If

        End Sub

#End Region

#Region "Drop Down Stuff"

        Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)

            ' An index of -1 means there is no item to draw, for example when the list is empty,
            ' so nothing is painted.
            If e.Index = -1 Then
                Return
            End If

            e.DrawBackground()
            Dim cp As BRAROZO.SME.Period.cPeriod = CType(Me.Items(e.Index), BRAROZO.SME.Period.cPeriod)

            e.Graphics.DrawString(cp.PeriodNo.ToString(), Me.Font, System.Drawing.SystemBrushes.ControlText, e.Bounds.X, e.Bounds.Y)

            ' The ComboBoxEdit state marks the closed box's edit area, and the date range is left
            ' out there.
            If (e.State And DrawItemState.ComboBoxEdit) <> DrawItemState.ComboBoxEdit Then
                Dim sDatePart As String = "(" & cp.PeriodStartDate.ToShortDateString() & " - " & cp.PeriodEndDate.ToShortDateString() & ")"
                ' The dates start after the width of "999 ", so they line up in one column for
                ' period numbers up to three digits.
                Dim iSize As Integer = CInt(e.Graphics.MeasureString("999 ", Me.Font, New SizeF(1000, 1000)).Width)
                e.Graphics.DrawString(sDatePart, Me.Font, System.Drawing.SystemBrushes.ControlText, e.Bounds.X + iSize, e.Bounds.Y)
            End If

            e.DrawFocusRectangle()

        End Sub

        Protected Overrides Sub RefreshItem(ByVal index As Integer)
            'Do not allow the method to refresh items
        End Sub

        ''' <summary>
        ''' Because the base class's item replacement is ignored, Populate, which adds items
        ''' directly, is the way to fill the list.
        ''' </summary>
        Protected Overrides Sub SetItemsCore(ByVal items As System.Collections.IList)
            'Do not allow the method items from a base class
        End Sub

#End Region

    End Class
