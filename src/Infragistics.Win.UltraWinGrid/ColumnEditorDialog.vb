' Provides the design-time editors and converter behind column properties in the property grid.
' ColumnUITypeEditor opens a modal ColumnEditorDialog over a ColumnsCollection.
' ColumnDataTypeUITypeEditor drops down a fixed list of data types for an unbound column and keeps
' the editor service in a field so the list's click handler can close the drop-down.
' ColumnEditorControlReferenceConverter limits which components a column will accept as its editor
' by asking the column whether the component's embeddable editor is appropriate.
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports Infragistics.Win.UltraWinGrid.Design
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing

''' <summary>
''' Plain holder for a column's width, visible position, group and level next to the column it was
''' cloned from; the constructor sets the references to Nothing and the integers to zero, and leaves
''' posChanged at its default.
''' </summary>
Friend Class ColumnCloneData
    Friend posChanged As PosChanged
    Friend clonedFromCol As UltraGridColumn
    Friend width As Integer
    Friend visiblePosition As Integer
    Friend group As UltraGridGroup
    Friend level As Integer

    Friend Sub New()
        clonedFromCol = Nothing
        group = Nothing
        width = 0
        visiblePosition = 0
        level = 0
    End Sub
End Class
Friend Class ChapteredColumnType
    Public Sub New()
        MyBase.New()
    End Sub
End Class
Public Class ColumnUITypeEditor
    Inherits System.Drawing.Design.UITypeEditor

    ''' <summary>
    ''' Modal makes the property grid show an ellipsis button whose click calls EditValue.
    ''' </summary>
    Public Overloads Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        If Not context Is Nothing AndAlso Not context.Instance Is Nothing AndAlso Not provider Is Nothing Then
            Dim editorService As IWindowsFormsEditorService = Nothing

            editorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

            ' Only a ColumnsCollection opens the dialog; a missing service or a Nothing value
            ' falls through and returns value untouched.
            If Not editorService Is Nothing AndAlso Not value Is Nothing Then

                If TypeOf value Is ColumnsCollection Then
                    ' Any exception from building or showing the dialog is caught and dropped, and
                    ' the Using block disposes the dialog either way.
                    Try
                        Using dialog As New ColumnEditorDialog(TryCast(value, ColumnsCollection))
                            editorService.ShowDialog(dialog)
                        End Using
                    Catch
                    End Try
                End If
            End If
        End If
        ' The incoming reference is returned whatever the dialog did, so the grid never receives a
        ' new collection object from this editor.
        Return value
    End Function
End Class

Public Class ColumnDataTypeUITypeEditor
    Inherits System.Drawing.Design.UITypeEditor

    Public Overloads Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Private edSvc As IWindowsFormsEditorService = Nothing

    Public Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        If Not context Is Nothing AndAlso Not context.Instance Is Nothing AndAlso Not provider Is Nothing Then
            ' The service is fetched on each call and kept in the field, because OnListClick needs it
            ' to close the drop-down.
            edSvc = Nothing
            If (edSvc Is Nothing) Then
                edSvc = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            End If

            ' need to make sure we don't try to show a drop down for supported data types
            ' for a bound column becausee in that case we can assume the underlying 
            ' datasource would reject the change
            If Not edSvc Is Nothing Then
                ' which column are we dealing with here.
                '
                Dim col As UltraGridColumn = TryCast(context.Instance, UltraGridColumn)
                ' A context instance that is not an UltraGridColumn leaves the value unchanged and
                ' shows no list.
                If col Is Nothing Then
                    Return value
                End If

                ' A bound column throws NotSupportedException with a resource message, so no list
                ' is shown for it.
                If col.IsBound Then
                    Throw New System.NotSupportedException(SR.GetString("LE_NotSupportedException_102"))
                End If

                ' Sixteen types are offered, and the column's current DataType is passed in as the
                ' list's starting selection.
                Dim dataTypes As Object() = New Object() {GetType(System.String), GetType(System.Boolean), GetType(System.Int32), GetType(System.Double), GetType(System.Single), GetType(System.DateTime), GetType(System.UInt32), GetType(System.Int64), GetType(System.Int16), GetType(System.UInt64), GetType(System.UInt16), GetType(System.Decimal), GetType(System.Byte), GetType(System.SByte), GetType(System.Guid), GetType(System.Drawing.Color)}
                Dim currentType As Object = col.DataType
                Dim listBox As New DropDownListBox(dataTypes, currentType)
                AddHandler listBox.Click, AddressOf OnListClick

                ' Drop down the list box for the selection.
                '
                If listBox.PreferredHeight < listBox.Height Then
                    listBox.Height = listBox.PreferredHeight
                End If
                edSvc.DropDownControl(listBox)

                ' Use the selected item from the list box.
                '
                If Not listBox.SelectedItem Is Nothing AndAlso listBox.WasItemClicked Then
                    value = TryCast(listBox.SelectedItem, System.Type)
                End If
                ' The handler is detached before disposal because each call adds a new one to a
                ' new list.
                RemoveHandler listBox.Click, AddressOf OnListClick
                listBox.Dispose()
            End If
        End If
        Return value
    End Function 'EditValue


    ' Handles the Click event of listBox by hiding the drop
    ' down control.
    Private Sub OnListClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not (edSvc Is Nothing) Then
            edSvc.CloseDropDown()
        End If
    End Sub 'OnListClick

End Class

Namespace Design
    Public Class ColumnEditorControlReferenceConverter
        Inherits ComponentConverter

        Public Sub New(ByVal type As Type)
            MyBase.New(type)
        End Sub 'New

        Protected Overrides Function IsValueAllowed(ByVal context As ITypeDescriptorContext, ByVal value As Object) As Boolean
            ' Without a context, or when the instance is not a column, every value is refused.
            Dim column As UltraGridColumn = If(Not context Is Nothing, TryCast(context.Instance, UltraGridColumn), Nothing)

            If (column Is Nothing) Then
                Return False
            End If

            ' Nothing is accepted so the editor reference can be cleared.
            If value Is Nothing Then
                Return True
            End If

            ' A value is accepted only if it supplies a non-null embeddable editor that the column
            ' reports as appropriate; any other object is refused.
            Dim provider As IProvidesEmbeddableEditor = TryCast(value, IProvidesEmbeddableEditor)

            If provider IsNot Nothing Then
                Dim embeddableEditor As EmbeddableEditorBase = provider.Editor
                If embeddableEditor IsNot Nothing Then
                    Return column.IsEditorAppropriate(embeddableEditor)
                End If
            End If

            Return False
        End Function

        ''' <summary>
        ''' Returning False stops the property grid from expanding the referenced component's own
        ''' properties under the column.
        ''' </summary>
        Public Overrides Function GetPropertiesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return False
        End Function

    End Class

End Namespace
