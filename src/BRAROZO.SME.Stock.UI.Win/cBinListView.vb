' Shows the bins in a cBinList as a single-column details list. Each row shows a bin's Description
' and carries the cBin in its Tag. Rows and list entries are kept at matching positions, because
' both setting ItemList and AddItem append in the same order, and RemoveItem depends on that.
Option Strict Off
Option Explicit On 

Public Class cBinListView
	Inherits ListView
    Private objList As cBinList = New cBinList
	Private connectString As String = ""

    Public Sub InitialiseView()
        ' Call this once before use; calling it again adds another "Bin Name" column.
        Initialise()
    End Sub

    Public Property ItemList() As cBinList
        Get
            Return objList
        End Get
        Set(ByVal Value As cBinList)
            objList = Value
            PopulateList()
        End Set
    End Property

    Public Property ConnectionBroker() As String
        Get
            Return connectString
        End Get
        Set(ByVal Value As String)
            connectString = Value
        End Set
    End Property

    Public Overloads Property SelectedBin() As cBin
        Get
            ' At least one row must be selected, or indexing SelectedItems throws.
            Return CType(SelectedItems.Item(0).Tag, cBin)
        End Get
        Set(ByVal Value As cBin)

        End Set
    End Property

    Private Sub Initialise()

        Dim myHeader As New ColumnHeader

        View = View.Details
        FullRowSelect = True

        myHeader.Text = "Bin Name"

        Columns.Add(myHeader)

    End Sub

    Private Sub PopulateList()
        Dim i As Integer
        Dim currentItem As New ListViewItem

        Items.Clear()

        For i = 0 To ItemList.Count - 1
            currentItem.Text = CType(ItemList.Item(i), cBin).Description
            currentItem.Tag = ItemList.Item(i)
            Items.Add(currentItem)
            ' A new ListViewItem is needed for each bin, because adding the same instance to a
            ' ListView twice throws.
            currentItem = New ListViewItem
        Next i
    End Sub

    Public Sub AddItem(ByVal newItem As cBin)
        Dim listItem As New ListViewItem

        listItem.Text = newItem.Description
        listItem.Tag = newItem
        Items.Add(listItem)

        ItemList.Add(newItem)
    End Sub

    Public Sub RemoveItem(ByVal index As Integer)
        ' The index must be valid for both collections; it picks the row, and the bin is then
        ' removed from ItemList by reference.
        Dim listItem As cBin = CType(ItemList.Item(index), cBin)
        Dim currentListItem As ListViewItem = Items.Item(index)

        ItemList.Remove(listItem)
        Items.Remove(currentListItem)
    End Sub
End Class
