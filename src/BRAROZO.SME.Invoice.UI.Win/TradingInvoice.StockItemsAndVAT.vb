' Fills the active invoice grid row from the selected stock item and keeps the VAT summary grid
' and line validation in step with the invoice lines. DisplayStockItem copies price, description,
' nominal account and VAT code onto the matching invoice line and then onto the grid row. It then
' refreshes totals and the VAT summary. The VAT summary relies on VATAnalysisArray having one
' record per VATList entry, built by CreateVATAnalysisArray, before RefreshVATSummary zeroes,
' re-accumulates and filters it. Grid row positions and invoice line positions are assumed to
' match throughout.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinGrid

Imports BRAROZO.SME.Contact.UI.Win
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.Events

Imports BRAROZO.SME
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Codes.UI.Win
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.ControlAccount
Imports BRAROZO.SME.Invoice
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB
Imports BRAROZO.SME.Stock
Imports BRAROZO.SME.Supplier
Imports BRAROZO.SME.Constants

Partial Public Class TradingInvoice
    Inherits System.Windows.Forms.UserControl

#Region "Class Constants"

#End Region

#Region "Class Variables"

    Private m_Flag As Boolean

#End Region

#Region "Product Code Logic"

    Private Sub DisplayStockItem()
        Dim oLine As Object
        Dim UnitCode As New cStockUnit

        If _
            Me.InvoiceFormat = eInvoiceFormat.invoiceService _
            Then
            oLine = _
                New cServiceLine(g_AppIFin.ConnectionBroker, _
                    VatLedger.Sales)

        Else
            oLine = _
                New cGoodsLine(g_AppIFin.ConnectionBroker, _
                    VatLedger.Sales)
        End If
        ' The line edited here is the invoice line at the active grid row's index, so the grid and
        ' m_Invoice.Lines must stay in the same order.
        oLine = m_Invoice.Lines.Item(Me.grdInvoice.ActiveRow.Index)

        With oLine
            .Price = m_itemSelected.SalePrice
            If Me.InvoiceFormat = eInvoiceFormat.invoiceTrading Then
                .Quantity = 1
            End If
            .Stock = m_itemSelected
            .Description = m_itemSelected.Description

            ' The stock item's own nominal account is used only for a real stock item (StockID
            ' other than -1) that has a positive account ID.
            If m_itemSelected.NominalAccount.AccountID > 0 And m_itemSelected.StockID <> -1 Then
                ' OK so the stock item has a nom code on it, but we need the Default
                ' VAT code from the account, because that fits with the customer.
                .NominalAccount = g_AppIFin.GetNominalAccount(m_itemSelected.NominalAccount.AccountID)
            End If

            ' 03/07/06
            ' BUG FIX JIRA #215
            ' Not able to enter nominal code manually.  During migration, newly entered stock items
            ' have a nominal code that doesn't exist yet in the nominal codes table.  Due to this,
            ' the combo box won't let you select anything and you cannot populate it manually.
            ' Best bet is to default to sales revenue.
            If oLine.NominalAccount Is Nothing Then
                Dim defaultnom As New cNominalAccount(g_AppIFin.ConnectionBroker)
                .NominalAccount = defaultnom
            End If

            ' Fallback order when no account is set: m_DefaultNomAcc, then the sales_nominal
            ' default, then the control accounts' sales nominal account; each step runs only while
            ' AccountID is still 0.
            If .NominalAccount.AccountID = 0 Then
                ' Default nomcode from defaults
                If Not m_DefaultNomAcc Is Nothing Then
                    .NominalAccount = m_DefaultNomAcc
                End If

                If .NominalAccount.AccountID = 0 Then
                    .NominalAccount = _
                        g_AppIFin.GetNominalAccount( _
                            g_AppIFin.GetDefault( _
                                DefaultsType.sales_nominal, _
                                DefaultsSubType.DefaultValue).DefaultValue())

                End If

                If .NominalAccount.AccountID = 0 Then
                    .NominalAccount = _
                        g_AppIFin.ControlAccounts. _
                            SalesNominalAccount()
                End If
            End If

            ' Set VAT Code to Normal, or Exempt.
            If m_Customer.EECCode.Code = "GB" Then
                If m_itemSelected.VatCode.Code <> "" Then
                    If m_itemSelected.VatCode.Code > 0 Then
                        .VatCode = g_AppIFin.GetVatCode(m_itemSelected.VatCode.Code)
                    Else
                        If .NominalAccount.AccountID > 0 Then
                            .VATCode = g_AppIFin.GetVatCode(.NominalAccount.VATCode)

                        Else
                            .VatCode = g_AppIFin.GetVatCode(1)

                        End If
                    End If
                End If
            Else
                If m_Customer.EECCode.Code = "XX" Then
                    .VATCode = g_AppIFin.GetVatCode(7)

                Else
                    .VATCode = g_AppIFin.GetVatCode(8)

                End If
            End If
            ' Net is the price alone; a trading line has just had its quantity set to 1, so price
            ' times quantity gives the same value. With price 10.00 and a DefaultVATAmount of
            ' 2.00, gross comes to 12.00.
            .BaseNET = .Price
            .BaseVAT = .DefaultVATAmount

            .BaseGross = .BaseNet + .BaseVAT
        End With
        ' Stores the edited line back at the same position so that later totals and the VAT
        ' summary read the updated values.
        m_Invoice.Lines.Item(Me.grdInvoice.ActiveRow.Index) = oLine

        Me.grdInvoice.ActiveRow.Cells(Me.KEY_STOCKCODE).Value = m_itemSelected.Code
        Me.grdInvoice.ActiveRow.Cells(Me.KEY_STOCKDESC).Value = m_itemSelected.Description
        Me.grdInvoice.ActiveRow.Cells(Me.KEY_BINDESC).Value = oLine.Bin.Description
        If Me.InvoiceFormat = eInvoiceFormat.invoiceTrading Then
            ' A unit code of 0 gets the text "Each" instead of being reloaded.
            If m_itemSelected.UnitCode.Code <> 0 Then
                m_itemSelected.UnitCode.Refresh()

            Else
                m_itemSelected.UnitCode.Unit = "Each"
            End If
            Me.grdInvoice.ActiveRow.Cells(Me.KEY_UNITCODE).Value = m_itemSelected.UnitCode.Unit
        End If

        Me.grdInvoice.ActiveRow.Cells(Me.KEY_NOMCODE).Value = oLine.NominalAccount.AnalysisCode
        Me.grdInvoice.ActiveRow.Cells(Me.KEY_VATCODE).Value = oLine.VatCode.Code

        ' A StockID of -1 takes its DP quantity and price from the stock_discontinued defaults
        ' instead of from the item.
        If m_itemSelected.StockID = -1 Then
            Me.grdInvoice.ActiveRow.Cells(Me.KEY_DPQTY).Value = g_AppIFin.GetDefault(DefaultsType.stock_discontinued, DefaultsSubType.DefaultDPQuantity).DefaultValue()
            Me.grdInvoice.ActiveRow.Cells(Me.KEY_DPPRICE).Value = g_AppIFin.GetDefault(DefaultsType.stock_discontinued, DefaultsSubType.DefaultDPPrice).DefaultValue()

        Else
            Me.grdInvoice.ActiveRow.Cells(Me.KEY_DPQTY).Value = _
                m_itemSelected.DPQuantity()

            Me.grdInvoice.ActiveRow.Cells(Me.KEY_DPPRICE).Value = _
                m_itemSelected.DPPrices()

        End If

        ' Totals are redisplayed before the VAT summary, and both read the line that was just
        ' stored back.
        DisplayInvoiceTotals()
        RefreshVATSummary()

        ' 16th Jan 06
        ' Needed to set activation of Nom Code to DISABLED if the Row is EMPTY and vice-versa
        If Me.grdInvoice.ActiveRow.Cells(Me.KEY_STOCKCODE).Text.Trim.Length = 0 Then
            Me.grdInvoice.ActiveRow.Cells(Me.KEY_NOMCODE).Activation = Activation.Disabled
            Me.grdInvoice.ActiveRow.Cells(Me.KEY_BINDESC).Activation = Activation.Disabled
            If Me.InvoiceFormat = eInvoiceFormat.invoiceTrading Then
                Me.grdInvoice.ActiveRow.Cells(Me.KEY_QUANTITY).Activation = Activation.Disabled
                Me.grdInvoice.ActiveRow.Cells(Me.KEY_PRICE).Activation = Activation.Disabled
            End If

            Me.grdInvoice.ActiveRow.Cells(Me.KEY_VATCODE).Activation = Activation.Disabled

        Else
            Me.grdInvoice.ActiveRow.Cells(Me.KEY_NOMCODE).Activation = Activation.AllowEdit
            Me.grdInvoice.ActiveRow.Cells(Me.KEY_BINDESC).Activation = Activation.AllowEdit
            If Me.InvoiceFormat = eInvoiceFormat.invoiceTrading Then
                Me.grdInvoice.ActiveRow.Cells(Me.KEY_QUANTITY).Activation = Activation.AllowEdit
                Me.grdInvoice.ActiveRow.Cells(Me.KEY_PRICE).Activation = Activation.AllowEdit


            Else
                Me.grdInvoice.ActiveRow.Cells(Me.KEY_AMOUNT).Activation = Activation.AllowEdit
            End If

            Me.grdInvoice.ActiveRow.Cells(Me.KEY_VATCODE).Activation = Activation.AllowEdit
        End If

    End Sub

    ''' <summary>
    ''' Sets net, gross and VAT on a line from its price, and also from its quantity unless the
    ''' invoice is a service invoice. Net is set before DefaultVATAmount is read.
    ''' </summary>
    Private Sub CalculateLineTotal(ByRef Line As Object)
        If Me.InvoiceFormat = eInvoiceFormat.invoiceService Then
            Line.BaseNet = System.Math.Round(Line.Price, 4)

        Else
            ' Net is rounded to four decimal places, so 4 × 1.23456 = 4.93824 gives 4.9382.
            Line.BaseNet = System.Math.Round(Line.Price * Line.Quantity, 4)
        End If
        Line.BaseGross = Line.BaseNet + Line.DefaultVATAmount
        Line.BaseVAT = Line.DefaultVATAmount
    End Sub

#End Region

#Region "VAT Routines"

    ''' <summary>
    ''' Appends one zeroed record per VATList entry, in list order. Calling it again adds a second
    ''' set of records rather than resetting the first.
    ''' </summary>
    Private Sub CreateVATAnalysisArray()
        Dim I As Integer
        Dim rec As VATRec
        Dim VATCode As cVATCode

        For I = 0 To VATList.Count - 1
            rec = New VATRec
            VATCode = VATList.Item(I)
            rec.VATCode = VATCode.Code
            rec.Goods = 0.0#
            rec.VAT = 0.0#
            rec.VATRate = 0.0#
            VATAnalysisArray.Add(rec)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the per-VAT-code goods and VAT totals from every invoice line.
    ''' </summary>
    Private Sub UpDateVATAnalysisArray()
        Dim Index As Integer
        Dim VATIndex As Integer
        Dim rec As VATRec
        Dim Line As Object

        If Me.InvoiceFormat = eInvoiceFormat.invoiceService Then
            Line = _
                New cServiceLine(g_AppIFin.ConnectionBroker, _
                    VatLedger.Sales)

        Else
            Line = _
                New cGoodsLine(g_AppIFin.ConnectionBroker, _
                    VatLedger.Sales)
        End If

        ' Each record is read, zeroed and written back at its index so that stale totals from the
        ' last run are dropped.
        For Index = 0 To VATAnalysisArray.Count - 1
            rec = VATAnalysisArray(Index)
            rec.Goods = 0.0#
            rec.VAT = 0.0#
            VATAnalysisArray.Item(Index) = rec
        Next

        For Index = 0 To m_Invoice.Lines.Count - 1
            Line = m_Invoice.Lines.Item(Index)
            ' Code "3" maps to slot 2. An empty code keeps the slot used by the previous line, or
            ' slot 0 for the first line.
            If Line.VatCode.Code <> "" Then

                ' VAT Code from 1 to 6 where array is 0 to 5
                VATIndex = CType(Line.VATCode.Code, Integer) - 1
            End If

            ' Slot 0 and any slot past the end of the array both fall back to slot 0.
            If Not (VATIndex > 0 And VATIndex <= VATAnalysisArray.Count - 1) Then
                VATIndex = 0
            End If

            rec = VATAnalysisArray.Item(VATIndex)
            rec.Goods = rec.Goods + Line.BaseNet
            rec.VAT = rec.VAT + Line.BaseVAT
            ' The rate kept for a slot is that of the last line added to it.
            rec.VATRate = Line.VATRate
            VATAnalysisArray.Item(VATIndex) = rec
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the bound VATSummary list with only the codes that have non-zero goods or VAT, so
    ''' unused codes do not appear in the summary grid.
    ''' </summary>
    Private Sub DisplayVATAnalysis()
        Dim I As Integer
        Dim Rec As VATRec

        VATSummary.Clear()
        For I = 0 To VATAnalysisArray.Count - 1
            Rec = VATAnalysisArray(I)
            If Rec.Goods <> 0.0# Or Rec.VAT <> 0.0# Then
                VATSummary.Add(Rec)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Layout is suspended while the list is rebuilt, and the rows are refreshed with InitializeRow
    ''' fired so the grid's row setup runs again on the new data.
    ''' </summary>
    Private Sub RefreshVATSummary()
        grdVATSummary.SuspendLayout()
        UpDateVATAnalysisArray()
        DisplayVATAnalysis()
        grdVATSummary.Rows.Refresh(RefreshRow.FireInitializeRow)
        grdVATSummary.ResumeLayout()
    End Sub

#End Region

#Region "Validate Invoice"

    ''' <summary>
    ''' Returns False at the first line that has a stock code but no nominal account, or that has an
    ''' account but no VAT code. It shows a message and makes that grid row active before returning.
    ''' Lines without a stock code are skipped.
    ''' </summary>
    Private Function ValidateInvoiceLines(ByVal Invoice As Object) As Boolean
        Dim InvoiceLine As Object
        Dim Index As Integer

        ValidateInvoiceLines = True
        For Each InvoiceLine In Invoice.Lines

            If InvoiceLine.Stock.Code <> "" Then
                If InvoiceLine.NominalAccount.AccountID <> 0 Then
                    If InvoiceLine.VATCode.Code = "" Then
                        MsgBox("You must enter a VAT Code", _
                            MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, _
                            "Validate Invoice")
                        Me.grdInvoice.ActiveRow = Me.grdInvoice.Rows(Index)
                        ValidateInvoiceLines = False
                        Exit For
                    End If
                Else
                    MsgBox("You must enter a Nominal Code.", _
                        MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, _
                        "Validate Invoice")
                    Me.grdInvoice.ActiveRow = Me.grdInvoice.Rows(Index)
                    ValidateInvoiceLines = False
                    Exit For
                End If
            End If

            ' Index is counted by hand alongside For Each so it matches the grid row of the
            ' current line.
            Index = Index + 1
        Next
    End Function

#End Region

#Region "Infragistics Designer Variables"

#End Region

End Class
