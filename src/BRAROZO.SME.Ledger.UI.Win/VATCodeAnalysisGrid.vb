' Shows the VAT transactions for one VAT code in a read-only grid. The caller sets VATTrans and
' VATCode before the control loads. On Load, FilterGrid copies each matching transaction into a
' DataTable built from the column fields, the resulting DataSet is bound to the grid, and
' setupGridColumns then sizes, captions, orders and locks the columns. Resizing re-runs the column
' setup so widths follow the parent, and OnLoad applies the shared grid style once the Load
' handler has finished.
Imports BRAROZO.SME.Ledger
Imports System.Data
Imports Infragistics.Win.UltraWinGrid
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB

Partial Public Class VATCodeAnalysisGrid

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Both fields are read only when the control loads, so changing them afterwards does not
    ''' refilter the grid.
    ''' </summary>
    Dim pVATCode As String
    Dim pVATTrans As cVatList

    'VAT code for this instance of analysis grid
    Public Property VATCode() As String
        Get
            Return pVATCode
        End Get
        Set(ByVal Value As String)
            pVATCode = Value
        End Set
    End Property

    'list of vat transactions passed int from the vat transactions screen
    Public Property VATTrans() As cVatList
        Get
            Return pVATTrans
        End Get
        Set(ByVal Value As cVatList)
            pVATTrans = Value
        End Set
    End Property

    ''' <summary>
    ''' Column widths are fractions of the parent's width less 40 pixels: with a 1040-pixel parent
    ''' iWidth is 1000, so eight columns get 100 each and Reference gets 150, filling 950 of the
    ''' 1000. With no parent the grid is not resized and iWidth stays 0, so every width becomes 0.
    ''' </summary>
    Private Sub setupGridColumns()

        Dim iWidth As Integer
        Dim iColIndex As Integer
        Dim iColCount As Integer

        If Not (Me.Parent Is Nothing) Then
            iWidth = Me.Parent.Width - 40
            grdVATTrans.Width = iWidth
            ' The grid's height leaves 80 pixels of the parent's height free.
            grdVATTrans.Height = Me.Parent.Height - 80
        End If

        ' this is just incase
        If iWidth < 0 Then
            iWidth = 0
        End If
        ' Band 0 is the single table bound in the Load handler; row deletion is turned off and
        ' each listed column is set to NoEdit, so the grid is view-only.
        With grdVATTrans.DisplayLayout.Bands(0)
            .Layout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
            iColCount = .Columns.Count
            For iColIndex = 0 To iColCount - 1

                ' Keys are upper-cased before matching, and VisiblePosition orders Date through
                ' Reference as 1 to 9 whatever order the table holds them in; any column not
                ' listed here is hidden.
                Select Case UCase(.Columns(iColIndex).Key)
                    Case "TRANSDATE"
                        .Columns(iColIndex).Width = iWidth * 0.1
                        .Columns(iColIndex).Header.Caption = "Date"
                        .Columns(iColIndex).Header.VisiblePosition = 1
                        .Columns(iColIndex).CellActivation = Activation.NoEdit
                        .Columns(iColIndex).Format = "dd/MM/yyyy"

                    Case "INVVAT"
                        .Columns(iColIndex).Width = iWidth * 0.1
                        .Columns(iColIndex).Header.Caption = "VAT"
                        .Columns(iColIndex).Header.VisiblePosition = 2
                        .Columns(iColIndex).CellActivation = Activation.NoEdit
                        .Columns(iColIndex).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                        ' The #0.00 format here and the date format above rely on FilterGrid
                        ' typing these columns as Double and DateTime.
                        .Columns(iColIndex).Format = "#0.00"

                    Case "INVNET"
                        .Columns(iColIndex).Width = iWidth * 0.1
                        .Columns(iColIndex).Header.Caption = "Net"
                        .Columns(iColIndex).Header.VisiblePosition = 3
                        .Columns(iColIndex).CellActivation = Activation.NoEdit
                        .Columns(iColIndex).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                        .Columns(iColIndex).Format = "#0.00"

                    Case "VATPAID"
                        .Columns(iColIndex).Width = iWidth * 0.1
                        .Columns(iColIndex).Header.Caption = "VAT Paid"
                        .Columns(iColIndex).Header.VisiblePosition = 4
                        .Columns(iColIndex).CellActivation = Activation.NoEdit
                        .Columns(iColIndex).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                        .Columns(iColIndex).Format = "#0.00"

                    Case "NETPAID"
                        .Columns(iColIndex).Width = iWidth * 0.1
                        .Columns(iColIndex).Header.Caption = "Net Paid"
                        .Columns(iColIndex).Header.VisiblePosition = 5
                        .Columns(iColIndex).CellActivation = Activation.NoEdit
                        .Columns(iColIndex).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                        .Columns(iColIndex).Format = "#0.00"

                    Case "VATLEDGER"
                        .Columns(iColIndex).Header.VisiblePosition = 6
                        .Columns(iColIndex).Header.Caption = "VAT Ledger"
                        .Columns(iColIndex).Width = iWidth * 0.1
                        .Columns(iColIndex).CellActivation = Activation.NoEdit

                    Case "BATCHREF"
                        .Columns(iColIndex).Header.VisiblePosition = 7
                        .Columns(iColIndex).Header.Caption = "Batch"
                        .Columns(iColIndex).Width = iWidth * 0.1
                        .Columns(iColIndex).CellActivation = Activation.NoEdit

                    Case "TRANSSOURCE"
                        .Columns(iColIndex).Header.VisiblePosition = 8
                        .Columns(iColIndex).Header.Caption = "Source"
                        .Columns(iColIndex).Width = iWidth * 0.1
                        .Columns(iColIndex).CellActivation = Activation.NoEdit

                    Case "REFERENCE"
                        .Columns(iColIndex).Header.VisiblePosition = 9
                        .Columns(iColIndex).Header.Caption = "Reference"
                        .Columns(iColIndex).Width = iWidth * 0.15
                        .Columns(iColIndex).CellActivation = Activation.NoEdit

                    Case Else
                        .Columns(iColIndex).Hidden = True
                End Select
            Next iColIndex
        End With

    End Sub

    ''' <summary>
    ''' Backing table for the grid. The column objects are fields that FilterGrid adds to pTable, so
    ''' FilterGrid may run only once per instance; adding a column that already belongs to a table
    ''' makes DataTable throw.
    ''' </summary>
    Dim pFilterVATTrans As New DataSet
    Dim pTable As New DataTable
    Dim pTransDateColumn As New DataColumn("TRANSDATE")
    Dim pInvVATColumn As New DataColumn("INVVAT")
    Dim pInvNetColumn As New DataColumn("INVNET")
    Dim pVATPaidColumn As New DataColumn("VATPAID")
    Dim pNetPaidColumn As New DataColumn("NETPAID")
    Dim pReferenceColumn As New DataColumn("REFERENCE")
    Dim pBatchRefColumn As New DataColumn("BATCHREF")
    Dim pTransSourceColumn As New DataColumn("TRANSSOURCE")
    Dim pVATLedgerColumn As New DataColumn("VATLEDGER")

    ''' <summary>
    ''' Order matters: the table must be filled and bound before setupGridColumns, because the
    ''' column keys it matches only exist in band 0 once the DataSet is the data source.
    ''' </summary>
    Private Sub APIntegration_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        grdVATTrans.Text = ""

        FilterGrid()

        grdVATTrans.DataSource = pFilterVATTrans
        ' set the grid maximums
        setupGridColumns()

    End Sub

    ''' <summary>
    ''' Builds the table schema, then adds one row per transaction whose VAT code's Code equals
    ''' VATCode. When VATTrans is Nothing the table is still added, just empty, so the grid binds to
    ''' the columns with no rows.
    ''' </summary>
    Private Sub FilterGrid()
        Dim aVATTrans As cVatTrans
        Dim aRow As DataRow

        ' Amount and date columns get real types so the grid's number and date formats apply; the
        ' remaining columns keep DataColumn's default String type.
        pInvNetColumn.DataType = GetType(System.Double)
        pInvVATColumn.DataType = GetType(System.Double)
        pVATPaidColumn.DataType = GetType(System.Double)
        pNetPaidColumn.DataType = GetType(System.Double)
        pTransDateColumn.DataType = GetType(System.DateTime)

        pTable.Columns.Add(pTransDateColumn)
        pTable.Columns.Add(pInvNetColumn)
        pTable.Columns.Add(pInvVATColumn)
        pTable.Columns.Add(pVATPaidColumn)
        pTable.Columns.Add(pNetPaidColumn)
        pTable.Columns.Add(pReferenceColumn)
        pTable.Columns.Add(pVATLedgerColumn)
        pTable.Columns.Add(pBatchRefColumn)
        pTable.Columns.Add(pTransSourceColumn)


        If Not (VATTrans Is Nothing) Then
            For Each aVATTrans In VATTrans
                If aVATTrans.VATCode.Code = VATCode Then
                    aRow = pTable.NewRow
                    aRow("TRANSDATE") = aVATTrans.TransDate
                    aRow("INVNET") = aVATTrans.InvNet
                    aRow("INVVAT") = aVATTrans.InvVAT
                    aRow("VATPAID") = aVATTrans.VATPaid
                    aRow("NETPAID") = aVATTrans.NetPaid
                    aRow("REFERENCE") = aVATTrans.Reference
                    ' Maps the ledger enum to display text; a ledger value outside these six cases
                    ' leaves VATLEDGER as DBNull, shown as an empty cell.
                    Select Case aVATTrans.VatLedger
                        Case BRAROZO.SME.VatLedger.Sales
                            aRow("VATLEDGER") = "Sales"
                        Case BRAROZO.SME.VatLedger.Purchase
                            aRow("VATLEDGER") = "Purchase"
                        Case BRAROZO.SME.VatLedger.NominalOutput
                            aRow("VATLEDGER") = "Nominal Output"
                        Case BRAROZO.SME.VatLedger.NominalInput
                            aRow("VATLEDGER") = "Nominal Input"
                        Case BRAROZO.SME.VatLedger.BankReceipt
                            aRow("VATLEDGER") = "Bank Receipt"
                        Case BRAROZO.SME.VatLedger.BankPayment
                            aRow("VATLEDGER") = "Bank Payment"
                    End Select
                    aRow("TRANSSOURCE") = aVATTrans.TransSource
                    aRow("BATCHREF") = aVATTrans.BatchRef
                    pTable.Rows.Add(aRow)
                End If
            Next
        End If
        pFilterVATTrans.Tables.Add(pTable)

    End Sub

    ''' <summary>
    ''' Resize can fire repeatedly, so all widths are recomputed from the current parent size each
    ''' time.
    ''' </summary>
    Private Sub VATCodeAnalysisGrid_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        setupGridColumns()
    End Sub

    ''' <summary>
    ''' MyBase.OnLoad raises the Load event first, so the grid is bound and laid out by
    ''' APIntegration_Load before the shared grid style is applied.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(grdVATTrans)
    End Sub

End Class
