#Region "Imports"

Imports System.ComponentModel

Imports Infragistics.Shared
Imports Infragistics.Win


#End Region

#Region "UltraDropDownBase base class"

'''// For internal use only.
Public MustInherit Class UltraDropDownBase
    Inherits UltraGridBase
    Implements IValueList, ISelectionManager

#Region "Constructor"

    '''// <summary>
    '''// Initializes a new instance of 'UltraDropDownBase'
    '''// </summary>
    Protected Sub New()
        MyBase.New()

    End Sub

#End Region 'Constructor

#Region " Private Vars and Containers"

#Region "Property Backing Vars"

    Private displayMemberValue As String = String.Empty
    Private dropDownWidthValue As Integer = -1
    ''' <summary>
    ''' These defaults must match the values used in the ShouldSerialize and Reset methods.
    ''' </summary>
    Private maxDropDownItemsValue As Integer = 8
    Private minDropDownItemsValue As Integer = 1
    Private valueMemberValue As String = String.Empty
    Private selectedRowValue As UltraGridRow
#End Region
#Region "Private Data"
    '''// Reference to the owner, published through IValueListOwner interface:
    Private ownerValue As IValueListOwner = Nothing

    '''// Has the left mouse button been pressed while the mouse is over the grid (since DropDown was called)?
    Private mouseDownValue As Boolean = False

    '''// Makes sure BeforeDropDown and AfterCloseUp are called only if the corresponding DropDown event was fired.
    Private dropdownEventFired As Boolean = False

    '''// Used to track whether the user mouse-downed on the column header so that we don't close the UD if the user
    '''// clicks in a column header.
    Private clickedOnColumnHeader As Boolean = False

    '''// Tooltip used to display the scroll tips.
    Private toolTipValue As ToolTip = Nothing

    '''// The include scrollbar flags are used to store information about the drop down for all internal functions setting.
    '''// See method CalculateDropDownSize() for details.
    '''// 
    Private includeVerticalScrollbarValue As Boolean = False
    Private includeHorizontalScrollbarValue As Boolean = False
#End Region

#End Region

#Region "Owner"

    Friend ReadOnly Property Owner() As IValueListOwner
        Get
            Return Me.ownerValue
        End Get
    End Property

#End Region

#Region "OnCloseUp"

    ''' <summary>
    ''' This is the close handler given to DropDownManager. The flag is cleared before
    ''' FireAfterCloseUp, so each opened drop down gets at most one AfterCloseUp. The owner's
    ''' OnCloseUp runs on every close while an owner is set.
    ''' </summary>
    Private Sub OnCloseUp(ByVal sender As Object, ByVal e As EventArgs)
        If Me.dropdownEventFired Then
            Me.dropdownEventFired = False
            Me.FireAfterCloseUp()
        End If

        If Not Me.ownerValue Is Nothing Then
            Me.ownerValue.OnCloseUp()
        End If
    End Sub

#End Region

#Region "Overrides of IValueList properties and methods"

#Region " IValueList.ListChanged event & FireListChanged() method"

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Event ListChanged As ValueListChangedEventHandler Implements IValueList.ListChanged

    ''' <summary>
    ''' Each raise uses new, empty event arguments.
    ''' </summary>
    Friend Sub FireListChanged()
        RaiseEvent ListChanged(Me, New ValueListChangedEventArgs())
    End Sub

#End Region

