' Lets the user add, remove and edit the columns of one band, listing them in an indexed list box
' and editing the current selection in a property grid. The constructor writes the band's layout
' into an in-memory stream before any edit is made, and the cancel handler rewinds that stream and
' loads it back into the reset layout. Every listed column shares one lazily created sub-object
' change handler, so a Hidden or Key change repaints the list; Add and Remove hook and unhook it
' per column, and closing unhooks it from each column still in the collection. Selection changes
' drive both the Remove button's enabled state and the objects shown in the property grid.
Partial Friend Class ColumnEditorDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The collection being edited; its Band.Layout supplies the grid given to the property grid
    ''' and the layout that is saved and restored.
    ''' </summary>
    Private columns As ColumnsCollection = Nothing
    ''' <summary>
    ''' Holds the layout snapshot written in the constructor; CloseButton_Click restores only when
    ''' this is set.
    ''' </summary>
    Private memoryStream As IO.MemoryStream = Nothing
    ''' <summary>
    ''' Backing field for SubObjectPropChangeEventHandler, filled on first use so every AddHandler
    ''' and RemoveHandler in the dialog passes the same delegate.
    ''' </summary>
    Private subObjectPropChangeHandler As Infragistics.Shared.SubObjectPropChangeEventHandler = Nothing

    Friend Sub New(ByVal columns As ColumnsCollection)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        OkButton.Text = Infragistics.Shared.SR.GetString("LDR_ColumnEditorDialog_OK")
        menuItemReset.Text = Infragistics.Shared.SR.GetString("LDR_ColumnEditorDialog_Reset")
        menuItemShowToolBar.Text = Infragistics.Shared.SR.GetString("LDR_ColumnEditorDialog_ShowToolBar")
        menuItemShowDescription.Text = Infragistics.Shared.SR.GetString("LDR_ColumnEditorDialog_ShowDescription")
        RemoveButton.Text = Infragistics.Shared.SR.GetString("LDR_ColumnEditorDialog_Remove")
        CloseButton.Text = Infragistics.Shared.SR.GetString("LDR_ColumnEditorDialog_Cancel")
        AddButton.Text = Infragistics.Shared.SR.GetString("LDR_ColumnEditorDialog_Add")
        PropertyLabel.Text = Infragistics.Shared.SR.GetString("LDR_ColumnEditorDialog_Properties")
        ColumnLabel.Text = Infragistics.Shared.SR.GetString("LDR_ColumnEditorDialog_Members")
        Me.Text = Infragistics.Shared.SR.GetString("LDR_ColumnEditorDialog_Title")

        Me.columns = columns

        ' The property grid is tied to the grid that owns this band.
        Me.ColumnPropertyGrid.Initialize(Me.columns.Band.Layout.Grid)


        'Save the current layout so it can be restored if Cancel is pressed.
        '
        Me.memoryStream = New IO.MemoryStream
        ' The snapshot is taken before the list is filled and before any Add or Remove, so it
        ' reflects the band as it was when the dialog opened.
        Me.columns.Band.Layout.Save(Me.memoryStream)

        Dim i As Integer
        For i = 0 To Me.columns.Count - 1
            Dim column As UltraGridColumn = Me.columns(i)
            Me.ColumnListBox.Add(column)
            ' Each column is hooked so Hidden or Key changes made in the property grid repaint the
            ' list.
            AddHandler column.SubObjectPropChanged, Me.SubObjectPropChangeEventHandler
        Next i

        ' Without a title-bar close box, the dialog is left through its buttons.
        Me.ControlBox = False

        If Me.ColumnListBox.Items.Count > 0 Then
            ' Selecting the first column gives the property grid something to show at once; an
            ' empty collection leaves nothing selected.
            Me.ColumnListBox.SelectedIndex = 0
        End If

    End Sub 'New

    ' Paints the 'etched' line in the dialog above the OK/Cancel buttons.
    '
    Private Sub ColumnEditorDialog_Paint(ByVal sender As System.Object, _
        ByVal e As System.Windows.Forms.PaintEventArgs)
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub

        ' Make sure we've at least got a line
        ' to draw.
        '
        If Me.ClientSize.Width <= 14 Then Exit Sub

        ' The line sits 7 pixels below the bottom of the property grid.
        Dim vertOffset As Integer = Me.ColumnPropertyGrid.Bounds.Bottom + 7
        Dim point1 As New Point(7, vertOffset)
        Dim point2 As New Point(Me.ClientSize.Width - 7, vertOffset)

        ' Draw the 'etched' line.
        '
        e.Graphics.DrawLine(SystemPens.ControlDark, point1, point2)
        ' A light line one pixel under the dark one produces the etched look.
        point1.Y += 1
        point2.Y += 1
        e.Graphics.DrawLine(SystemPens.ControlLightLight, point1, point2)

    End Sub

    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' NOTE: The button should become disabled when no selected items, if
        '       that should change then we would be showing an exception to our
        '       users.
        '
        ' Don't let the user remove bound columns.
        '
        Do While Me.ColumnListBox.SelectedItems.Count > 0
            ' Always the first selected item is taken: removing it from the list box also drops it
            ' from SelectedItems, which is what moves the loop forward.
            Dim column As UltraGridColumn = TryCast(Me.ColumnListBox.SelectedItems(0), UltraGridColumn)
            If Not column.IsBound Then
                ' Unhook from the property changed notifications of the column
                '  prior to removing it.
                '
                RemoveHandler column.SubObjectPropChanged, Me.SubObjectPropChangeEventHandler

                ' Remove the item from the collection and the list box
                '
                Me.columns.Remove(column)
                Me.ColumnListBox.Remove(column)
            End If
        Loop
    End Sub 'RemoveButton_Click

    Private Sub AddButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The new column goes to the end of the list; Add returns its index, which becomes the
        ' only selection after ClearSelected.
        Dim column As UltraGridColumn = Me.columns.Add()
        Me.ColumnListBox.ClearSelected()
        Me.ColumnListBox.SelectedIndex = Me.ColumnListBox.Add(column)
        ' Hook up to the property changed notifications of the column.
        '
        AddHandler column.SubObjectPropChanged, Me.SubObjectPropChangeEventHandler

    End Sub 'AddButton_Click

    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The OK button has a dialog result, so closing the dialog
        ' is handled automatically.
        '
    End Sub 'OkButton_Click

    ''' <summary>
    ''' Both selection events run the same two updates, so the button state and the grid contents
    ''' stay in step whichever event fires.
    ''' </summary>
    Private Sub ColumnListBox_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Me.VerifyRemoveEnabledState()
        Me.UpdatePropertyGridCollection()

    End Sub

    Private Sub ColumnListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.VerifyRemoveEnabledState()
        Me.UpdatePropertyGridCollection()
    End Sub

    Private Sub UpdatePropertyGridCollection()

        ' Clearing first means an empty selection leaves the grid blank instead of still showing
        ' the previous column.
        Me.ColumnPropertyGrid.SelectedObject = Nothing

        If Me.ColumnListBox.SelectedItems.Count = 0 Then Return

        Dim o As New ArrayList
        For Each item As Object In Me.ColumnListBox.SelectedItems
            o.Add(item)
        Next

        ' Passing every selected column lets the property grid edit them all at once.
        Me.ColumnPropertyGrid.SelectedObjects = o.ToArray()

    End Sub

    ' Enables or disables the remove button
    '
    Private Sub VerifyRemoveEnabledState()
        Dim newEnabledState As Boolean = True
        Dim column As UltraGridColumn

        ' With nothing in SelectedItems, the single SelectedItem decides: enabled only for an
        ' unbound column. Otherwise one bound column disables removal; for example, three unbound
        ' and one bound column selected gives False, while items that are not columns do not
        ' disable it.
        If Me.ColumnListBox.SelectedItems.Count = 0 Then
            If Me.ColumnListBox.SelectedItem Is Nothing Then
                newEnabledState = False
            Else
                column = TryCast(Me.ColumnListBox.SelectedItem, UltraGridColumn)
                If column Is Nothing Then
                    newEnabledState = False
                Else
                    newEnabledState = Not column.IsBound
                End If
            End If
        Else
            For Each item As Object In Me.ColumnListBox.SelectedItems
                column = TryCast(item, UltraGridColumn)
                If column IsNot Nothing AndAlso column.IsBound Then
                    newEnabledState = False
                    Exit For
                End If
            Next
        End If

        Me.RemoveButton.Enabled = newEnabledState
        Return
    End Sub

    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Restore the saved layout.
        '
        If Not Me.memoryStream Is Nothing Then
            Dim grid As UltraGridBase = Me.columns.Band.Layout.Grid
            ' Defaults to True so that, with no grid, the Finally block never switches
            ' notifications back on.
            Dim designerChangeNotificationsDisabled As Boolean = True

            If Not grid Is Nothing Then
                ' The previous setting is kept so notifications are only re-enabled if they were
                ' on before this restore.
                designerChangeNotificationsDisabled = grid.DesignerChangeNotificationsDisabled
                grid.DesignerChangeNotificationsDisabled = True
            End If


            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            Try

                ' Save left the stream positioned at its end, so it is rewound before Load; Reset
                ' clears the layout first so Load starts from defaults.
                Me.memoryStream.Position = 0
                Me.columns.Band.Layout.Reset()
                Me.columns.Band.Layout.Load(Me.memoryStream)
            Finally
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                If Not (designerChangeNotificationsDisabled) AndAlso Not grid Is Nothing Then
                    grid.DesignerChangeNotificationsDisabled = False
                End If
            End Try

        End If

    End Sub

    Private Sub ColumnEditorDialog_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

        ' Unhook from the property changed notifications of each column
        '  so we don't leak.
        '
        Dim cle As ColumnEnumerator = Me.columns.GetEnumerator
        While cle.MoveNext()
            Dim col As UltraGridColumn = cle.Current
            RemoveHandler col.SubObjectPropChanged, Me.SubObjectPropChangeEventHandler
        End While

    End Sub 'ColumnEditorDialog_Closing

