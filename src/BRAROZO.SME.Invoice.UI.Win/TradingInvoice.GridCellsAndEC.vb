' Drives the invoice line grid. InitializeRow fills display cells from the bound goods or service
' line and locks the value cells on rows with no stock code. BeforeCellUpdate rejects an empty or
' zero price or quantity, and AfterCellUpdate routes each edited column to its update helper.
' Indicator codes pass between the drop-down, the grid label and the line in m_Invoice.Lines.
' ConfigureFormForEC shows or hides the indicator column from the customer's EEC code and resets
' lines on an unsaved invoice, so m_Invoice must be set before a contact is chosen.
Imports System
Imports BRAROZO.SME.Invoice
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Stock
Imports BRAROZO.SME.Stock.UI.Win
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.Ledger.UI.Win
Imports BRAROZO.SME.UI
Imports BRAROZO.SME.Financials.Win
Imports Infragistics.Win.UltraWinGrid
Imports BRAROZO.SME.Financials.Win.Events
Imports Infragistics.Win

Partial Public Class TradingInvoice
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Runs as each row binds: it copies display text from the bound line at the same index into
    ''' key cells, then locks editing cells when the row has no stock code. The data source is cast
    ''' to cGoodsLineList for trading format and to cServiceLineList otherwise, so InvoiceFormat
    ''' must match what is bound or the cast fails.
    ''' </summary>
    Private Sub grdInvoice_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdInvoice.InitializeRow
        Dim grd As UltraGrid
        Dim sCellValue As String

        grd = CType(sender, UltraGrid)

        'Diaplay default to 2 Decimals Place.
        e.Row.Cells(KEY_DPQTY).Value = INV_DEFAULT_DPQTY
        e.Row.Cells(KEY_DPPRICE).Value = INV_DEFAULT_DPPRICE

        If InvoiceFormat = eInvoiceFormat.invoiceTrading Then
            ' Row.Index is used directly as the list index, so grid rows are taken to be in the
            ' same order as the bound list.
            sCellValue = CStr(CType(CType(grd.DataSource, cGoodsLineList)(e.Row.Index), cGoodsLine).Stock.Code)
            e.Row.Cells(KEY_STOCKCODE).Value = sCellValue

            sCellValue = CStr(CType(CType(grd.DataSource, cGoodsLineList)(e.Row.Index), cGoodsLine).Description)
            e.Row.Cells(KEY_STOCKDESC).Value = sCellValue

            sCellValue = CStr(CType(CType(grd.DataSource, cGoodsLineList)(e.Row.Index), cGoodsLine).Bin.Description)
            e.Row.Cells(KEY_BINDESC).Value = sCellValue

            ' Nominal and VAT codes are read through the base cTransactionLine type.
            sCellValue = CStr(CType(CType(grd.DataSource, cGoodsLineList)(e.Row.Index), cTransactionLine).NominalAccount.AnalysisCode)
            e.Row.Cells(KEY_NOMCODE).Value = sCellValue

            sCellValue = CStr(CType(CType(grd.DataSource, cGoodsLineList)(e.Row.Index), cTransactionLine).VATCode.Code)
            e.Row.Cells(KEY_VATCODE).Value = sCellValue

            sCellValue = CStr(CType(CType(grd.DataSource, cGoodsLineList)(e.Row.Index), cGoodsLine).Units.Unit)
            e.Row.Cells(KEY_UNITCODE).Value = sCellValue
        Else
            ' Service lines take their description from the stock item rather than the line, and
            ' set no unit code.
            sCellValue = CStr(CType(CType(grd.DataSource, cServiceLineList)(e.Row.Index), cServiceLine).Stock.Code)
            e.Row.Cells(KEY_STOCKCODE).Value = sCellValue

            sCellValue = CStr(CType(CType(grd.DataSource, cServiceLineList)(e.Row.Index), cServiceLine).Stock.Description)
            e.Row.Cells(KEY_STOCKDESC).Value = sCellValue

            'For service lines, only set the stock bin if it exists. Otherwise, leave it alone.
            If (Not CType(CType(grd.DataSource, cServiceLineList)(e.Row.Index), cServiceLine).Bin Is Nothing) Then
                sCellValue = CType(CType(grd.DataSource, cServiceLineList)(e.Row.Index), cServiceLine).Bin.Description
                e.Row.Cells(KEY_BINDESC).Value = sCellValue
            End If

            sCellValue = CStr(CType(CType(grd.DataSource, cServiceLineList)(e.Row.Index), cTransactionLine).NominalAccount.AnalysisCode)
            e.Row.Cells(KEY_NOMCODE).Value = sCellValue

            sCellValue = CStr(CType(CType(grd.DataSource, cServiceLineList)(e.Row.Index), cTransactionLine).VATCode.Code)
            e.Row.Cells(KEY_VATCODE).Value = sCellValue
        End If

        'Allow users to add invoice line with no Stock code.
        If (e.Row.Cells(KEY_STOCKCODE).Text.Trim.Length = 0) Then

            ' A blank stock code disables the nominal, bin and VAT cells and the value-entry cells
            ' (price and quantity for trading, amount for service). A present code re-enables
            ' them. Both branches set every one of these cells, so a row initialized again after a
            ' code change flips correctly.
            e.Row.Cells(KEY_NOMCODE).Activation = Activation.Disabled

            e.Row.Cells(KEY_BINDESC).Activation = Activation.Disabled
            e.Row.Cells(KEY_VATCODE).Activation = Activation.Disabled

            If (InvoiceFormat = eInvoiceFormat.invoiceTrading) Then
                e.Row.Cells(KEY_PRICE).Activation = Activation.Disabled
                e.Row.Cells(KEY_QUANTITY).Activation = Activation.Disabled
            Else
                e.Row.Cells(KEY_AMOUNT).Activation = Activation.Disabled
            End If
        Else
            e.Row.Cells(KEY_NOMCODE).Activation = Activation.AllowEdit
            e.Row.Cells(KEY_BINDESC).Activation = Activation.AllowEdit
            e.Row.Cells(KEY_VATCODE).Activation = Activation.AllowEdit

            If (InvoiceFormat = eInvoiceFormat.invoiceTrading) Then
                e.Row.Cells(KEY_PRICE).Activation = Activation.AllowEdit
                e.Row.Cells(KEY_QUANTITY).Activation = Activation.AllowEdit
            Else
                e.Row.Cells(KEY_AMOUNT).Activation = Activation.AllowEdit
            End If

        End If
        ' The stock drop-down is refreshed and attached as the stock-code cell's value list on
        ' every row initialization, so each row picks from the current stock list.
        StockListDropDown1.RefreshList()
        e.Row.Cells(KEY_STOCKCODE).ValueList = StockListDropDown1.cmbStock
    End Sub

    ''' <summary>
    ''' When a drop-down closes, the stock-code column shows the chosen item and the display
    ''' indicator-code column writes the choice back to the line. Only the second check upper-cases
    ''' the key before comparing it.
    ''' </summary>
    Private Sub grdInvoice_AfterCellListCloseUp(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdInvoice.AfterCellListCloseUp
        If e.Cell.Column.Key = KEY_STOCKCODE Then
            DisplayStockItem()
        ElseIf UCase(e.Cell.Column.Key) = KEY_DISPLAY_INDCODE Then
            UpdateIndCodeColumn(sender, e)
        End If

    End Sub


    Private Sub grdInvoice_BeforeCellActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelableCellEventArgs) Handles grdInvoice.BeforeCellActivate
        'Only disable the code to ensure that the Nomcode less population event doesn't watch for changes to the unerlying VB object
        'This is only applicbel for the editing of existing lines.
        If e.Cell.Column.Key = KEY_NOMCODE And e.Cell.Text.Trim.Length > 0 Then
            ' The flag is set only when a nominal cell that already holds a code is activated.
            ' Blank cells leave it as it was.
            m_DisableNomCodeSelectedEvent = True
        End If
    End Sub


    Private Sub grdInvoice_CellChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdInvoice.CellChange
        ' Any edit in any cell marks the invoice as changed, and nothing here clears the flag.
        m_bChangesMade = True
    End Sub

	''' <summary>
	''' Cancels an edit to Price or Quantity in the active cell when the new value is empty or zero,
	''' and shows an error naming the column.
	''' </summary>
	Private Sub grdInvoice_BeforeCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeCellUpdateEventArgs) Handles grdInvoice.BeforeCellUpdate
        Dim sKey As String

		' The key comes from the active cell rather than e.Cell. The literal keys "Price" and
		' "Quantity" are compared as written.
		If Not CType(sender, UltraGrid).ActiveCell Is Nothing Then
			sKey = CType(sender, UltraGrid).ActiveCell.Column.Key
		End If
		If Not sKey Is Nothing Then
			If CType(sender, UltraGrid).ActiveCell.Column.Key = "Price" Or CType(sender, UltraGrid).ActiveCell.Column.Key = "Quantity" Then
				If e.NewValue Is System.DBNull.Value Then
					m_bCancelUpdate = True
					e.Cancel = True
					MessageBox.Show(sKey & " cannot have empty value.", "Save Invoice", MessageBoxButtons.OK, MessageBoxIcon.Error)
					Exit Sub
				ElseIf e.NewValue = "0" Then
					m_bCancelUpdate = True
					e.Cancel = True
					MessageBox.Show(sKey.ToString & " cannot have a value of zero.", "Save Invoice", MessageBoxButtons.OK, MessageBoxIcon.Error)
					Exit Sub
				End If
			End If
		End If
		' Applies any cancel requested before this event and then clears the flag, so one request
		' blocks one update.
		e.Cancel = m_bCancelUpdate
		m_bCancelUpdate = False
	End Sub

	''' <summary>
	''' Dispatches on the upper-cased column key. The indicator-code column has no branch here
	''' because it is handled when its drop-down closes.
	''' </summary>
	Private Sub grdInvoice_AfterCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdInvoice.AfterCellUpdate
		Dim s As String
		s = UCase(e.Cell.Column.Key)
        If s = KEY_STOCKCODE Then
            UpdateStockCodeColumn(e)
        ElseIf s = KEY_PRICE OrElse s = KEY_QUANTITY Then
            UpdatePriceAndQuantityColumn(e)
        ElseIf s = KEY_VATCODE Then
            UpDateVATCodeColumn(e)
        ElseIf s = KEY_NOMCODE Then
            UpdateNomCodeColumn(e)
        ElseIf s = KEY_UNITCODE Then
            UpdateUnitCodeColumn(e)
        ElseIf s = KEY_STOCKDESC Then
            UpdateStockDescColumn(e)
        ElseIf s = KEY_AMOUNT Then
            UpdateAmountColumn(e)
        End If

	End Sub

	''' <summary>
	''' Cancelling every activation makes the VAT summary grid read-only to the user.
	''' </summary>
	Private Sub grdVATSummary_BeforeCellActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelableCellEventArgs) Handles grdVATSummary.BeforeCellActivate
		e.Cancel = True
	End Sub

    ''' <summary>
    ''' For each row, it finds the value indicator-code cell beside the display cell and writes the
    ''' matching label. A value outside the four known codes throws and stops the loop midway.
    ''' </summary>
    Private Sub DisplayInvoiceLineIndCodes()
        'This function will populate the UltraGrid with the indicator code for a trading code

        Dim row As Infragistics.Win.UltraWinGrid.UltraGridRow
        Dim cCellInd As Infragistics.Win.UltraWinGrid.UltraGridCell
        Dim cCellVal As Infragistics.Win.UltraWinGrid.UltraGridCell
        Dim vValue As Object


        For Each row In grdInvoice.Rows
            For Each cCellInd In row.Cells
                If (cCellInd.Column.Key = KEY_DISPLAY_INDCODE) Then
                    For Each cCellVal In row.Cells
                        If (cCellVal.Column.Key = KEY_VALUE_INDCODE) Then
                            vValue = cCellVal.Value
                            ' vValue is an Object, so these comparisons are late-bound against the
                            ' enum's numeric values.
                            If (vValue = IndicatorCodeEnum.None) Then
                                cCellInd.Value = "None"
                            ElseIf (vValue = IndicatorCodeEnum.Goods) Then
                                cCellInd.Value = "Goods"
                            ElseIf (vValue = IndicatorCodeEnum.TriangulationGoods) Then
                                cCellInd.Value = "Tri. Goods"
                            ElseIf (vValue = IndicatorCodeEnum.Service) Then
                                cCellInd.Value = "Service"
                            Else
                                Throw New ApplicationException("Unknown or unexpected indicator code on trading invoice")
                            End If
                        End If
                    Next
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Stores the drop-down choice as the line's indicator code and shows its label. If no row is
    ''' selected or the first cell is empty, the code falls back to Goods for an EC customer and
    ''' None otherwise.
    ''' </summary>
    Private Sub UpdateIndCodeColumn(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)
        Dim tran As cTransactionLine
        Dim grid As UltraGrid

        tran = New cTransactionLine
        ' The line is fetched by the cell's row index, which relies on grid rows and lines sharing
        ' order. The object created on the line before is replaced at once.
        tran = CType(m_Invoice.Lines.Item(e.Cell.Row.Index), cTransactionLine)
        If (IndCodeDropDown1.ultraDropInd.SelectedRow Is Nothing) Then
            If (IsECSale(m_Customer)) Then
                'allow to set to goods
                tran.IndicatorCode = IndicatorCodeEnum.Goods
            Else
                'Otherwise set to None
                tran.IndicatorCode = IndicatorCodeEnum.None
            End If
        Else
            If (IndCodeDropDown1.ultraDropInd.SelectedRow.Cells(0).Value Is Nothing) Then
                If (IsECSale(m_Customer)) Then
                    'allow to set to goods
                    tran.IndicatorCode = IndicatorCodeEnum.Goods
                Else
                    'Otherwise set to None
                    tran.IndicatorCode = IndicatorCodeEnum.None
                End If

            Else
                ' The first cell of the selected drop-down row holds the numeric indicator code.
                tran.IndicatorCode = CType(IndCodeDropDown1.ultraDropInd.SelectedRow.Cells(0).Value, Integer)
            End If
        End If
        grid = CType(sender, UltraGrid)
        ' The handler is detached while the label is written, so setting the cell does not
        ' re-enter the after-update dispatch. It is reattached afterwards.
        RemoveHandler grid.AfterCellUpdate, AddressOf grdInvoice_AfterCellUpdate

        Select Case tran.IndicatorCode
            Case IndicatorCodeEnum.Goods
                e.Cell.Value = "Goods"
            Case IndicatorCodeEnum.Service
                e.Cell.Value = "Service"
            Case IndicatorCodeEnum.TriangulationGoods
                e.Cell.Value = "Tri. Goods"
            Case IndicatorCodeEnum.None
                e.Cell.Value = "None"
        End Select
        m_Invoice.Lines(e.Cell.Row.Index) = tran
        AddHandler grid.AfterCellUpdate, AddressOf grdInvoice_AfterCellUpdate
        ' Runs after the line has been stored back into m_Invoice.Lines, so the line keeps the
        ' chosen code.
        e.Cell.CancelUpdate()
    End Sub

    ''' <summary>
    ''' Shows the display indicator-code column only for an EC customer and hides it otherwise,
    ''' matching keys in upper case. For an invoice with InvoiceID 0 it then resets every line and
    ''' grid label to Goods (EC) or None, and saved invoices keep their codes. A missing m_Invoice
    ''' throws after the column visibility has already changed.
    ''' </summary>
    Private Sub ConfigureFormForEC()
        'This will configure the form to display IndicatorCodes and hide things like VAT codes.
        Dim iNCols As Integer = 0
        Dim iCnt As Integer = 0
        Dim bIsEC As Boolean = False
        Dim sKey As String
        Dim tran As cTransactionLine

        bIsEC = IsECSale(m_Customer)
        If (bIsEC = True) Then
            With grdInvoice.DisplayLayout.Bands(0)
                iNCols = .Columns.Count
                For iCnt = 0 To iNCols - 1
                    sKey = UCase(.Columns(iCnt).Key)

                    If (sKey = KEY_DISPLAY_INDCODE) Then
                        'Show the indicator code column
                        .Columns(iCnt).Hidden = False
                    End If
                Next
            End With
        Else
            With grdInvoice.DisplayLayout.Bands(0)
                iNCols = .Columns.Count
                For iCnt = 0 To iNCols - 1
                    sKey = UCase(.Columns(iCnt).Key)
                    If sKey = KEY_DISPLAY_INDCODE Then
                        'Ensure this is hidden
                        .Columns(iCnt).Hidden = True
                    End If
                Next
            End With
        End If

        If (bIsEC = True) Then
            'Get the invoice lines and Set the IndicatorCodes to Not None if required
            If (Not m_Invoice Is Nothing) Then
                ' InvoiceID 0 marks an unsaved invoice. For example, switching from a GB customer
                ' to one coded FR turns every line to Goods.
                If (m_Invoice.InvoiceID = 0) Then
                    'In Edit mode

                    For Each tran In m_Invoice.Lines
                        tran.IndicatorCode = IndicatorCodeEnum.Goods
                    Next

                    Dim grpRow As Infragistics.Win.UltraWinGrid.UltraGridRow
                    Dim grpCell As Infragistics.Win.UltraWinGrid.UltraGridCell

                    ' Grid labels are set directly so the display matches the updated line
                    ' objects.
                    For Each grpRow In grdInvoice.Rows
                        For Each grpCell In grpRow.Cells
                            If grpCell.Column.Key = KEY_DISPLAY_INDCODE Then
                                grpCell.Value = "Goods"
                            End If
                        Next
                    Next
                End If
            Else
                Throw New ApplicationException("m_Invoice Is Nothing")
            End If
        Else
            'Reset all the IndicatorCodes to None
            If (Not m_Invoice Is Nothing) Then
                If (m_Invoice.InvoiceID = 0) Then
                    'In Edit mode

                    For Each tran In m_Invoice.Lines
                        tran.IndicatorCode = IndicatorCodeEnum.None
                    Next
                    Dim grpRow As Infragistics.Win.UltraWinGrid.UltraGridRow
                    Dim grpCell As Infragistics.Win.UltraWinGrid.UltraGridCell
                    For Each grpRow In grdInvoice.Rows
                        For Each grpCell In grpRow.Cells
                            If grpCell.Column.Key = KEY_DISPLAY_INDCODE Then
                                grpCell.Value = "None"
                            End If
                        Next
                    Next
                End If
            Else
                Throw New ApplicationException("m_Invoice Is Nothing")
            End If


        End If
    End Sub

    ''' <summary>
    ''' Re-runs the EC configuration against m_Customer, which must already hold the newly chosen
    ''' customer when this is called.
    ''' </summary>
    Public Sub ContactAccounts1_OnContactSelected()
        ConfigureFormForEC()
    End Sub

    ''' <summary>
    ''' A missing customer counts as a non-EC sale. For example, DE gives True, while GB or no
    ''' customer gives False.
    ''' </summary>
    Private Function IsECSale(ByRef customer As cCustomer) As Boolean
        If Not customer Is Nothing Then
            'this will return true if customer.EECCode.Code is neither GB, XX nor ""
            IsECSale = Not (customer.EECCode.Code = "GB") And _
                    Not (customer.EECCode.Code = "XX") And _
                    Not (customer.EECCode.Code = "")
        Else
            IsECSale = False
        End If
    End Function

    '------------------------------------------------------------------------------------------
    ' tagVATRec :
    '    : A structure used when we need to sum up the total value of the
    '      goods and VATable on the invoice at each different VAT rate.
    '------------------------------------------------------------------------------------------
    Private Class VATRec
        ''' <summary>
        ''' A plain holder for one VAT code's totals: the properties read and write these fields
        ''' with no checks or arithmetic, so any summing is done by the code that uses it.
        ''' </summary>
        Private dblGoods As Double
        Private dblVAT As Double
        Private sVATCode As String
        Private dblVATRate As Double

        Public Property VAT() As Double
            Get
                Return dblVAT
            End Get
            Set(ByVal Value As Double)
                dblVAT = Value
            End Set
        End Property

        Public Property Goods() As Double
            Get
                Return dblGoods
            End Get
            Set(ByVal Value As Double)
                dblGoods = Value
            End Set
        End Property

        Public Property VATCode() As String
            Get
                Return sVATCode
            End Get
            Set(ByVal Value As String)
                sVATCode = Value
            End Set
        End Property

        Public Property VATRate() As Double
            Get
                Return dblVATRate
            End Get
            Set(ByVal Value As Double)
                dblVATRate = Value
            End Set
        End Property
    End Class

    '------------------------------------------------------------------------------------------
    ' AddressSegment :
    '    : enumerated type
    '------------------------------------------------------------------------------------------
    Private Enum AddressSegment
        ''' <summary>
        ''' Values run in order from 0 to 7, one for each address part from name through country.
        ''' </summary>
        NAME = 0
        ADDRESS1 = 1
        ADDRESS2 = 2
        ADDRESS3 = 3
        TOWN = 4
        COUNTY = 5
        POSTCODE = 6
        COUNTRY = 7
    End Enum

End Class