#Region "IValueList.SortByValue"

    ''' <summary>
    ''' Returns False only when DisplayMember and ValueMember are both set and differ, compared
    ''' case-sensitively. When either is empty, the resolved members fall back to each other, so
    ''' text and value come from one column.
    ''' </summary>
    Private ReadOnly Property IValueList_SortByValue() As Boolean Implements Infragistics.Win.IValueList.SortByValue
        Get

            Dim hasDisplayMember As Boolean = Me.DisplayMember IsNot Nothing AndAlso Me.DisplayMember.Length > 0
            Dim hasValueMember As Boolean = Me.ValueMember IsNot Nothing AndAlso Me.ValueMember.Length > 0

            ' If a datamember is set...
            '
            If hasDisplayMember Then
                ' If a valuemember is set...
                If hasValueMember Then
                    ' If the the valuemember and datamember are set and differ...
                    If Not Me.DisplayMember.Equals(Me.ValueMember) Then
                        Return False
                    End If
                End If
            End If

            Return True
        End Get
    End Property

#End Region

#Region "IValueList.MoveNextItemPreviousItem()"

    Private Sub IValueList_MoveNextItemPreviousItem(ByVal previous As Boolean) Implements Infragistics.Win.IValueList.MoveNextItemPreviousItem
        ' Any exception abandons the move without notice.
        Try
            If Me.IsReadOnly Then
                Return
            End If
            Dim valueListThis As IValueList = Me

            Dim currentRow As UltraGridRow = Nothing

            ' SelectedItemIndex can point past the end after rows are removed, so only an
            ' in-range index is used.
            If valueListThis.SelectedItemIndex >= 0 AndAlso valueListThis.SelectedItemIndex < Me.Rows.Count Then
                currentRow = Me.Rows(valueListThis.SelectedItemIndex)
            End If

            Dim newRow As UltraGridRow = Nothing

            If currentRow Is Nothing Then
                ' With no current selection, both directions go to visible index 0.
                newRow = Me.Rows.GetRowAtVisibleIndex(0)
            Else
                ' The visible-index offset skips hidden rows. At either end it gives Nothing
                ' and the selection stays.
                newRow = Me.Rows.GetRowAtVisibleIndexOffset(currentRow, If(previous, -1, 1))
            End If

            If Not newRow Is Nothing Then
                valueListThis.SelectedItemIndex = newRow.Index
            End If
        Catch
            ' swallow exception by design
        End Try
    End Sub

#End Region

#Region "IValueList.Activate()"

    Private Sub IValueList_Activate(ByVal owner As Infragistics.Win.IValueListOwner) Implements Infragistics.Win.IValueList.Activate
        ' If we're already activated, by the same owner, don't do anything. This
        ' can happen in cases such as grid edit cell followed by ultracombo edit
        ' where the IValueList is shared between attached combo and associated
        ' dropdown.
        '
        If Me.ownerValue Is owner Then
            Return
        End If

        ' Otherwise, if we're being activated by one owner but the UD is already
        ' dropped down, close it so that Activate() doesn't get called twice 
        ' without DeActivate() being called in between. This includes the case 
        ' where we're dropped down in an UltraCombo with an editor attached
        '
        If (Not Me.ownerValue Is Nothing) AndAlso DirectCast(Me, IValueList).IsDroppedDown Then
            ' The close has to happen before ownerValue is replaced. IsDroppedDown and CloseUp
            ' find the popup through the current owner's Control, so after the swap they would
            ' query the new owner instead.
            DirectCast(Me, IValueList).CloseUp()
        End If

        Me.ownerValue = owner
    End Sub

#End Region

#Region "IValueList.CloseUp()"

    Private Sub IValueList_CloseUp() Implements IValueList.CloseUp
        If Me.IsDroppedDown Then
            DropDownManager.CloseDropDown(If(Not Me.ownerValue Is Nothing, Me.ownerValue.Control, Nothing))
        End If
    End Sub

#End Region

#Region "IValueList.DeActivate()"

    Private Sub IValueList_DeActivate(ByVal owner As Infragistics.Win.IValueListOwner) Implements Infragistics.Win.IValueList.DeActivate
        ' Only the owner that activated the list can detach it, and a DeActivate from any
        ' other owner is ignored. The close comes before clearing ownerValue for the same
        ' reason as in Activate.
        If Me.ownerValue Is owner Then
            If CType(Me, IValueList).IsDroppedDown Then
                CType(Me, IValueList).CloseUp()
            End If

            Me.ownerValue = Nothing
        End If
    End Sub

#End Region

#Region "IValueList.GetText(index)"

    Private Function IValueList_GetText(ByVal index As Integer) As String Implements Infragistics.Win.IValueList.GetText
        ' Only an index past the end throws. A negative index returns String.Empty below, as
        ' does a call made before binding or with no member.
        If index >= Me.Rows.Count Then
            Throw New IndexOutOfRangeException(SR.GetString("LE_Exception_273")) ' 4/20/06 BR11233
        End If

        ' 4/20/06 BR11233
        ' 
        InitializeValueMemberIfToFirstColumn()

        If index < 0 OrElse Me.DisplayMemberResolved Is Nothing OrElse Me.DisplayMemberResolved.Length = 0 OrElse Not Me.IsInitializedWithDataSource Then
            Return String.Empty
        End If

        ' 4/20/06 BR11233
        ' Throw an exception if the display column was not found. This is the consistent
        ' behavior across grid.
        ' 
        Dim column As UltraGridColumn = Me.DisplayLayout.Bands(0).Columns(Me.DisplayMemberResolved)
        ' A named column that is absent from band 0 raises ArgumentException instead of giving
        ' empty text.
        If column Is Nothing Then
            Throw New System.ArgumentException(SR.GetString("LER_Exception_324", Me.DisplayMemberResolved), Me.DisplayMemberResolved)
        End If

        Return Me.Rows(index).GetCellText(column)
    End Function

#End Region

#Region "IValueList.ScrollPageUpPageDown()"

    Private Sub IValueList_ScrollPageUpPageDown(ByVal pageUp As Boolean) Implements Infragistics.Win.IValueList.ScrollPageUpPageDown
        If Me.IsReadOnly Then
            Return
        End If

        ' This method is only called when the dropdown is dropped down.
        ' 
        If Me.DisplayLayout.BandZero Is Nothing Then
            Return
        End If

        If Not DirectCast(Me, IValueList).IsDroppedDown Then
            Return
        End If

        ' 10/18/05 BR06801
        ' Unselect the rows that are being scrolled out of the view so that when the 
        ' drop down opens back up, it will all the rows in their original state. Because
        ' in the drop down we generally have one row selected at a time so unselect the
        ' rows before virtue of changing the scroll position. Generally when you
        ' scroll up or down in a list dropdown, you want to basically start all over 
        ' again with respect to selection.
        '
        Dim activeRow As UltraGridRow = Nothing
        ' The first page-up only selects the top row of the view. Only when that row is
        ' already selected does it scroll a page and select the new top row. Page-down works
        ' the same way with the bottom row, and it does not scroll once the last row is shown.
        If pageUp Then
            activeRow = Me.ActiveRowScrollRegion.GetFirstVisibleRow(Me.DisplayLayout.BandZero)
            If Not activeRow Is Nothing AndAlso activeRow.Selected Then
                ' The selection is cleared before scrolling so the row scrolled away is not
                ' left selected.
                Me.SelectedRow = Nothing
                Me.ActiveRowScrollRegion.Scroll(RowScrollAction.PageUp)
                ' The visible rows are regenerated so that GetFirstVisibleRow reports rows
                ' after the scroll, not before it.
                Me.ActiveRowScrollRegion.RegenerateVisibleRows()
                activeRow = Me.ActiveRowScrollRegion.GetFirstVisibleRow(Me.DisplayLayout.BandZero)
            End If
        Else
            activeRow = Me.ActiveRowScrollRegion.GetLastVisibleRow(Me.DisplayLayout.BandZero)
            If Not activeRow Is Nothing AndAlso Not Me.DisplayLayout.ViewStyleImpl.IsLastRow(activeRow) Then
                If activeRow.Selected Then
                    Me.SelectedRow = Nothing
                    Me.ActiveRowScrollRegion.Scroll(RowScrollAction.PageDown)
                    Me.ActiveRowScrollRegion.RegenerateVisibleRows()
                    activeRow = Me.ActiveRowScrollRegion.GetLastVisibleRow(Me.DisplayLayout.BandZero)
                End If
            End If
        End If

        ' The owner is notified here only when the selection actually moves.
        If Not activeRow Is Nothing AndAlso Me.SelectedRow IsNot activeRow Then
            ' make the row the selected row
            Me.SelectedRow = activeRow

            Me.ownerValue.OnSelectedItemChanged()
        End If
    End Sub

#End Region

#Region "IValueList.MoveFirstItemLastItem()"

    Private Sub IValueList_MoveFirstItemLastItem(ByVal last As Boolean) Implements Infragistics.Win.IValueList.MoveFirstItemLastItem
        If Me.IsReadOnly Then
            Return
        End If

        If Me.Rows.Count = 0 Then
            Return ' 4/21/06 BR11485
        End If

        ' These are the first and last rows visible in the current scroll region, not of the
        ' whole list.
        If last Then
            Me.SelectedRow = Me.ActiveRowScrollRegion.GetLastVisibleRow(Me.DisplayLayout.BandZero)
        Else
            Me.SelectedRow = Me.ActiveRowScrollRegion.GetFirstVisibleRow(Me.DisplayLayout.BandZero)
        End If

    End Sub

#End Region

#Region "InitializeValueMemberIfToFirstColumn"

    ' 6/20/08 - NAS 8.2 - SelectItemOnExactMatch
    ' Renamed this from the InitializeValueMemberIfEmpty since we are adding a new method
    ' InitializeValueMemberIfEmpty.
    ' 
    Friend Sub InitializeValueMemberIfToFirstColumn()

        ' Binding happens on first use when a DataSource and BindingContext exist but no
        ' BindingManager yet.
        If Me.BindingManager Is Nothing AndAlso Me.DataSource IsNot Nothing AndAlso Not Me.BindingContext Is Nothing Then
            Me.DataBind()
        End If

        If Me.ValueMember Is Nothing OrElse Me.ValueMember.Length = 0 Then
            If Me.DisplayLayout.Bands.Count > 0 AndAlso Me.DisplayLayout.Bands(0).Columns.Count > 0 Then
                ' Side effect: an empty ValueMember is written with band 0's first column key,
                ' which raises NotifyPropChange and makes it serializable. The first GetText,
                ' GetValue or DropDown call therefore changes the public property. Example:
                ' columns Id and Name give "Id".
                Me.ValueMember = Me.DisplayLayout.Bands(0).Columns(0).Key
            End If
        End If
    End Sub

    Friend ReadOnly Property IsInitializedWithDataSource() As Boolean
        Get
            ' When BindingContext is set, band 0 must exist, because Bands(0) is read without
            ' checking Bands.Count.
            Return Not Me.BindingContext Is Nothing AndAlso Me.DisplayLayout.Bands(0).Columns.Count > 0
        End Get
    End Property

#End Region

#Region "IValueList.GetText(dataValue, ref index)"

    Private Function IValueList_GetText(ByVal dataValue As Object, ByRef index As Integer) As String Implements Infragistics.Win.IValueList.GetText
        ' 4/20/06 BR11233
        ' Throw an exception if the value column was not found. This is the consistent
        ' behavior across grid.
        ' 
        InitializeValueMemberIfToFirstColumn()

        Dim column As UltraGridColumn = Nothing
        ' Checking Exists first means an absent column throws only when a member is named and
        ' the data source is initialized. Otherwise the call falls through to return Nothing.
        If Me.DisplayLayout.Bands(0).Columns.Exists(Me.ValueMemberResolved) Then
            column = Me.DisplayLayout.Bands(0).Columns(Me.ValueMemberResolved)
        End If

        If column Is Nothing AndAlso Not Me.ValueMemberResolved Is Nothing AndAlso Me.ValueMemberResolved.Length > 0 AndAlso Me.IsInitializedWithDataSource Then
            Throw New System.ArgumentException(SR.GetString("LER_Exception_324", Me.ValueMemberResolved), Me.ValueMemberResolved)
        End If

        If column IsNot Nothing Then
            ' The caller's index is tried first as a hint, and a match there leaves index
            ' unchanged.
            If index >= 0 AndAlso index < Me.Rows.Count AndAlso DoesDataValueMatch(Me.Rows(index).GetCellValue(column), dataValue) Then
                Return CType(Me, IValueList).GetText(index)
            End If

            Dim i As Integer
            ' For duplicate values, the first match in row order wins.
            For i = 0 To Me.Rows.Count - 1
                If DoesDataValueMatch(Me.Rows(i).GetCellValue(column), dataValue) Then
                    index = i
                    Return CType(Me, IValueList).GetText(i)
                End If
            Next
        End If

        ' A miss gives Nothing, not an empty string, and sets index to -1.
        index = -1
        Return Nothing
    End Function

#End Region

#Region "IValueList.GetValue(index)"

    Private Function IValueList_GetValue(ByVal index As Integer) As Object Implements Infragistics.Win.IValueList.GetValue
        If index >= Me.Rows.Count Then
            Throw New IndexOutOfRangeException(SR.GetString("LE_Exception_273")) ' 4/20/06 BR11233
        End If

        ' 4/20/06 BR11233
        ' 
        InitializeValueMemberIfToFirstColumn()

        If index < 0 OrElse Me.ValueMemberResolved Is Nothing OrElse Me.ValueMemberResolved.Length = 0 OrElse Not Me.IsInitializedWithDataSource Then
            Return Nothing
        End If

        ' 4/20/06 BR11233
        ' Throw an exception if the value column was not found. This is the consistent
        ' behavior across grid.
        ' 
        Dim column As UltraGridColumn = Me.DisplayLayout.Bands(0).Columns(Me.ValueMemberResolved)
        If column Is Nothing Then
            Throw New System.ArgumentException(SR.GetString("LER_Exception_324", Me.ValueMemberResolved), Me.ValueMemberResolved)
        End If

        Return Me.Rows(index).GetCellValue(column)
    End Function

#End Region

#Region "IValueList.GetValue(text,ref index)"

    Private Function IValueList_GetValue(ByVal text As String, ByRef index As Integer) As Object Implements IValueList.GetValue
        Dim column As UltraGridColumn = Nothing

        ' 4/20/06 BR11233
        ' Throw an exception if the display column was not found. This is the consistent
        ' behavior across grid.
        ' 
        InitializeValueMemberIfToFirstColumn()

        If Me.DisplayLayout.Bands(0).Columns.Exists(Me.DisplayMemberResolved) Then
            column = Me.DisplayLayout.Bands(0).Columns(Me.DisplayMemberResolved)
        End If

        If column Is Nothing AndAlso Not Me.DisplayMemberResolved Is Nothing AndAlso Me.DisplayMemberResolved.Length > 0 AndAlso Me.IsInitializedWithDataSource Then
            Throw New System.ArgumentException(SR.GetString("LER_Exception_324", Me.DisplayMemberResolved), Me.DisplayMemberResolved)
        End If

        If Not column Is Nothing Then
            ' Matching is whole-text, case-insensitive and uses the current culture. The cell
            ' text is the first argument, so a row with empty display text never matches.
            If index >= 0 AndAlso index < Me.Rows.Count AndAlso DoesTextMatch(Me.Rows(index).GetCellText(column), text, False) Then
                Return CType(Me, IValueList).GetValue(index)
            End If

            Dim i As Integer
            For i = 0 To Me.Rows.Count - 1
                If DoesTextMatch(Me.Rows(i).GetCellText(column), text, False) Then
                    index = i
                    Return CType(Me, IValueList).GetValue(i)
                End If
            Next
        End If

        index = -1
        Return Nothing
    End Function

#End Region

#Region "IValueList.GetValue(text,ref index,beginAtIndex,partial)"

    ' 05/16/03 UWG2070 (VS .Net 7958)
    Private Function IValueList_GetValue(ByVal text As String, ByRef index As Integer, ByVal beginAtIndex As Integer, ByVal [partial] As Boolean) As Object Implements Infragistics.Win.IValueList.GetValue
        ' A non-partial search delegates to the exact overload, and beginAtIndex is then
        ' ignored.
        If [partial] = False Then
            Return CType(Me, IValueList).GetValue(text, index)
        End If

        Dim column As UltraGridColumn = Nothing
        If Me.DisplayLayout.Bands(0).Columns.Exists(Me.DisplayMemberResolved) Then
            column = Me.DisplayLayout.Bands(0).Columns(Me.DisplayMemberResolved)
        End If

        If column Is Nothing AndAlso Not Me.DisplayMemberResolved Is Nothing AndAlso Me.DisplayMemberResolved.Length > 0 AndAlso Me.IsInitializedWithDataSource Then
            Throw New System.ArgumentException(SR.GetString("LER_Exception_324", Me.DisplayMemberResolved), Me.DisplayMemberResolved)
        End If

        ' An empty list returns here, before beginAtIndex is range-checked.
        If Me.Rows.Count <= 0 Then
            index = -1
            Return Nothing
        End If

        ' A negative start is treated as 0, and a start past the end throws.
        If beginAtIndex < 0 Then
            beginAtIndex = 0
        End If
        If beginAtIndex >= Me.Rows.Count Then
            Throw New IndexOutOfRangeException(SR.GetString("LE_Exception_277"))
        End If

        ' The hint is used only when it is above 0 and at or after beginAtIndex. Index 0 is
        ' still reached by the scan.
        If index > 0 AndAlso index >= beginAtIndex AndAlso index < Me.Rows.Count Then
            Dim rowText As String
            ' partial is always True at this point, so hidden rows are skipped.
            If [partial] = False OrElse Me.Rows(index).HiddenInternal = False Then

                rowText = Me.Rows(index).GetCellText(column)
                ' The search text goes first because it is the prefix.
                If DoesTextMatch(text, rowText, [partial]) Then
                    Return CType(Me, IValueList).GetValue(index)
                End If
            End If
        End If

        Dim i As Integer
        For i = beginAtIndex To Me.Rows.Count - 1
            Dim t As String

            ' 4/3/06 BR10633
            ' If we're doing a partial match then skip hidden rows.
            ' 
            If [partial] = False OrElse Me.Rows(i).HiddenInternal = False Then

                t = Me.Rows(i).GetCellText(column)
                If DoesTextMatch(text, t, [partial]) Then
                    index = i
                    Return CType(Me, IValueList).GetValue(i)
                End If
            End If
        Next

        index = -1
        Return Nothing
    End Function

#End Region

#Region "DoesTextMatch"

    ''' <summary>
    ''' Comparison is case-insensitive and uses the current culture. An empty or Nothing
    ''' partialText never matches. In partial mode fullText is read for its length, so it must
    ''' not be Nothing.
    ''' </summary>
    Private Function DoesTextMatch(ByVal partialText As String, ByVal fullText As String, ByVal [partial] As Boolean) As Boolean
        If partialText Is Nothing OrElse partialText.Length = 0 Then
            Return False
        End If

        If Not [partial] Then
            Return 0 = String.Compare(partialText, fullText, True, System.Globalization.CultureInfo.CurrentCulture)
        End If

        Dim partialLength As Integer = partialText.Length
        Dim fullLength As Integer = fullText.Length
        If partialLength = fullLength Then
            Return DoesTextMatch(partialText, fullText, False)
        Else
            ' A shorter text matches as a prefix, and a longer one never does. Example: "ca"
            ' matches "Cat", but "cats" does not.
            Return (partialLength < fullLength) AndAlso (0 = String.Compare(fullText, 0, partialText, 0, partialLength, True, System.Globalization.CultureInfo.CurrentCulture))
        End If
    End Function

