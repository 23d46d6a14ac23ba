' Nests a type converter inside UltraGridColumn that serves two designer needs. For code
' serialization it turns a column into an InstanceDescriptor, choosing the shortest
' UltraGridColumn constructor overload that still carries the column's group placement, sort
' state, value list and unbound position. For the property grid it returns the column's expandable
' properties, but when the column's layout belongs to an UltraDropDownBase grid it drops a fixed
' set of editing-related properties by display name. Both paths fall back to the
' ExpandableObjectConverter base for anything they do not handle.
Imports System
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Windows.Forms
Imports System.Drawing.Design
Imports Infragistics.Shared
Imports System.Drawing
Imports Infragistics.Win.CalcEngine
Imports Infragistics.Win.Formatters
Imports Infragistics.Shared.Serialization
Imports System.Runtime.Serialization
Imports System.Security.Permissions

Partial Public Class UltraGridColumn
    Inherits Infragistics.Shared.KeyedSubObjectBase
    Implements IValueListsCollectionProvider
    Implements ISerializable
    Implements Infragistics.Win.Layout.ILayoutItem
    Implements Infragistics.Win.Layout.IGridBagConstraint

#Region "TypeConverter"
    Public NotInheritable Class UltraGridColumnTypeConverter
        Inherits ExpandableObjectConverter

        ''' <summary>
        ''' Advertising InstanceDescriptor is what lets the designer's code serializer ask ConvertTo
        ''' for a constructor call.
        ''' </summary>
        Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
            If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
                Return True
            End If
            Return MyBase.CanConvertTo(context, destinationType)
        End Function

        ' can convert to the serialization constructor added for the band, by the 
        ' ultraGridColumn type descriptor that is attached to the instance
        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            ' A null destination type throws before any conversion is tried.
            If destinationType Is Nothing Then
                Throw New ArgumentNullException(SR.GetString("LE_ArgumentNullException_20"))
            End If

            If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) AndAlso TypeOf value Is UltraGridColumn Then

                Dim ugc As UltraGridColumn = CType(value, UltraGridColumn)
                Dim constructor As System.Reflection.ConstructorInfo
                ' Each index is -1 when the column has no band or group, or when IndexOf does not
                ' find it there; -1 is what routes the overload choice below.
                Dim sortedColIndex As Integer = If((Not ugc.Band Is Nothing), ugc.Band.SortedColumns.IndexOf(ugc), -1)
                Dim collectionIndex As Integer = If((Not ugc.Group Is Nothing), ugc.Group.Columns.IndexOf(ugc), -1)
                Dim unboundRelativePos As Integer = ugc.UnboundRelativePosition
                Dim valueListID As Object = Nothing

                ' If the value list is an object, use its name
                Dim internalVL As IValueList = ugc.ValueList

                ' A ValueList is identified by its InternalID and an UltraDropDown by its Name;
                ' any other IValueList leaves the ID as Nothing.
                If TypeOf internalVL Is ValueList Then
                    valueListID = CType(internalVL, ValueList).InternalID
                ElseIf TypeOf internalVL Is UltraDropDown Then
                    valueListID = CType(internalVL, UltraDropDown).Name
                End If

                ' Group placement and sorting take precedence; the value list and unbound position
                ' only pick the overload when both are absent. Example: a column at index 2 in its
                ' group and not sorted gives collectionIndex 2 and sortedColIndex -1, so the
                ' six-argument overload is chosen.
                If collectionIndex >= 0 AndAlso sortedColIndex >= 0 Then
                    constructor = GetType(UltraGridColumn).GetConstructor(New Type() {GetType(String), GetType(Integer), GetType(Object), GetType(Integer), GetType(Integer), GetType(Integer), GetType(Integer), GetType(SortIndicator), GetType(Boolean)})
                ElseIf collectionIndex >= 0 Then
                    constructor = GetType(UltraGridColumn).GetConstructor(New Type() {GetType(String), GetType(Integer), GetType(Object), GetType(Integer), GetType(Integer), GetType(Integer)})
                ElseIf sortedColIndex >= 0 Then
                    constructor = GetType(UltraGridColumn).GetConstructor(New Type() {GetType(String), GetType(Integer), GetType(Object), GetType(Integer), GetType(SortIndicator), GetType(Boolean)})
                ElseIf Not valueListID Is Nothing Then
                    constructor = GetType(UltraGridColumn).GetConstructor(New Type() {GetType(String), GetType(Integer), GetType(Object)})
                ElseIf unboundRelativePos >= 0 Then
                    constructor = GetType(UltraGridColumn).GetConstructor(New Type() {GetType(String), GetType(Integer)})
                Else
                    constructor = GetType(UltraGridColumn).GetConstructor(New Type() {GetType(String)})
                End If

                ' If GetConstructor finds no public overload with that signature, the method drops
                ' through to the base conversion.
                If (Not (constructor) Is Nothing) Then
                    ' This chain must test the same conditions in the same order as the one above,
                    ' or the argument array will not match the chosen constructor's parameters.
                    If collectionIndex >= 0 AndAlso sortedColIndex >= 0 Then

                        ' The larger overloads still pass valueListID and unboundRelativePos, even
                        ' when the ID is Nothing. The False flag marks the descriptor as
                        ' incomplete, so the serializer also writes the column's remaining
                        ' property settings.
                        Return New InstanceDescriptor(constructor, New Object() {ugc.Key, unboundRelativePos, valueListID, _
                                                                                 ugc.Group.InternalID, collectionIndex, _
                                                                                 ugc.Level, sortedColIndex, _
                                                                                 ugc.SortIndicator, ugc.isGroupByColumn}, False)

                    ElseIf collectionIndex >= 0 Then

                        Return New InstanceDescriptor(constructor, New Object() {ugc.Key, unboundRelativePos, valueListID, _
                                                                                 ugc.Group.InternalID, collectionIndex, _
                                                                                 ugc.Level}, False)
                    ElseIf sortedColIndex >= 0 Then

                        Return New InstanceDescriptor(constructor, New Object() {ugc.Key, unboundRelativePos, valueListID, sortedColIndex, _
                                                                                 ugc.SortIndicator, ugc.isGroupByColumn}, False)
                    ElseIf Not (valueListID Is Nothing) Then
                        ' The three shortest overloads pass True, marking the constructor call as
                        ' a complete description of the column.
                        Return New InstanceDescriptor(constructor, New Object() {ugc.Key, unboundRelativePos, valueListID}, True)
                    ElseIf unboundRelativePos >= 0 Then
                        Return New InstanceDescriptor(constructor, New Object() {ugc.Key, unboundRelativePos}, True)
                    Else
                        Return New InstanceDescriptor(constructor, New Object() {ugc.Key}, True)
                    End If
                End If
            End If

            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function

        ' method to control the visiblity of the property that are shown on the editor dialog
        Public Overrides Function GetProperties(ByVal context As ITypeDescriptorContext, ByVal value As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection
            Dim ugColTypeProps As PropertyDescriptorCollection = MyBase.GetProperties(context, value, attributes)
            Dim ugc As UltraGridColumn = TryCast(value, UltraGridColumn)
            If Not ugColTypeProps Is Nothing AndAlso Not ugc Is Nothing Then
                ' Filtering applies only to columns of a drop-down grid; every other column, or a
                ' null base result, gets the base collection unchanged.
                If Not ugc.band Is Nothing AndAlso Not ugc.band.Layout Is Nothing AndAlso TypeOf ugc.band.Layout.Grid Is UltraDropDownBase Then
                    ' Two passes over the same collection: the first counts the kept descriptors
                    ' so the array is sized exactly, and the second copies them in their original
                    ' order.
                    Dim allowedPropCount As Integer = 0
                    Dim i As Integer
                    For i = 0 To ugColTypeProps.Count - 1
                        If Not Me.FilterOutProperty(ugColTypeProps(i)) Then
                            allowedPropCount += 1
                        End If
                    Next
                    ' If every property is filtered out, the count is 0 and the bound -1 gives an
                    ' empty array, so an empty collection is returned.
                    Dim allowedPropDesCol(allowedPropCount - 1) As PropertyDescriptor
                    Dim j As Integer = 0
                    Dim k As Integer
                    For k = 0 To ugColTypeProps.Count - 1
                        If Not Me.FilterOutProperty(ugColTypeProps(k)) Then
                            allowedPropDesCol(j) = ugColTypeProps(k)
                            j += 1
                        End If
                    Next
                    Return New PropertyDescriptorCollection(allowedPropDesCol)
                End If
            End If
            Return ugColTypeProps
        End Function

        ' properties that are not to be show on the editor for the column are described here
        Private Function FilterOutProperty(ByVal pd As PropertyDescriptor) As Boolean
            ' Matching is on DisplayName, not Name, so a property whose display name differs from
            ' these strings is not hidden.
            Select Case pd.DisplayName
                Case "AllowGroupBy", _
                "AutoEdit", _
                "AutoSizeEdit", _
                "ButtonDisplayStyle", _
                "CellActivation", _
                "CellButtonAppearance", _
                "HiddenWhenGroupBy", _
                "MaskClipMode", _
                "MaskDataMode", _
                "MaskDisplayMode", _
                "MaskInput", _
                "MaskLiteralsAppearance", _
                "MaxDate", _
                "MinDate", _
                "MaxValue", _
                "MinValue", _
                "Nullable", _
                "PromptChar", _
                "TabStop", _
                "ValueList", _
                "VertScrollBar"
                    ' True means the property is left out of a drop-down grid column's property
                    ' list.
                    Return True
                Case Else
                    Return False
            End Select
        End Function

    End Class
#End Region 'TypeConverter

End Class
