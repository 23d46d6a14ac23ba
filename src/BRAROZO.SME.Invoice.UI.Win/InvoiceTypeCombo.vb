' Wraps an Infragistics combo that lets the user pick an invoice type from a fixed list of
' description strings. RefreshInvoiceTypes rebuilds the list on Load, where the list is bound as
' the combo's data source, and again whenever manualInvoice, InvoicePosted or Recurring changes.
' Column filters then hide the entries the current mode does not allow. Selecting a row stores its
' index and raises an event on a shared Events instance. Validation reverts text that matches no
' entry to the first row.
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports BRAROZO.SME.UI.Win.Utilities
Imports BRAROZO.SME.UI.Win
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB

Public Class InvoiceTypeCombo
    Friend Const KEY_INVTYPE = "INVOICE TYPE"

    ''' <summary>
    ''' Shared by every instance, so each combo's selection fires on the same Events object, which
    ''' the shared constructor creates once.
    ''' </summary>
    Public Shared WithEvents m_Events As Global.BRAROZO.SME.Financials.Win.Events.Events

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Shared Sub New()
        m_Events = New Global.BRAROZO.SME.Financials.Win.Events.Events
    End Sub

    ''' <summary>
    ''' Holds the descriptions bound to cmbInvType. It is cleared and refilled in place, so the
    ''' binding keeps pointing at the same list.
    ''' </summary>
    Dim invType As New ArrayList

    Private rowIndex As Integer
    Private manualInv As Boolean
    Private m_InvoicePosted As Boolean

    ''' <summary>
    ''' cmbInvType_RowSelected also writes 0 when no row is selected, so "no selection" reads the
    ''' same as the Standard row.
    ''' </summary>
    Property selectedRowIndex() As Integer
        Get
            Return rowIndex
        End Get
        Set(ByVal Value As Integer)
            rowIndex = Value
        End Set
    End Property

    ' this property is used to indicate whether the creation ofinvoice types will 
    ' the manual invoice or whether they are to be generated from predefined 
    ' sources
    Property manualInvoice() As Boolean
        Get
            Return manualInv
        End Get
        Set(ByVal Value As Boolean)
            manualInv = Value
            RefreshInvoiceTypes()
        End Set
    End Property

    ' this property will indicate whether the ledger invoice has been posted
    ' if this has been changed ,modification of the invoice is not allowed
    Property InvoicePosted() As Boolean
        Get
            Return m_InvoicePosted
        End Get
        Set(ByVal Value As Boolean)
            m_InvoicePosted = Value
            RefreshInvoiceTypes()
        End Set
    End Property

    ' this property is used to determine whether an invoice type is 
    ' recurring
    Private m_Recurring As Boolean
    Property Recurring() As Boolean
        Get
            Return m_Recurring
        End Get
        Set(ByVal Value As Boolean)
            m_Recurring = Value
            RefreshInvoiceTypes()
        End Set
    End Property

    ' constant strings used to populate the invoice type combobox
    Const invTypeDesc_Standard = "Standard"
    Const invTypeDesc_CreditNote = "Credit Note"
    Const invTypeDesc_OnGoing = "On-Going"
    Const invTypeDesc_Recurring = "Recurring"
    Const invTypeDesc_Quote = "Quote"

    Private Sub InvoiceTypeCombo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        RefreshInvoiceTypes()

        cmbInvType.DataSource = invType
        cmbInvType.DisplayLayout.Bands(0).ColHeadersVisible = False

        cmbInvType.Appearance.BackColor = System.Drawing.SystemColors.Window

    End Sub

    Private Sub RowFilters()

        Dim cfc As ColumnFiltersCollection = cmbInvType.DisplayLayout.Bands(0).ColumnFilters

        cfc.ClearAllFilters()
        If Not m_Recurring Then
            ' In recurring mode Credit Note is hidden instead of Recurring. On-Going and Quote are
            ' hidden in both modes. For example, with Recurring set the five entries filter down
            ' to Standard and Recurring. With only InvoicePosted set, they filter down to Standard
            ' and Credit Note.
            cfc(0).FilterConditions.Add(FilterComparisionOperator.NotEquals, invTypeDesc_Recurring)
        Else
            cfc(0).FilterConditions.Add(FilterComparisionOperator.NotEquals, invTypeDesc_CreditNote)
        End If
        cfc(0).FilterConditions.Add(FilterComparisionOperator.NotEquals, invTypeDesc_OnGoing)
        cfc(0).FilterConditions.Add(FilterComparisionOperator.NotEquals, invTypeDesc_Quote)

        cmbInvType.DisplayLayout.RefreshFilters()
    End Sub

    Private Sub RefreshInvoiceTypes()
        invType.Clear()
        invType.Add(invTypeDesc_Standard)
        invType.Add(invTypeDesc_CreditNote)

        ' Manual invoices get only Standard and Credit Note, and this path neither applies nor
        ' clears any filters. Inside the branch manualInv is False, so filtering depends only on
        ' InvoicePosted or Recurring.
        If Not manualInv Then
            invType.Add(invTypeDesc_OnGoing)
            invType.Add(invTypeDesc_Recurring)
            invType.Add(invTypeDesc_Quote)

            ' Reloads before filtering so the filters act on the rows of the rebuilt list.
            cmbInvType.Rows.Refresh(RefreshRow.ReloadData)
            If manualInv Or InvoicePosted Or Recurring Then
                RowFilters()
            Else
                cmbInvType.DisplayLayout.Bands(0).ColumnFilters.ClearAllFilters()
                cmbInvType.DisplayLayout.RefreshFilters()
            End If

        End If
        ' Reloads again so the manual path, which skips the inner block, also shows its shorter
        ' list.
        cmbInvType.Rows.Refresh(RefreshRow.ReloadData)

    End Sub

    Private Sub cmbInvType_RowSelected(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowSelectedEventArgs) Handles cmbInvType.RowSelected
        ' e.Row is Nothing when the selection is cleared.
        If e.Row Is Nothing Then
            rowIndex = 0
        Else
            rowIndex = e.Row.Index
        End If
        m_Events.FireInvoiceTypeSelectedEvent()
    End Sub

    Private Sub cmbInvType_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmbInvType.Validating
        Dim typedText As String = cmbInvType.Text.Trim
        Dim exists As Boolean = False

        ' Each entry is compared exactly after trimming, so a case difference such as "quote" is
        ' rejected. Entries hidden by a filter still count as valid, because invType holds every
        ' entry added.
        For Each s As String In invType
            If s.Trim = typedText Then
                exists = True
            End If
        Next
        If Not exists Then
            ' Row 0 is always Standard because it is added first, which matches the message below.
            cmbInvType.Value = cmbInvType.Rows(0).Cells(0).Value
            MsgBox("The Invoice type given is not valid, and the invoice type has been reverted to standard", , "Invalid Invoice Type")
        End If
    End Sub

    Private Sub cmbInvType_BeforeDropDown(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmbInvType.BeforeDropDown
        ' Widens the column to fit the visible rows each time the list opens, so the longest
        ' remaining description is not cut off.
        cmbInvType.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns(0).PerformAutoResize(Infragistics.Win.UltraWinGrid.PerformAutoSizeType.VisibleRows)
    End Sub

    Private Sub cmbInvType_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles cmbInvType.InitializeLayout
        cmbInvType.DropDownWidth = -1
    End Sub
End Class