#End Region

#Region "IValueList.IsDroppedDown"

    Private ReadOnly Property IValueList_IsDroppedDown() As Boolean Implements Infragistics.Win.IValueList.IsDroppedDown
        Get
            Return Me.IsDroppedDown
        End Get
    End Property

#End Region

#Region "IValueList.ResolveItemAppearance()"

    Private Sub IValueList_ResolveItemAppearance(ByVal itemIndex As Integer, ByRef appData As Infragistics.Win.AppearanceData, ByRef flags As Infragistics.Win.AppearancePropFlags) Implements Infragistics.Win.IValueList.ResolveItemAppearance
        ' The bounds are checked against DisplayLayout.Rows.
        Dim layoutRows As RowsCollection = Me.DisplayLayout.Rows

        If itemIndex < 0 OrElse itemIndex >= layoutRows.Count Then
            Throw New ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_278"), SR.GetString("LE_ArgumentOutOfRangeException_364"))
        End If

        Dim row As UltraGridRow = Me.DisplayLayout.Rows(itemIndex)

        ' appData and flags are changed only when the row has its own appearance.
        If row.HasAppearance Then
            row.Appearance.MergeData(appData, flags)
        End If
    End Sub

#End Region

#Region "IValueList.SelectedItemIndex"

    Private inSelectedItemIndex As Boolean = False
    Private Property IValueList_SelectedItemIndex() As Integer Implements Infragistics.Win.IValueList.SelectedItemIndex
        Get
            If Not Me.selectedRowValue Is Nothing Then
                Return Me.selectedRowValue.Index
            End If
            Return -1
        End Get

        Set(ByVal Value As Integer)
            ' inSelectedItemIndex and inSelectedRow stop this setter and the SelectedRow
            ' setter from calling each other without end. Each flag is cleared in a Finally,
            ' so an exception cannot leave it stuck.
            Me.inSelectedItemIndex = True

            Try
                ' Only an in-range non-negative index notifies the owner. A negative one just
                ' clears the selection.
                If Value >= 0 Then
                    If Value >= Me.Rows.Count Then
                        ' An out-of-range index is ignored and the previous selection stays.
                        Return
                    End If

                    ' When called from the SelectedRow setter, the row is already set, so only
                    ' scrolling and the owner notification remain.
                    If Not Me.inSelectedRow Then
                        Me.SelectedRow = Me.Rows(Value)
                    End If

                    ' now, scroll the selected index into view
                    If Not Me.selectedRowValue Is Nothing AndAlso DirectCast(Me, IValueList).IsDroppedDown Then
                        Me.ActiveRowScrollRegion.ScrollRowIntoView(Me.selectedRowValue)
                    End If

                    ' 10/25/05
                    If Not Me.ownerValue Is Nothing Then
                        ' The owner is notified even when the same row is set again.
                        Me.ownerValue.OnSelectedItemChanged()
                    End If

                Else
                    ' set the selected index to -1 to clear any prior selections
                    Me.SelectedRow = Nothing
                End If
            Finally
                Me.inSelectedItemIndex = False
            End Try
        End Set
    End Property

#End Region

#Region "IValueList.ItemCount"

    Private ReadOnly Property IValueList_ItemCount() As Integer Implements Infragistics.Win.IValueList.ItemCount
        Get
            Return Me.Rows.Count
        End Get
    End Property

#End Region