#Region "SubObjectPropChangeEventHandler monitoring"
    Private ReadOnly Property SubObjectPropChangeEventHandler() As Infragistics.Shared.SubObjectPropChangeEventHandler
        Get
            If Me.subObjectPropChangeHandler Is Nothing Then
                Me.subObjectPropChangeHandler = New Infragistics.Shared.SubObjectPropChangeEventHandler(AddressOf Me.OnSubObjectPropChanged)

            End If

            Return Me.subObjectPropChangeHandler
        End Get
    End Property
    Private Sub OnSubObjectPropChanged(ByVal propChange As Infragistics.Shared.PropChangeInfo)

        ' Refresh the list when a column's Hidden or Key property changes.
        ' Anything else is ignored.
        If Not TypeOf propChange.PropId Is PropertyIds Then
            Exit Sub
        End If

        Dim propId As PropertyIds = CType(propChange.PropId, PropertyIds)

        Select Case propId
            Case PropertyIds.Hidden, PropertyIds.Key
                ' Redraws the list so the affected item shows its new state.
                Me.ColumnListBox.Refresh()
        End Select
    End Sub
#End Region

    Private Sub menuItemShowToolBar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The menu check mark and the grid's toolbar visibility are toggled together.
        menuItemShowToolBar.Checked = Not menuItemShowToolBar.Checked
        Me.ColumnPropertyGrid.ToolbarVisible = menuItemShowToolBar.Checked
    End Sub

    Private Sub menuItemShowDescription_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        menuItemShowDescription.Checked = Not menuItemShowDescription.Checked
        Me.ColumnPropertyGrid.HelpVisible = menuItemShowDescription.Checked
    End Sub

    Private Sub PropertyGridContextMenu_Popup(ByVal sender As Object, ByVal e As EventArgs)
        ' Reset is offered only when CanResetSelectedItems reports that the selected property can
        ' be reset on every selected object.
        menuItemReset.Enabled = CanResetSelectedItems(Me.ColumnPropertyGrid)
    End Sub
    ''' <summary>
    ''' Returns False when there is no grid, no selected objects or no selected grid item.
    ''' Otherwise, each selected object must report CanResetValue as True; an InvalidCastException
    ''' gives False, while any other exception is swallowed, and that object counts as resettable.
    ''' </summary>
    Private Function CanResetSelectedItems(ByVal propGrid As PropertyGrid) As Boolean
        If propGrid Is Nothing OrElse _
           propGrid.SelectedObjects Is Nothing OrElse _
           propGrid.SelectedObjects.Length = 0 OrElse _
           propGrid.SelectedGridItem Is Nothing Then
            Return False
        End If

        For Each o As Object In propGrid.SelectedObjects
            Try
                Dim gridItem As GridItem = propGrid.SelectedGridItem
                If Not gridItem.PropertyDescriptor.CanResetValue(o) Then
                    Return False
                End If
                ' Trap if the property is a design object that doesn't implement ICloneable.
                '
            Catch ex As InvalidCastException
                Return False
            Catch
            End Try
        Next

        Return True
    End Function

    Private Sub menuItemReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The property grid resets the chosen property on all selected objects.
        Me.ColumnPropertyGrid.ResetSelectedProperty()
    End Sub

End Class 'ColumnEditorDialog
