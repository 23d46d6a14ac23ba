Option Strict Off
Option Explicit On 

''' <summary>
''' List view of stock items: one row an item, its code and description in the columns and the
''' cStock in the row's Tag.
''' </summary>
Public Class cStockListView
	Inherits ListView
    Private objList As cStockList = New cStockList
	Private connectString As String = ""

    ''' <summary>
    ''' The columns are made here, so callers can size Columns(0) and Columns(1) as soon as
    ''' ItemList is set.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        View = View.Details
        FullRowSelect = True
        Columns.Add("Code")
        Columns.Add("Description")
    End Sub

    ''' <summary>
    ''' Setting the list replaces every row shown.
    ''' </summary>
    Public Property ItemList() As cStockList
        Get
            Return objList
        End Get
        Set(ByVal Value As cStockList)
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

    Private Sub PopulateList()
        Dim i As Integer
        Dim currentItem As ListViewItem

        Items.Clear()

        For i = 0 To ItemList.Count - 1
            currentItem = New ListViewItem(CType(ItemList.Item(i), cStock).Code)
            currentItem.SubItems.Add(CType(ItemList.Item(i), cStock).Description)
            currentItem.Tag = ItemList.Item(i)
            Items.Add(currentItem)
        Next i
    End Sub
End Class
