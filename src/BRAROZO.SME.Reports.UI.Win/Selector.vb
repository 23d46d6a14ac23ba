' Lets the user pick stock categories from a checked list view, with a select-all checkbox that
' stays in step with the item checks. Setting nSelectorType builds the list. For categories, the
' list is filled through connString, so connString has to be set before nSelectorType. The
' select-all handler and the ItemCheck handler trigger each other through check changes. The
' ListItemDeselected flag and the detaching of ItemCheck stop either handler from undoing the
' other's work.
Imports CrystalDecisions.CrystalReports.Engine
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Codes.UI.Win

Public Class Selector


#Region " Local Variables "
    Private oReport As ReportDocument
    Private selectorType As Integer  '   Customers, Suppliers, Nominals, Categories or Bins
    Private stockCatList As New cStockCatList
    Private connectionString As String
    ''' <summary>
    ''' Set by the ItemCheck handler just before it clears the select-all box, so the CheckedChanged
    ''' that follows returns without unchecking every item.
    ''' </summary>
    Private ListItemDeselected As Boolean
#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " Subs and Functions "

    Public Property report() As ReportDocument
        Get
            Return oReport
        End Get
        Set(ByVal Value As ReportDocument)
            oReport = Value
        End Set
    End Property

    Public Property nSelectorType() As Integer
        Get
            Return selectorType
        End Get
        Set(ByVal Value As Integer)
            selectorType = Value
            ' Assigning the type rebuilds the list at once, using whatever connection string is
            ' set at that moment.
            LoadListView()
        End Set
    End Property

    Public Property connString() As String
        Get
            Return connectionString
        End Get
        Set(ByVal Value As String)
            connectionString = Value
        End Set
    End Property

    Private Sub LoadListView()
        Select Case selectorType
            Case eSelectorType.Categories
                '   Open SQL Connection
                '   Set ListBoxItemStrings to StockCategories
                stockCatList.Populate(connectionString)
                ' A new list view is bound to the populated category list and docked into
                ' pnlListView, with column 0 given 75 pixels and column 1 given 190.
                stockCatListView = New cStockCatListView
                stockCatListView.ItemList = stockCatList
                Me.pnlListView.Controls.Add(stockCatListView)
                With stockCatListView
                    .Columns.Item(0).Width = 75
                    .Columns.Item(1).Width = 190
                    .Dock = DockStyle.Fill
                    .MultiSelect = True
                    .CheckBoxes = True
                    .FullRowSelect = True
                    .TabIndex = 0
                End With
                stockCatListView.PopulateList()
            Case Else
        End Select
    End Sub

    Private Sub chkSelectAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        If ListItemDeselected Then
            ListItemDeselected = False
            Exit Sub
        End If
        If Not (stockCatListView Is Nothing) Then
            ' ItemCheck is detached while the items are set, so these programmatic changes don't
            ' make the item handler clear the select-all box partway through the loop.
            RemoveHandler stockCatListView.ItemCheck, AddressOf Me.stockCatListView_ItemCheck
            For Each listItem As ListViewItem In stockCatListView.Items
                listItem.Checked = chkSelectAll.Checked
            Next
            AddHandler stockCatListView.ItemCheck, AddressOf Me.stockCatListView_ItemCheck
        ElseIf Not (nomCodesListView Is Nothing) Then

        End If
    End Sub

    Private Sub stockCatListView_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles stockCatListView.ItemCheck
        ' CurrentValue is the state before the change, so this runs when a checked item is being
        ' unchecked while select-all is on.
        If e.CurrentValue = CheckState.Checked And chkSelectAll.Checked Then
            ListItemDeselected = True
            chkSelectAll.Checked = False
        End If
    End Sub

    Private Sub searchListView(ByVal lvwSearch As ListView, ByVal searchText As String)

    End Sub

#End Region

#Region " Enums "

    Public Enum eSelectorType
        Customers
        Suppliers
        Nominals
        Categories
        Bins
    End Enum

#End Region

End Class