#Region "IValueList.DropDown()"

    ''' <summary>
    ''' Returns False only when BeforeDropDown cancels, and nothing is changed in that case. An
    ''' owner set by Activate is required, because ownerValue.Control and ownerValue.EditControl
    ''' are read without a check.
    ''' </summary>
    Private Function IValueList_DropDown(ByVal editAreaInScreenCoords As Rectangle, ByVal index As Integer, ByVal text As String) As Boolean Implements Infragistics.Win.IValueList.DropDown

        ' before anything else is done, see if the user wants to 
        ' change the layout of the drop down
        '
        If Me.FireBeforeDropDown() Then
            Return False
        End If

        ' 4/20/06 BR11233
        ' 
        Me.InitializeValueMemberIfToFirstColumn()

        Me.ResetFirstDrawFlag()

        ' This is set before DropDownManager.DropDown, so OnCloseUp fires AfterCloseUp once
        ' for this drop down. If BeforeDropDown cancels, the flag stays False and no
        ' AfterCloseUp follows.
        Me.dropdownEventFired = True

        Dim valueListThis As IValueList = Me

        ' select the current item before drop down
        '
        If Not valueListThis Is Nothing Then
            ' This first selection pass runs before sizing, because CalculateDropDownSize
            ' starts its row window at SelectedItemIndex. index is ByRef, so a match replaces
            ' the caller's hint. Text that matches no row clears the selection, and so does a
            ' matched row whose value is Nothing.
            If Not valueListThis.GetValue(text, index) Is Nothing Then
                valueListThis.SelectedItemIndex = index
            Else
                valueListThis.SelectedItemIndex = -1
            End If
        End If

        '// Calculate the size of the drop down rectangle
        Dim dropDownSize As Size = Me.CalculateDropDownSize(editAreaInScreenCoords)

        '// Determine whether the drop down is right or left aligned
        Dim rightAlignedDropDownOption As Boolean = dropDownSize.Width < editAreaInScreenCoords.Width

        '// Determine the drop down location
        Dim dropDownLocation As Point

        ' A popup narrower than the edit area is anchored at the edit area's bottom-right
        ' corner and flagged as right aligned. Example: an edit area from x 100 to 300 with a
        ' popup width of 150 gives an anchor x of 300.
        If rightAlignedDropDownOption Then
            ' Align drop down to the right of the editAreaInScreenCoords if the width of the drop down is less than the width of the cell.
            dropDownLocation = New Point(editAreaInScreenCoords.Right, editAreaInScreenCoords.Bottom)
        Else
            ' Align the left of the drop down with the editAreaInScreenCoords.
            dropDownLocation = New Point(editAreaInScreenCoords.Left, editAreaInScreenCoords.Bottom)
        End If

        '// Set up the drop down
        '// 
        DropDownManager.DropDown(Me.ownerValue.Control, Me.ControlForGridDisplay, Me.ownerValue.EditControl, New EventHandler(AddressOf Me.OnCloseUp), editAreaInScreenCoords, dropDownSize, dropDownLocation, rightAlignedDropDownOption)

        ' create the ui elements for the drop down now that it has been
        ' dropped down so that the elements are created with the
        ' proper parent chain in place
        '
        If Not Me.DisplayLayout Is Nothing Then
            Me.DisplayLayout.GetUIElement(True, True)
        End If

        ' re-select the current item now that we have created the UIElements
        '
        If Not valueListThis Is Nothing Then
            ' wrap this in a try finally to ensure that the begin update 
            ' matches up with the end update
            '
            Try
                Me.BeginUpdate()

                ' The second pass runs while IsDroppedDown is true. Only then does the
                ' SelectedItemIndex setter scroll the selected row into view, which the first
                ' pass could not do.
                If Not valueListThis.GetValue(text, index) Is Nothing Then
                    valueListThis.SelectedItemIndex = index
                Else
                    valueListThis.SelectedItemIndex = -1
                End If

                ' 1/25/02
                ' If selected row is last row, then see if we can scroll up.
                ' 
                If Not Me.ActiveRowScrollRegion Is Nothing AndAlso Not (Me.SelectedRow Is Nothing) AndAlso Me.ActiveRowScrollRegion.IsLastRowVisible(False) Then
                    ' 4/26/02 UWG1091
                    ' Instead of scrolling up just 1 row, set the scroll position to Top
                    ' and scroll the selected row into view (which will take care of 
                    ' taking as many rows to fill the space on top).
                    ' 
                    Me.ActiveRowScrollRegion.Scroll(RowScrollAction.Top)

                    Me.ActiveRowScrollRegion.ScrollRowIntoView(Me.SelectedRow)
                End If
            Finally
                Me.EndUpdate()
            End Try
        End If

        ' give the user a chance to do somehting else now that it is dropped down
        '
        Me.FireAfterDropDown()

        ' return true to indicate that we did drop the drop down
        '
        Return True
    End Function

#End Region

#Region "IValueList.ShouldDisplayText"

    Private ReadOnly Property IValueList_ShouldDisplayText() As Boolean Implements Infragistics.Win.IValueList.ShouldDisplayText
        Get
            Return True
        End Get
    End Property

#End Region

#Region "IValueList.ShouldDisplayImage"

    Private ReadOnly Property IValueList_ShouldDisplayImage() As Boolean Implements Infragistics.Win.IValueList.ShouldDisplayImage
        Get
            ' currently we always display the image in the drop down
            '
            Return True
        End Get
    End Property

#End Region

#End Region 'Overrides of IValueList properties and methods

#Region "Overrides of ISelectionManager properties and methods"

#Region "ISelectionManager.ActivateItem()"

    Private Function ISelectionManager_ActivateItem(ByVal item As Infragistics.Shared.ISelectableItem) As Boolean Implements Infragistics.Shared.ISelectionManager.ActivateItem
        ' A header click is recorded here. The flag blocks drag-scrolling and stops mouse-up
        ' from closing the list, and it is cleared at mouse-up.
        If TypeOf item Is ColumnHeader Then
            Me.clickedOnColumnHeader = True
            Return True
        End If

        ' Columns are not activatable in the drow down
        ' If the user clicked on a column we will not activate the column
        '
        Dim row As UltraGridRow = TryCast(item, UltraGridRow)
        ' In read-only mode the active row is left as it is.
        If Me.IsReadOnly Then
            Return True
        End If
        ' A non-row item casts to Nothing and clears ActiveRow.
        Me.ActiveRow = row

        Return False
    End Function

#End Region

#Region "ISelectionManager.ClearInitialSelection()"

    Private Sub ISelectionManager_ClearInitialSelection() Implements Infragistics.Shared.ISelectionManager.ClearInitialSelection
    End Sub

#End Region

#Region "ISelectionManager.DoDragScrollHorizontal()"

    Private Sub ISelectionManager_DoDragScrollHorizontal(ByVal timerInterval As Integer) Implements ISelectionManager.DoDragScrollHorizontal
        Dim mouseLoc As Point = New Point(0, 0)
        If Me.ContinueScrolling(mouseLoc) = True Then
            Me.ActiveColScrollRegion.DoDragScroll(mouseLoc, timerInterval)
        End If
    End Sub

#End Region

#Region "ISelectionManager.DoesDragNeedScrollHorizontal()"

    Private Function ISelectionManager_DoesDragNeedScrollHorizontal(ByVal mouseLoc As Point, ByRef timerInterval As Integer) As Boolean Implements ISelectionManager.DoesDragNeedScrollHorizontal
        Return (Not Me.clickedOnColumnHeader) AndAlso Me.ActiveColScrollRegion.DoesDragNeedScroll(mouseLoc, timerInterval)
    End Function

    Private Function ISelectionManager_DoesDragNeedScrollVertical(ByVal mouseLoc As Point, ByRef timerInterval As Integer) As Boolean Implements ISelectionManager.DoesDragNeedScrollVertical
        Return (Not Me.clickedOnColumnHeader) AndAlso Me.ActiveRowScrollRegion.DoesDragNeedScroll(mouseLoc, timerInterval)
    End Function

#End Region

#Region "ISelectionManager.DoDragScrollVertical()"

    Private Sub ISelectionManager_DoDragScrollVertical(ByVal timerInterval As Integer) Implements ISelectionManager.DoDragScrollVertical
        Dim mouseLoc As Point = New Point(0, 0)
        If Me.ContinueScrolling(mouseLoc) = True Then
            Me.ActiveRowScrollRegion.DoDragScroll(mouseLoc, timerInterval)
        End If
    End Sub

#End Region

#Region "ISelectionManager.EnterSnakingMode()"

    Private Sub ISelectionManager_EnterSnakingMode(ByVal item As Infragistics.Shared.ISelectableItem) Implements Infragistics.Shared.ISelectionManager.EnterSnakingMode
    End Sub

#End Region

#Region "ISelectionManager.GetControl()"

    Private Function ISelectionManager_GetControl() As System.Windows.Forms.Control Implements Infragistics.Shared.ISelectionManager.GetControl
        Return Me.ControlForGridDisplay
    End Function

#End Region

#Region "ISelectionManager.GetPivotItem()"

    Private Function ISelectionManager_GetPivotItem(ByVal item As Infragistics.Shared.ISelectableItem) As Infragistics.Shared.ISelectableItem Implements Infragistics.Shared.ISelectionManager.GetPivotItem
        Return Nothing
    End Function

#End Region

#Region "ISelectionManager.GetSelectionStrategy()"

    Private Function ISelectionManager_GetSelectionStrategy(ByVal item As Infragistics.Shared.ISelectableItem) As Infragistics.Shared.ISelectionStrategy Implements Infragistics.Shared.ISelectionManager.GetSelectionStrategy
        ' A new single-item strategy is returned on each call.
        Return New SelectionStrategySingle(CType(Me, ISelectionManager))
    End Function

#End Region

#Region "ISelectionManager.IsItemSelectableWithCurrentSelection()"

    Private Function ISelectionManager_IsItemSelectableWithCurrentSelection(ByVal item As Infragistics.Shared.ISelectableItem) As Boolean Implements Infragistics.Shared.ISelectionManager.IsItemSelectableWithCurrentSelection
        Return True
    End Function

#End Region

#Region "ISelectionManager.IsMaxSelectedItemsExceeded()"

    Private Function ISelectionManager_IsMaxSelectedItemsExceeded(ByVal item As Infragistics.Shared.ISelectableItem) As Boolean Implements Infragistics.Shared.ISelectionManager.IsMaxSelectedItemsExceeded
        Return False
    End Function

#End Region

#Region "ISelectionManager.ItemNearestPoint()"

    Private Function ISelectionManager_ItemNearestPoint(ByVal point As Point, ByVal lastItem As Infragistics.Shared.ISelectableItem) As Infragistics.Shared.ISelectableItem Implements Infragistics.Shared.ISelectionManager.ItemNearestPoint
        If lastItem Is Nothing Then
            Return Nothing
        End If

        Dim t As Type = lastItem.GetType()
        Dim nearestRow As VisibleRow = New VisibleRow(Me.ActiveRowScrollRegion)
        Dim header As VisibleHeader = New VisibleHeader(Me.ActiveColScrollRegion)

        ' Only row items are replaced by the nearest row of the same band. Cells and other
        ' items come back unchanged.
        If t Is GetType(UltraGridRow) OrElse t.IsSubclassOf(GetType(UltraGridRow)) OrElse t Is GetType(UltraGridCell) Then
            ' Simulate drag-select starting at the previous row and ending at the newly entered row
            '
            If Me.ActiveRowScrollRegion Is Nothing Then
                ' Without a row scroll region, lastItem is returned as is.
                Return lastItem
            Else
                nearestRow = Me.ActiveRowScrollRegion.GetNearestSameBandRow(point, CType(lastItem, GridItemBase))
            End If
        End If

        If t Is GetType(UltraGridRow) OrElse t.IsSubclassOf(GetType(UltraGridRow)) Then
            If nearestRow Is Nothing Then
                Return lastItem
            End If
            Return nearestRow.Row
        End If
        Return lastItem
    End Function

#End Region

#Region "ISelectionManager.OnDragEnd()"

    Private Sub ISelectionManager_OnDragEnd(ByVal cancelled As Boolean) Implements Infragistics.Shared.ISelectionManager.OnDragEnd
    End Sub

#End Region

#Region "ISelectionManager.OnDragMove()"

    Private Sub ISelectionManager_OnDragMove(ByRef msginfo As MouseMessageInfo) Implements Infragistics.Shared.ISelectionManager.OnDragMove
    End Sub

#End Region

#Region "ISelectionManager.OnDragStart()"

    Private Function ISelectionManager_OnDragStart(ByVal item As Infragistics.Shared.ISelectableItem, ByVal mousePosition As Point) As Boolean Implements Infragistics.Shared.ISelectionManager.OnDragStart

        ' in a drop down we do not begin drag and drop
        ' on the grid
        '
        If TypeOf item Is ColumnHeader Then
            Return True
        End If
        Return False
    End Function

#End Region

#Region "ISelectionManager.OnMouseUp()"

    Private Sub ISelectionManager_OnMouseUp(ByRef msginfo As MouseMessageInfo) Implements ISelectionManager.OnMouseUp
        ' if we did not click on a column header close up and set items'
        ' drop the DropDown and select the current item
        '
        If Not Me.clickedOnColumnHeader Then

            ' The owner is notified before CloseUp, so the selection change reaches it while
            ' the list is still open, and the owner's OnCloseUp follows.
            If Not Me.ownerValue Is Nothing Then
                Me.ownerValue.OnSelectedItemChanged()
            End If

            CType(Me, IValueList).CloseUp()
        End If

        ' reset clickedColumnHeader flag on mouse up
        '
        Me.clickedOnColumnHeader = False
    End Sub

#End Region

#Region "ISelectionManager.SelectItem(ISelectableItem, Boolean)"

    Private Function ISelectionManager_SelectItem(ByVal item As Infragistics.Shared.ISelectableItem, ByVal clearExistingSelection As Boolean) As Boolean Implements Infragistics.Shared.ISelectionManager.SelectItem
        ' Selecting the current row again does nothing.
        If Me.SelectedRow Is TryCast(item, UltraGridRow) Then
            Return False
        End If

        ' A non-row item clears the selection. The method always returns False.
        Me.SelectedRow = TryCast(item, UltraGridRow)

        Return False
    End Function

#End Region

#Region "ISelectionManager.SelectRange(ISelectableItem,Boolean)"

    Private Function ISelectionManager_SelectRange(ByVal item As Infragistics.Shared.ISelectableItem, ByVal clearExistingSelection As Boolean) As Boolean Implements Infragistics.Shared.ISelectionManager.SelectRange
        Return False
    End Function

#End Region

#Region "ISelectionManager.SetInitialSelection()"

    Private Sub ISelectionManager_SetInitialSelection(ByVal item As Infragistics.Shared.ISelectableItem) Implements Infragistics.Shared.ISelectionManager.SetInitialSelection
    End Sub

#End Region

#Region "ISelectionManager.SetPivotItem()"

    Private Sub ISelectionManager_SetPivotItem(ByVal item As Infragistics.Shared.ISelectableItem, ByVal IsRangeSelect As Boolean) Implements Infragistics.Shared.ISelectionManager.SetPivotItem
    End Sub

#End Region

#Region "ISelectionManager.TranslateItem()"

    ''' <summary>
    ''' Every item is cast to a cell, so a non-cell item fails with InvalidCastException.
    ''' </summary>
    Private Sub ISelectionManager_TranslateItem(ByRef item As Infragistics.Shared.ISelectableItem) Implements Infragistics.Shared.ISelectionManager.TranslateItem
        ' we always would to the row of the cell
        '
        item = CType(item, UltraGridCell).Row
    End Sub

#End Region

#Region "ISelectionManager.UnselectItem()"

    Private Function ISelectionManager_UnselectItem(ByVal item As Infragistics.Shared.ISelectableItem, ByVal clearExistingSelection As Boolean) As Boolean Implements Infragistics.Shared.ISelectionManager.UnselectItem
        Return False
    End Function

#End Region

#Region "ISelectionManager.UnselectRange()"

    Private Function ISelectionManager_UnselectRange(ByVal item As Infragistics.Shared.ISelectableItem, ByVal clearExistingSelection As Boolean) As Boolean Implements Infragistics.Shared.ISelectionManager.UnselectRange
        Return False
    End Function

#End Region

#End Region 'Overrides of ISelectionManager properties and methods

#Region "Methods"

    ''' <summary>
    ''' Returning True cancels the drop down.
    ''' </summary>
    Protected MustOverride Function FireBeforeDropDown() As Boolean
    Protected MustOverride Sub FireAfterCloseUp()
    Protected MustOverride Sub FireAfterDropDown()

    Protected Overridable Sub FireRowSelected(ByVal e As RowSelectedEventArgs)
    End Sub

#End Region 'Methods

#Region "Properties"

#Region "Public Properties"

#Region "DisplayMember"

    '''<summary>This property provides the access to what will actually be rendered in the drop down list. This member of the specified data source is only exposed to the operator</summary>
    '''<remarks><p class="body">This property should be set with a string that designates the data member of the list that the drop down will be populated with. The value of the property will be stripped of delimiters.</p>
    '''<p class="body">For instance, if the value of the DataSource property is set to a DataSet, the DisplayMember property can be set to the name of a table in the DataSet. In the following code, the Authors table is used as the DisplayMember property for an UltraCombo:</p>
    '''<p class="code">[Visual Basic]<br>UltraCombo1.DisplayMember = "Authors"<br>UltraCombo1.DataSource = ds</p>
    '''<p class="code">[C#]<br>ultraCombo1.DisplayMember = "Authors";<br>ultraCombo1.DataSource = ds;</p>
    '''<p class="body">If the DisplayMember was not set to "Authors", and the Titles table was used instead of the Authors table, the drop down list would be populated with the titles instead of the author names.</p>
    '''<seealso cref="DataSource"><seealso cref="ValueMember"></seealso></seealso></remarks>
    <LocalizedCategory("LC_Data"), DefaultValue(CType(Nothing, String)), Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing"), LocalizedDescription("LD_UltraDropDownBase_P_DisplayMember")> _
    Public Property DisplayMember() As String
        Get
            Return Me.displayMemberValue
        End Get

        Set(ByVal value As String)
            ' 3/19/03 UWG1943
            Dim stripped As String = Me.StripMember(value)
            If Me.displayMemberValue <> stripped Then
                Me.displayMemberValue = stripped
            End If

            ' NotifyPropChange fires on every set, even when the value is unchanged.
            ' ValueMember notifies only on a change.
            Me.NotifyPropChange(PropertyIds.DisplayMember)
        End Set
    End Property

    Friend ReadOnly Property DisplayMemberResolved() As String
        Get
            ' An empty DisplayMember falls back to ValueMember, and ValueMemberResolved
            ' mirrors this. Both are empty only when neither member is set.
            If Me.displayMemberValue Is Nothing OrElse Me.displayMemberValue.Length = 0 Then
                Return Me.valueMemberValue
            End If
            Return Me.displayMemberValue
        End Get
    End Property

    Protected Function ShouldSerializeDisplayMember() As Boolean
        Return Me.displayMemberValue <> String.Empty
    End Function

    Public Sub ResetDisplayMember()
        Me.displayMemberValue = String.Empty
    End Sub

#End Region

#Region "TooltipTool"

    Friend ReadOnly Property HasTooltipTool() As Boolean
        Get
            Return Not (Me.toolTipValue Is Nothing)
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property TooltipTool() As ToolTip
        Get
            ' No tooltip is created in design mode.
            If Me.DesignMode Then
                Return Nothing
            End If

            If Me.toolTipValue Is Nothing Then
                Me.toolTipValue = New ToolTip(CType(Me, System.Windows.Forms.Control))
                ' The scroll tip field is set only when the tooltip is first created, from
                ' DisplayMemberResolved at that moment.
                Me.DisplayLayout.Bands(0).ScrollTipField = Me.DisplayMemberResolved
            End If

            Return Me.toolTipValue
        End Get
    End Property

#End Region

#End Region

#Region "Protected Properties"

#Region "DropDownWidth"

    '''<summary>Sets or gets the width of the dropdown list</summary>
    '''<remarks>
    '''<p class="body">
    '''Setting the DropDownWidth property to a value of 0 will cause the width of the dropdown list to be the same as the width of the control. 
    '''</p>
    '''<p class="body">
    '''A value greater than 0 specifies the new width of the dropdown list. Setting the DropDownWidth property to a negative value will cause the dropdown list to be automatically sized to fit the contents of the list. The DropDownWidth can be restored to its default behavior by calling the ResetDropDownWidth method.
    '''</p>
    '''</remarks>
    <LocalizedCategory("LC_Behavior"), LocalizedDescription("LD_UltraDropDownBase_P_DropDownWidth")> _
    Public Property DropDownWidth() As Integer
        Get
            Return Me.dropDownWidthValue
        End Get

        Set(ByVal value As Integer)
            If Me.dropDownWidthValue <> value Then

                Me.dropDownWidthValue = value

                ' fire the prop change notification
                ' so containing controls can invalidate and repaint if necessary
                '
                Me.NotifyPropChange(PropertyIds.DropDownWidth)
            End If
        End Set
    End Property

    Protected Function ShouldSerializeDropDownWidth() As Boolean
        Return Me.dropDownWidthValue <> -1
    End Function

    Public Sub ResetDropDownWidth()
        Me.dropDownWidthValue = -1
    End Sub

#End Region

#Region "MaxDropDownItems"

    '''<summary>Sets or gets the maximum number of visible items in the drop down list</summary>
    '''<remarks><p class="body">This property allows the operator to set the maximum number of items to display at one time when the control is displaying the dropdown list portion of the control. This value defaults to 8, and is checked against the MinDropDownItems property.</p>
    '''<p class="note"><b>Note:</b> Setting the value of this property to 0 will result in an exception at run-time.</p>
    '''<seealso cref="MinDropDownItems"></seealso><seealso cref="ResetMaxDropDownItems"></seealso></remarks>
    <LocalizedCategory("LC_Behavior"), LocalizedDescription("LD_UltraDropDownBase_P_MaxDropDownItems")> _
    Public Property MaxDropDownItems() As Integer
        Get
            Return Me.maxDropDownItemsValue
        End Get

        Set(ByVal value As Integer)
            ' Setting the current value returns early and skips all validation.
            If Me.maxDropDownItemsValue <> value Then
                ' 12/6/04 - UWG336
                ' Throw exception if max drop down items is set to 0.
                '
                If value = 0 Then
                    Throw New ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_281"), SR.GetString("LE_ArgumentOutOfRangeException_365"))
                End If

                ' Max must be at least Min. A negative value always fails because Min is never
                ' below 0. To raise both above 8, set Max first: setting Min to 10 while Max
                ' is 8 throws.
                If value >= Me.minDropDownItemsValue Then
                    Me.maxDropDownItemsValue = value
                Else
                    Throw New ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_281"), SR.GetString("LE_ArgumentOutOfRangeException_283"))
                End If

                Me.NotifyPropChange(PropertyIds.MaxDropDownItems)
            End If
        End Set
    End Property

    Protected Function ShouldSerializeMaxDropDownItems() As Boolean
        Return Me.maxDropDownItemsValue <> 8
    End Function

    Public Sub ResetMaxDropDownItems()
        Me.maxDropDownItemsValue = 8
    End Sub

#End Region

#Region "MinDropDownItems"

    '''<summary>Sets or gets the minimum number of visible items in the drop down list</summary>
    '''<remarks><p class="body">This property allows the operator to set the minimum number of items to display at one time when the control is displaying the drop down list portion of the control, It defaults to 1, and is checked against the MaxDropDownItems property. Setting the value of this property to a negative value will result in an exception at run-time.</p></remarks>
    <LocalizedCategory("LC_Behavior"), LocalizedDescription("LD_UltraDropDownBase_P_MinDropDownItems")> _
    Public Property MinDropDownItems() As Integer
        Get
            Return Me.minDropDownItemsValue
        End Get

        Set(ByVal value As Integer)
            If Me.minDropDownItemsValue <> value Then
                ' 0 is accepted here, unlike MaxDropDownItems.
                If value < 0 Then
                    Throw New ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_284"), SR.GetString("LE_ArgumentOutOfRangeException_366"))
                End If

                If value <= Me.maxDropDownItemsValue Then
                    Me.minDropDownItemsValue = value
                Else
                    Throw New ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_284"), SR.GetString("LE_ArgumentOutOfRangeException_286"))
                End If

                Me.NotifyPropChange(PropertyIds.MinDropDownItems)
            End If
        End Set
    End Property

    Protected Function ShouldSerializeMinDropDownItems() As Boolean
        Return Me.minDropDownItemsValue <> 1
    End Function

    Public Sub ResetMinDropDownItems()
        Me.minDropDownItemsValue = 1
    End Sub

#End Region

#Region "ValueMember"

    '''<summary>This property is used to set the underlying data member that is exposed in the value list.</summary>
    '''<remarks><p class="body">Typically, the property will be set to a column in the DataSource. The value of the property will be stripped of delimiters.</p>
    '''<p class="body">If the value member is not set, the data source is bound to a number of different columns. For instance, if the value of the DataSource property was a DataSet, the ValueMember property could be set to a column in one of the tables in the DataSet.</p>
    '''<p class="code">[Visual Basic]<br>UltraCombo1.ValueMember = "Authors.au_lname"<br>UltraCombo1.DataSource = ds</p>
    '''<p class="code">[C#]<br>ultraCombo1.ValueMember = "Authors.au_lname";<br>ultraCombo1.DataSource = ds;</p>
    '''<p class="body">If there was also a Titles table and DisplayMember.Titles was set as the ValueMember, the Titles column value rather than the author's last name will be returned from the UltraCombo.Value variable.</p>
    '''<seealso cref="Value"></seealso></remarks>
    '''<seealso cref="DisplayMember"></seealso>
    <Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing"), LocalizedDescription("LD_UltraDropDownBase_P_ValueMember"), DefaultValue(CType(Nothing, String)), LocalizedCategory("LC_Data")> _
    Public Property ValueMember() As String
        Get
            Return Me.valueMemberValue
        End Get

        Set(ByVal value As String)
            Dim stripped As String = Me.StripMember(value)
            If Me.valueMemberValue <> stripped Then
                Me.valueMemberValue = stripped
                Me.NotifyPropChange(PropertyIds.ValueMember)
            End If
        End Set
    End Property

    Friend ReadOnly Property ValueMemberResolved() As String
        Get
            If Me.valueMemberValue Is Nothing OrElse Me.valueMemberValue.Length = 0 Then
                Return Me.displayMemberValue
            End If
            Return Me.valueMemberValue
        End Get
    End Property

    Protected Function ShouldSerializeValueMember() As Boolean
        Return Me.valueMemberValue <> String.Empty
    End Function
    Public Sub ResetValueMember()
        Me.valueMemberValue = String.Empty
    End Sub

#End Region

#End Region

#Region "Internal Properties"

#Region "IsMouseDown"

    Friend Property IsMouseDown() As Boolean
        Get
            Return Me.mouseDownValue
        End Get
        Set(ByVal value As Boolean)
            If Me.mouseDownValue <> value Then
                Me.mouseDownValue = value
            End If
        End Set
    End Property

#End Region

#Region "IncludeHorizontalScrollbar"

    Friend ReadOnly Property IncludeHorizontalScrollbar() As Boolean
        Get
            Return Me.includeHorizontalScrollbarValue
        End Get
    End Property

#End Region

#Region "IncludeVerticalScrollbar"

    Friend ReadOnly Property IncludeVerticalScrollbar() As Boolean
        Get
            Return Me.includeVerticalScrollbarValue
        End Get
    End Property

#End Region

#End Region

#Region "Public Properties"

#Region "IsDroppedDown"

    '''<summary>Returns whether the combo's drop-down window is currently displayed</summary>
    '''<seealso cref="DroppedDown"></seealso>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public ReadOnly Property IsDroppedDown() As Boolean
        Get
            ' The query is keyed by the owner's control. With no owner, it asks about Nothing.
            Return DropDownManager.IsDroppedDown(If(Not ownerValue Is Nothing, ownerValue.Control, Nothing))
        End Get
    End Property

#End Region

#Region "SelectedRow"

    '''<summary>Sets or gets the selected row.</summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Property SelectedRow() As UltraGridRow
        Get
            Return Me.selectedRowValue
        End Get
        Set(ByVal Value As UltraGridRow)
            ' Assigning the current row returns without raising any event.
            If Me.selectedRowValue Is Value Then
                Return
            End If

            Me.inSelectedRow = True

            Try
                ' A row that is not in Me.Rows is rejected before any state changes.
                Dim index As Integer = If(Not Value Is Nothing, Me.Rows.IndexOf(Value), -1)

                If Not Value Is Nothing AndAlso index < 0 Then
                    Throw New ArgumentException(SR.GetString("LE_ArgumentException_287"), SR.GetString("LE_ArgumentException_367"))
                End If

                ' unselect the selected row
                If Not Me.selectedRowValue Is Nothing Then
                    Me.selectedRowValue.Selected = False
                End If

                Me.selectedRowValue = Value

                ' ActiveRow follows the selection, including being cleared.
                Me.ActiveRow = Value

                ' select the new row
                If Not Me.selectedRowValue Is Nothing Then
                    Me.selectedRowValue.Selected = True
                End If

                If Not Me.inSelectedItemIndex Then
                    ' This keeps the index side in step. A non-null row is scrolled into view
                    ' and the owner gets OnSelectedItemChanged through this call, because the
                    ' index setter skips setting SelectedRow again while inSelectedRow is set.
                    DirectCast(Me, IValueList).SelectedItemIndex = index
                End If

                Dim e As RowSelectedEventArgs = New RowSelectedEventArgs(Me, Me.selectedRowValue)

                ' RowSelected is raised also when the selection is cleared.
                Me.FireRowSelected(e)
            Finally
                Me.inSelectedRow = False
            End Try
        End Set
    End Property
    ''' <summary>
    ''' This flag is shared with the SelectedItemIndex setter.
    ''' </summary>
    Friend inSelectedRow As Boolean = False

#End Region

#End Region

#End Region 'Properties

#Region "Private/Internal Methods"

#Region "CalculateDropDownSize"
    ''' <summary>
    ''' Works out the popup size in screen pixels. As a side effect it sets
    ''' includeVerticalScrollbarValue and includeHorizontalScrollbarValue, which
    ''' IncludeVerticalScrollbar and IncludeHorizontalScrollbar then report. The height depends
    ''' on SelectedItemIndex, so DropDown selects the current item before calling this.
    ''' </summary>
    Private Function CalculateDropDownSize(ByVal editAreaInScreenCoords As Rectangle) As Size

        ' sync up the column scroll regions
        '
        Me.DisplayLayout.ColScrollRegions.DirtyMetrics()
        ' Re-initializing the column scroll region metrics first makes Header.OverallExtent
        ' below reflect the current column widths.
        Me.DisplayLayout.ColScrollRegions.InitializeMetrics()

        ' calculate the bounding rectangle for the screen
        '
        Dim boundingRect As Rectangle = UIElement.GetDeskTopWorkArea(editAreaInScreenCoords)

        ' the max available height is the larger of the space below and above the edit area
        '
        Dim maxAvailableHeight As Integer = System.Math.Max(boundingRect.Bottom - editAreaInScreenCoords.Bottom, editAreaInScreenCoords.Top - boundingRect.Top)

        '// Initialize the output param.
        Dim dropDownSize As Size = New Size(0, 0)

        ' Both flags are reset on every call, so an earlier sizing never carries over. The
        ' Scrollbars setting forces them here, and Automatic turns them on below only when the
        ' content needs them.
        Me.includeVerticalScrollbarValue = False
        Me.includeHorizontalScrollbarValue = False

        Select Case Me.DisplayLayout.Scrollbars
            Case Scrollbars.Vertical, Scrollbars.Both
                Me.includeVerticalScrollbarValue = True
        End Select

        Select Case Me.DisplayLayout.Scrollbars
            Case Scrollbars.Horizontal, Scrollbars.Both
                Me.includeHorizontalScrollbarValue = True
        End Select

        '// Figure out the total height
        '// 
        Dim numItemsInDropDown As Integer = DirectCast(Me, IValueList).ItemCount

        ' limit numItemsInDropDown to MaxDropDownItems
        numItemsInDropDown = System.Math.Min(numItemsInDropDown, Me.MaxDropDownItems)
        ' Min is applied after Max, and the property setters keep Min at or below Max, so the
        ' result lies between them. Example: 20 items with Max 8 give 8. 0 items with Min 1
        ' give 1, so an empty list still gets one row of height.
        numItemsInDropDown = System.Math.Max(numItemsInDropDown, Me.MinDropDownItems)

        If DirectCast(Me, IValueList).ItemCount > numItemsInDropDown AndAlso Me.DisplayLayout.Scrollbars = Scrollbars.Automatic Then
            Me.includeVerticalScrollbarValue = True
        End If

        '// Figure out the total width
        '// 
        Dim totalWidth As Integer = Me.DisplayLayout.Bands(0).Header.OverallExtent

        If Me.includeVerticalScrollbarValue Then
            ' The scrollbar width is counted before DropDownWidth is applied, so an automatic
            ' width leaves room for it.
            totalWidth += SystemInformation.VerticalScrollBarWidth
        End If

        ' Add borders.
        '
        totalWidth += (2 * Me.DisplayLayout.GetBorderThickness(Me.DisplayLayout.BorderStyleResolved))

        ' A positive DropDownWidth is used as is, 0 means the control's width, and any
        ' negative value (the default is -1) means the content width.
        If Me.DropDownWidth > 0 Then
            dropDownSize.Width = Me.DropDownWidth
        ElseIf Me.DropDownWidth = 0 Then
            dropDownSize.Width = Me.Width
        Else
            dropDownSize.Width = totalWidth

            ' if we are <= 4, just use the width of the control
            '
            If totalWidth <= 4 AndAlso TypeOf Me Is UltraCombo Then
                dropDownSize.Width = Me.Width
            End If
        End If

        ' The width never exceeds the work area width, even when DropDownWidth is set
        ' explicitly.
        If dropDownSize.Width > boundingRect.Width Then
            dropDownSize.Width = boundingRect.Width
        End If

        ' In Automatic mode the horizontal scrollbar appears only when the clamped width is
        ' less than the content width.
        If Me.DisplayLayout.Scrollbars = Scrollbars.Automatic AndAlso dropDownSize.Width < totalWidth Then
            Me.includeHorizontalScrollbarValue = True
        End If

        Dim totalHeight As Integer = 0
        ' This stays True unless the first counted row has spacing before it. It is passed
        ' inverted to GetTotalHeaderHeight.
        Dim gotColumnsOutlook As Boolean = True
        Dim borderStyle As UIElementBorderStyle = Me.DisplayLayout.Bands(0).BorderStyleRowResolved
        Dim borderThickness As Integer = Me.DisplayLayout.GetBorderThickness(borderStyle)

        Dim numRowsCovered As Integer = 0
        Dim sampleRowVisible As UltraGridRow = Nothing

        ' first determine the first row to display
        '
        Dim firstVisibleRowIndex As Integer = DirectCast(Me, IValueList).SelectedItemIndex

        ' 8/21/08 BR35133
        ' 
        If firstVisibleRowIndex < 0 Then
            ' A missing or stale selected index is clamped into the list. Example: -1 becomes
            ' 0, and with 5 rows an index of 9 becomes 4.
            firstVisibleRowIndex = 0
        ElseIf firstVisibleRowIndex >= Me.Rows.Count Then
            firstVisibleRowIndex = Math.Max(0, Me.Rows.Count - 1)
        End If

        ' If fewer than numItemsInDropDown visible rows remain from the selected row, the
        ' start backs up so the popup is full. Example: 10 visible rows, 8 items, and the
        ' selected row at visible index 5 leaves 5 rows, so the start moves to visible index
        ' 2.
        If firstVisibleRowIndex >= 0 AndAlso firstVisibleRowIndex < Me.Rows.Count AndAlso Me.Rows.VisibleRowCount - Me.Rows(firstVisibleRowIndex).VisibleIndex < numItemsInDropDown Then
            Dim row As UltraGridRow = Me.Rows.GetRowAtVisibleIndex(Math.Max(0, Me.Rows.VisibleRowCount - numItemsInDropDown))
            ' If no row exists at that visible index, the start falls back to the raw index
            ' Count minus numItemsInDropDown.
            firstVisibleRowIndex = If(row IsNot Nothing, row.Index, Me.Rows.Count - numItemsInDropDown)
        End If

        ' This walks raw indexes, skips hidden rows, and stops after numItemsInDropDown shown
        ' rows. The height therefore matches the rows actually displayed from the start row.
        For i As Integer = firstVisibleRowIndex To Me.Rows.Count - 1
            If numRowsCovered >= numItemsInDropDown Then
                Exit For
            End If

            Dim row As UltraGridRow = Me.Rows(i)
            If row.HiddenResolved = True Then
                Continue For
            End If

            totalHeight += row.TotalHeight

            If sampleRowVisible IsNot Nothing Then
                ' Touching rows share one border line when no spacing separates them and the
                ' style can merge. One thickness is removed per shared edge, so three touching
                ' rows lose two thicknesses.
                If sampleRowVisible.RowSpacingAfterResolved <= 0 AndAlso row.RowSpacingBeforeResolved <= 0 AndAlso Me.DisplayLayout.CanMergeAdjacentBorders(borderStyle) Then
                    totalHeight -= borderThickness
                End If
            Else
                If row.RowSpacingBeforeResolved > 0 Then
                    gotColumnsOutlook = False
                End If
            End If
            sampleRowVisible = row

            ' update the numRowsCovered variable
            '
            numRowsCovered += 1
        Next

        ' if we don't have any rows then use the band's row height
        ' together with the number of items in the drop down to calulate 
        ' the height, accounting for the row borders
        '
        If totalHeight <= 0 Then
            ' This is the fallback when no row was counted, either because the list is empty
            ' or every row is hidden. With merged borders, n rows need n + 1 border lines,
            ' otherwise 2n. Example: 8 rows with thickness 1 add 9 or 16 pixels to 8 times the
            ' row height.
            totalHeight = numItemsInDropDown * Me.DisplayLayout.Bands(0).RowHeightResolved

            If Me.DisplayLayout.CanMergeAdjacentBorders(borderStyle) AndAlso Me.DisplayLayout.Bands(0).RowSpacingBeforeDefault < 1 AndAlso Me.DisplayLayout.Bands(0).RowSpacingAfterDefault < 1 Then
                ' Each row adds a bottom border.
                '
                totalHeight += borderThickness * (1 + numItemsInDropDown)
            Else
                ' Each row adds a top and bottom border.
                '
                totalHeight += 2 * borderThickness * numItemsInDropDown
            End If
        End If


        ' now account for the size of the column header area
        '
        If Not Me.DisplayLayout.Bands(0).Columns Is Nothing AndAlso Me.DisplayLayout.Bands(0).Columns.Count > 0 Then
            totalHeight += Me.DisplayLayout.Bands(0).GetTotalHeaderHeight(Not gotColumnsOutlook)
        End If

        dropDownSize.Height = totalHeight

        ' Add borders.
        '
        dropDownSize.Height += (2 * Me.DisplayLayout.GetBorderThickness(Me.DisplayLayout.BorderStyleResolved))

        ' Include height of scrollbar in calculation.
        '
        If Me.includeHorizontalScrollbarValue Then
            dropDownSize.Height += SystemInformation.HorizontalScrollBarHeight
        End If

        ' make sure that the height does not exceed the max available height
        '
        If dropDownSize.Height > maxAvailableHeight Then
            ' maxAvailableHeight is the larger of the gaps below and above the edit area
            ' within the work area. Example: a work area from 0 to 1000 and an edit area from
            ' 880 to 900 give 100 below and 880 above, so the limit is 880.
            dropDownSize.Height = maxAvailableHeight

            ' if the scrollbars property is Automatic and we did not
            ' include the vertical scrollbar, check to see if we need
            ' to increase the size of the drop down and use that scrollbar
            '
            If Me.DisplayLayout.Scrollbars = Scrollbars.Automatic AndAlso Not Me.includeVerticalScrollbarValue Then
                ' A clamped height means some rows are cut off. In Automatic mode the vertical
                ' scrollbar is added and the width grows to keep the column area. If that
                ' passes the work area, the width is clamped and the horizontal scrollbar is
                ' turned on instead.
                dropDownSize.Width += SystemInformation.VerticalScrollBarWidth
                Me.includeVerticalScrollbarValue = True
                If dropDownSize.Width > boundingRect.Width Then
                    dropDownSize.Width = boundingRect.Width
                    Me.includeHorizontalScrollbarValue = True
                End If
            End If
        End If

        Return dropDownSize
    End Function
#End Region

#Region "StripMember"
    ''' <summary>
    ''' Keeps the segment after the last dot: "Authors.au_lname" becomes "au_lname". Text
    ''' without a dot is returned unchanged. Nothing clears the member to String.Empty, as
    ''' the Reset methods do.
    ''' </summary>
    Private Function StripMember(ByVal text As String) As String
        If text Is Nothing Then Return String.Empty
        Dim textCopy As String = text
        Dim textArray As String() = textCopy.Split(New Char() {"."c})

        Dim nameIndex As Integer = textArray.Length - 1

        Return (textArray(nameIndex))
    End Function 'StripMember
#End Region

#Region "DoesDataValueMatch"

    Private Function DoesDataValueMatch(ByVal dataValue1 As Object, ByVal dataValue2 As Object) As Boolean
        ' This covers two Nothing values and two DBNull.Value references.
        If dataValue1 Is dataValue2 Then
            Return True
        End If

        ' Otherwise Nothing or DBNull on either side never matches.
        If dataValue1 Is Nothing OrElse dataValue2 Is Nothing Then
            Return False
        ElseIf TypeOf dataValue1 Is System.DBNull OrElse TypeOf dataValue2 Is System.DBNull Then
            Return False
        End If

        If dataValue1.GetType() Is dataValue2.GetType() Then
            Return dataValue1.Equals(dataValue2)
        End If

        ' Values of different types are compared by their ToString text, ordinally and
        ' case-sensitively. Example: Integer 5 matches String "5", but "a" does not match "A".
        Return (dataValue1.ToString().Equals(dataValue2.ToString()))
    End Function

#End Region

    ''' <summary>
    ''' Drag scrolling goes on only while the left button is held, and other buttons may also be
    ''' down. mouseLoc is overwritten with the cursor position in ControlForGridDisplay client
    ''' coordinates.
    ''' </summary>
    Private Function ContinueScrolling(ByRef mouseLoc As Point) As Boolean
        Dim leftButton As MouseButtons = MouseButtons.Left

        If (System.Windows.Forms.Control.MouseButtons And leftButton) <> leftButton Then
            Return False
        End If

        mouseLoc = Me.ControlForGridDisplay.PointToClient(System.Windows.Forms.Cursor.Position)

        Return True
    End Function

    ''' <summary>
    ''' Indicates if the read-only state is active.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">Returns false by default. Deriving classes may override this to prevent the selection from being changed.</p>
    ''' </remarks>
    Protected Overridable ReadOnly Property IsReadOnly() As Boolean
        Get
            ' Only the keyboard moves and ActivateItem check this. Selection through
            ' SelectedRow, SelectedItemIndex or DropDown is not blocked.
            Return False
        End Get
    End Property

#End Region ' Private/Internal Methods



End Class 'UltraDropDownBase

#End Region ' UltraDropDownBase base class
