' Sets up the invoice line grid and keeps the surrounding controls in step with the invoice being
' edited and its customer. ConfigureInvGrid binds grdInvoice to m_Invoice.Lines and adds an
' indicator-code display column. It then picks each column's visibility, order, caption, width and
' format by InvoiceFormat: the trading format shows price, unit and quantity, and other formats
' hide them. New lines come from AddDefaultInvoiceLine, whose defaults in DefaultLineValues read
' m_Customer, so SelectAccount must have set a customer first. SetEditableState switches the
' header controls and grid between editable and read-only, and reapplies the trading read-only
' columns that ConfigureInvGrid also sets.
Imports BRAROZO.SME.UI.Win
Imports System.Data.SqlClient
Imports BRAROZO.SME.Invoice
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Period
Imports BRAROZO.SME.VisualBasic.ExtendedControls
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports BRAROZO.SME.Stock

Partial Public Class TradingInvoice
    Inherits System.Windows.Forms.UserControl

#Region " Variables "

#Region " Private Methods "
    ''' <summary>
    ''' Binds the grid first and only then touches columns by key, because the keyed lookups below
    ''' need the bound columns to exist.
    ''' </summary>
    Private Sub ConfigureInvGrid()
        ' Now format the grid
        grdInvoice.DisplayLayout.Override.AllowAddNew = AllowAddNew.Yes
        Invoicing.ConfigureVATDropDown(VATDropDown)
        Invoicing.ConfigureNomCodeDropDown(NomDropDown)

        ' Binding the lines collection creates the bound columns; the Ind. Code column added next
        ' is unbound and holds only the value chosen from IndCodeDropDown1.
        grdInvoice.DataSource = m_Invoice.Lines
        Dim ugcLine As UltraGridColumn

        ugcLine = Me.grdInvoice.DisplayLayout.Bands(0).Columns.Add("Ind. Code")
        ' Re-keys the added column so that the display key used in the Select Case below matches
        ' it.
        ugcLine.Key = KEY_DISPLAY_INDCODE

        grdInvoice.DisplayLayout.Bands(0).Columns(KEY_DISPLAY_INDCODE).Style = ColumnStyle.DropDownList
        grdInvoice.DisplayLayout.Bands(0).Columns(KEY_DISPLAY_INDCODE).ButtonDisplayStyle = ButtonDisplayStyle.OnCellActivate

        grdInvoice.DisplayLayout.Bands(0).Columns(KEY_DISPLAY_INDCODE).ValueList = IndCodeDropDown1.ultraDropInd
        grdInvoice.DisplayLayout.Bands(0).Columns(KEY_DISPLAY_INDCODE).Header.Caption = "Type"
        ' New rows start with the dropdown value whose display text is "None".
        grdInvoice.DisplayLayout.Bands(0).Columns(KEY_DISPLAY_INDCODE).DefaultCellValue = grdInvoice.DisplayLayout.Bands(0).Columns(KEY_DISPLAY_INDCODE).ValueList.GetValue("None", 0)

        Dim Band As UltraGridBand
        Band = grdInvoice.DisplayLayout.Bands(0)
        Dim ii As Integer
        Dim sKey As String
        ' Keys are upper-cased before matching, so the KEY_ constants must be upper case. Any
        ' column not named in a Case, including every other bound property of the line class, is
        ' hidden. Trading keeps quantity, unit and price visible; other formats hide them.
        If InvoiceFormat = eInvoiceFormat.invoiceTrading Then
            For ii = 0 To Band.Columns.Count - 1
                sKey = UCase(Band.Columns(ii).Key)
                Select Case sKey
                    Case KEY_VALUE_INDCODE
                        Band.Columns(ii).Hidden = True
                    Case KEY_DISPLAY_INDCODE
                        Band.Columns(ii).Hidden = False
                    Case KEY_STOCKCODE, KEY_STOCKDESC, KEY_BINDESC, KEY_QUANTITY, KEY_UNITCODE, KEY_PRICE, KEY_NOMCODE, KEY_VATCODE, KEY_AMOUNT
                        Band.Columns(ii).Hidden = False
                    Case Else
                        Band.Columns(ii).Hidden = True
                End Select
            Next
            Band.Columns(KEY_AMOUNT).CellActivation = Activation.Disabled
        Else
            For ii = 0 To Band.Columns.Count - 1
                sKey = UCase(Band.Columns(ii).Key)
                Select Case sKey
                    Case KEY_VALUE_INDCODE
                        Band.Columns(ii).Hidden = True
                    Case KEY_DISPLAY_INDCODE
                        Band.Columns(ii).Hidden = False
                    Case KEY_STOCKCODE, KEY_STOCKDESC, KEY_BINDESC, KEY_NOMCODE, KEY_VATCODE, KEY_AMOUNT
                        Band.Columns(ii).Hidden = False
                    Case Else
                        Band.Columns(ii).Hidden = True
                End Select
            Next
        End If

        ' DropDownValidate accepts only entries from the value list, while the stock code column
        ' below uses plain DropDown, which also accepts typed text.
        Band.Columns(KEY_NOMCODE).Style = ColumnStyle.DropDownValidate
        Band.Columns(KEY_NOMCODE).ValueList = NomCodeDropDown1.ultraDropNom

        Band.Columns(KEY_VATCODE).Style = ColumnStyle.DropDownValidate
        Band.Columns(KEY_VATCODE).ValueList = VATCodeDropDown1.ultraDropVAT

        Band.Columns(KEY_STOCKCODE).Style = ColumnStyle.DropDown
        Band.Columns(KEY_STOCKCODE).NullText = ""
        ' load stock code dropdown
        Band.Columns(KEY_STOCKCODE).ValueList = StockListDropDown1.cmbStock

        Band.Columns(KEY_STOCKDESC).FieldLen = 50

        Band.Columns(KEY_BINDESC).Style = ColumnStyle.DropDownValidate
        Band.Columns(KEY_BINDESC).ValueList = BinDropDown1.cmbBin

        ' Positions 3 to 5 are filled only in trading format; otherwise nominal code still takes
        ' position 6 and the gap is simply skipped.
        Band.Columns(KEY_STOCKCODE).Header.VisiblePosition = 0
        Band.Columns(KEY_STOCKDESC).Header.VisiblePosition = 1
        Band.Columns(KEY_BINDESC).Header.VisiblePosition = 2

        If InvoiceFormat = eInvoiceFormat.invoiceTrading Then
            Band.Columns(KEY_PRICE).Header.VisiblePosition = 3
            Band.Columns(KEY_UNITCODE).Header.VisiblePosition = 4
            Band.Columns(KEY_QUANTITY).Header.VisiblePosition = 5
        End If

        Band.Columns(KEY_NOMCODE).Header.VisiblePosition = 6
        Band.Columns(KEY_VATCODE).Header.VisiblePosition = 7


        Band.Columns(KEY_AMOUNT).Header.VisiblePosition = 8

        Band.Columns(KEY_STOCKCODE).Header.Caption = "Item Code"
        Band.Columns(KEY_STOCKDESC).Header.Caption = "Description"
        Band.Columns(KEY_BINDESC).Header.Caption = "Bin"
        If InvoiceFormat = eInvoiceFormat.invoiceTrading Then
            Band.Columns(KEY_PRICE).Header.Caption = "Unit Price"
            Band.Columns(KEY_UNITCODE).Header.Caption = "Unit"
            Band.Columns(KEY_QUANTITY).Header.Caption = "Quantity"
        End If
        Band.Columns(KEY_NOMCODE).Header.Caption = "Nom/C"
        Band.Columns(KEY_VATCODE).Header.Caption = "V/C"
        Band.Columns(KEY_AMOUNT).Header.Caption = "Amount"

        Band.Columns(KEY_STOCKCODE).Header.Appearance.TextHAlign = HAlign.Left
        Band.Columns(KEY_STOCKDESC).Header.Appearance.TextHAlign = HAlign.Left
        Band.Columns(KEY_BINDESC).Header.Appearance.TextHAlign = HAlign.Left
        If InvoiceFormat = eInvoiceFormat.invoiceTrading Then
            Band.Columns(KEY_PRICE).Header.Appearance.TextHAlign = HAlign.Right
            Band.Columns(KEY_UNITCODE).Header.Appearance.TextHAlign = HAlign.Left
            Band.Columns(KEY_QUANTITY).Header.Appearance.TextHAlign = HAlign.Right
        End If
        Band.Columns(KEY_NOMCODE).Header.Appearance.TextHAlign = HAlign.Left
        Band.Columns(KEY_VATCODE).Header.Appearance.TextHAlign = HAlign.Left

        Band.Columns(KEY_AMOUNT).Header.Appearance.TextHAlign = HAlign.Right

        Band.Columns(KEY_STOCKCODE).Width = 80
        ' The widths add up to the same total in both formats: trading is
        ' 80+170+100+100+80+100+70+70+100 = 870, and the other format is 80+450+100+70+70+100 =
        ' 870, so the wide description fills the space of the three hidden columns.
        If InvoiceFormat = eInvoiceFormat.invoiceTrading Then
            Band.Columns(KEY_STOCKDESC).Width = 170
        Else
            Band.Columns(KEY_STOCKDESC).Width = 450
        End If
        Band.Columns(KEY_BINDESC).Width = 100
        If InvoiceFormat = eInvoiceFormat.invoiceTrading Then
            Band.Columns(KEY_PRICE).Width = 100
            Band.Columns(KEY_UNITCODE).Width = 80
            Band.Columns(KEY_QUANTITY).Width = 100
        End If
        Band.Columns(KEY_NOMCODE).Width = 70
        Band.Columns(KEY_VATCODE).Width = 70
        Band.Columns(KEY_AMOUNT).Width = 100

        If InvoiceFormat = eInvoiceFormat.invoiceTrading Then
            Band.Columns(KEY_PRICE).CellAppearance.TextHAlign = HAlign.Right
            Band.Columns(KEY_PRICE).Format = AMOUNT_FORMAT
            Band.Columns(KEY_QUANTITY).CellAppearance.TextHAlign = HAlign.Right
        End If

        Band.Columns(KEY_AMOUNT).CellAppearance.TextHAlign = HAlign.Right
        Band.Columns(KEY_AMOUNT).Format = INV_VALUE_FORMAT
        ' The Amount cell only accepts values between INV_MINVALUE and INV_MAXVALUE.
        Band.Columns(KEY_AMOUNT).MinValue = INV_MINVALUE
        Band.Columns(KEY_AMOUNT).MaxValue = INV_MAXVALUE
        Band = Nothing

        grdInvoice.DisplayLayout.Scrollbars = Scrollbars.Both

        grdInvoice.DisplayLayout.Override.BorderStyleCell = UIElementBorderStyle.Default
        grdInvoice.DisplayLayout.Override.BorderStyleRow = UIElementBorderStyle.Default

        grdInvoice.DisplayLayout.Override.CellAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
        grdInvoice.DisplayLayout.Override.RowAppearance.BorderColor = System.Drawing.SystemColors.ControlLight

        ' With AutoFitColumns on, the grid scales the widths above to fit its own width, so they
        ' act as proportions rather than exact pixels.
        grdInvoice.DisplayLayout.AutoFitColumns = True

        If InvoiceFormat = eInvoiceFormat.invoiceTrading Then
            ' This comes after the earlier Disabled setting on Amount and replaces it, so in
            ' trading format Amount and Unit are read-only but not greyed out.
            grdInvoice.DisplayLayout.Bands(0).Columns(KEY_AMOUNT).CellActivation = Activation.NoEdit
            grdInvoice.DisplayLayout.Bands(0).Columns(KEY_UNITCODE).CellActivation = Activation.NoEdit
        End If

    End Sub

    ''' <summary>
    ''' Service format gets a cServiceLine and every other format gets a cGoodsLine. The line is
    ''' defaulted before it is added to m_Invoice.Lines, so the bound grid shows it already filled
    ''' in.
    ''' </summary>
    Private Sub AddDefaultInvoiceLine()
        ' Untyped, so the variable can hold either line class and its members are resolved
        ' late-bound.
        Dim invoiceLine

        If InvoiceFormat = eInvoiceFormat.invoiceService Then
            invoiceLine = New cServiceLine(ConnectString, VatLedger.SalesLedger)
        Else
            invoiceLine = New cGoodsLine(ConnectString, VatLedger.SalesLedger)
        End If
        DefaultLineValues(invoiceLine)

        m_Invoice.Lines.Add(invoiceLine)
        m_bChangesMade = True

    End Sub

    ''' <summary>
    ''' Takes the line late-bound so it works for both line classes. It gives the line a blank bin,
    ''' the unit "Each" in trading format, and a VAT code and indicator code chosen by the
    ''' customer's country code.
    ''' </summary>
    Private Sub DefaultLineValues(ByRef line)
        Dim vatCode As New cVATCode
        Dim bin As New cBin
        Dim vUnit As New cStockUnit

        line.Bin = bin

        If Me.InvoiceFormat = eInvoiceFormat.invoiceTrading Then
            vUnit.Unit = "Each"
            line.Units = vUnit
        End If
        ' The code is trimmed and upper-cased, so " gb" counts as GB. For example, "GB" takes the
        ' first entry of VATList with indicator None, "XX" takes GetVatCode(7) with None, and any
        ' other code such as "FR" takes GetVatCode(8) with Goods.
        If m_Customer.EECCode.Code.Trim().ToUpper() = "GB" Then
            vatCode = CType(VATList(0), cVATCode)
            ' CallByName sets the property named by KEY_VALUE_INDCODE, so that constant must match
            ' both a line property name and the hidden grid column key.
            CallByName(line, KEY_VALUE_INDCODE, CallType.Let, Codes.IndicatorCodeEnum.None)
        ElseIf m_Customer.EECCode.Code.Trim().ToUpper() = "XX" Then
            vatCode = g_AppIFin.GetVatCode(7)
            CallByName(line, KEY_VALUE_INDCODE, CallType.Let, Codes.IndicatorCodeEnum.None)
        Else
            vatCode = g_AppIFin.GetVatCode(8)
            CallByName(line, KEY_VALUE_INDCODE, CallType.Let, Codes.IndicatorCodeEnum.Goods)
        End If
        line.VATCode = vatCode
        line.Invoice = m_Invoice

        ' Refreshes the indicator column display so it reflects the indicator code just set.
        DisplayInvoiceLineIndCodes()
    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' The flag is also set by AddDefaultInvoiceLine when a default line is added.
    ''' </summary>
    Public Property ChangesMade() As Boolean
        Get
            ChangesMade = m_bChangesMade
        End Get
        Set(ByVal Value As Boolean)
            m_bChangesMade = Value
        End Set
    End Property

    ''' <summary>
    ''' A nonzero TransactionNumber marks the invoice as posted, which locks the type combo and
    ''' turns off its manual setting; a recurring template sets the combo's Recurring flag. Both
    ''' checks can apply together.
    ''' </summary>
    Private Sub ConfigureInvTypeDropdown()
        If m_Invoice.TransactionNumber <> 0 Then 'If Invoice has been posted then the invoice type is fixed and a PMT must be generated by hand

            Me.InvoiceTypeCombo.InvoicePosted = True
            Me.InvoiceTypeCombo.manualInvoice = False

        End If

        If m_Invoice.SubType = InvoiceSubType.Recurring Then 'If recurring invoice template

            Me.InvoiceTypeCombo.Recurring = True

        End If
    End Sub

    ''' <summary>
    ''' Maps the subtype to a combo row by position: Invoice 0, Receipt 1, Credit 2, Recurring 3,
    ''' Pro forma 4. This relies on the combo listing its rows in that order. Any other subtype
    ''' leaves the current selection unchanged.
    ''' </summary>
    Private Sub SetInvoiceTypeCombo()
        Dim invSubType

        invSubType = m_Invoice.SubType

        If invSubType = InvoiceSubType.Credit Then
            Me.InvoiceTypeCombo.cmbInvType.SelectedRow = Me.InvoiceTypeCombo.cmbInvType.Rows(2) 'CreditNote
        ElseIf invSubType = InvoiceSubType.Recurring Then
            Me.InvoiceTypeCombo.cmbInvType.SelectedRow = Me.InvoiceTypeCombo.cmbInvType.Rows(3)
        ElseIf invSubType = InvoiceSubType.Invoice Then
            Me.InvoiceTypeCombo.cmbInvType.SelectedRow = Me.InvoiceTypeCombo.cmbInvType.Rows(0) 'Invoice
        ElseIf invSubType = InvoiceSubType.Pro_forma Then
            Me.InvoiceTypeCombo.cmbInvType.SelectedRow = Me.InvoiceTypeCombo.cmbInvType.Rows(4) 'ProForma
        ElseIf invSubType = InvoiceSubType.Receipt Then
            Me.InvoiceTypeCombo.cmbInvType.SelectedRow = Me.InvoiceTypeCombo.cmbInvType.Rows(1) 'Receipt
        End If
    End Sub

    ''' <summary>
    ''' Collects the refreshed bin of every stock level held for the item and loads them into the
    ''' bin dropdown. When the item is held in exactly one bin, that bin is also written to the line
    ''' under the grid's active row.
    ''' </summary>
    Private Sub populateBinList(ByVal stock As cStock)
        Dim oBinList As New cBinList
        Dim oBin As New cBin
        Dim oLine
        Dim oStockLevel As New cStockLevel
        Dim stockLevels As New cStockLevelList

        stockLevels.PopulateByItem(ConnectString, stock.StockID)

        For Each oStockLevel In stockLevels
            oBin = oStockLevel.Bin
            oBin.Refresh()
            oBinList.Add(oBin)
        Next

        If oBinList.Count = 1 Then
            'set to the only bin
            oStockLevel = stockLevels(0)
            'update the current bin(this one will be the blank one)
            If InvoiceFormat = eInvoiceFormat.invoiceTrading Then
                oLine = New cGoodsLine
            Else
                oLine = New cServiceLine
            End If
            ' Uses the active row's ListIndex as the position in m_Invoice.Lines, which matches
            ' because the grid is bound to that collection; an active row must exist here.
            oLine = m_Invoice.Lines.Item(Me.grdInvoice.ActiveRow.ListIndex)
            oLine.Bin = oStockLevel.Bin
            m_Invoice.Lines(Me.grdInvoice.ActiveRow.ListIndex) = oLine
        End If

        'update the bin dropdown
        Me.BinDropDown1.setAppEngine = g_AppIFin
        ' The dropdown receives the list even when it is empty, which replaces the bins of a
        ' previously chosen item.
        Me.BinDropDown1.setBinList = oBinList

    End Sub

    ''' <summary>
    ''' Records the state in m_bIsInvoiceUpdatable and enables or disables the header controls and
    ''' every grid column. Adding rows is not changed; only deleting rows follows the state.
    ''' </summary>
    Private Sub SetEditableState(ByVal bState As Boolean)
        m_bIsInvoiceUpdatable = bState
        txtRef.Enabled = bState
        Me.txtNarrative.Enabled = bState
        Dim ii As Integer

        For ii = 0 To grdInvoice.DisplayLayout.Bands(0).Columns.Count - 1
            If bState Then 'It is disabled to readonly for authorisation
                grdInvoice.DisplayLayout.Bands(0).Columns(ii).CellActivation = Activation.AllowEdit
            Else
                grdInvoice.DisplayLayout.Bands(0).Columns(ii).CellActivation = Activation.Disabled
            End If
        Next ii

        Me.InvoiceTypeCombo.Enabled = bState
        Me.ContactAccounts1.Enabled = bState

        Me.dtEdInvDate.Enabled = bState
        Me.PsDiscCombo1.Enabled = bState

        ' This runs after the loop, so in trading format Amount and Unit stay read-only even when
        ' the invoice is editable.
        If InvoiceFormat = eInvoiceFormat.invoiceTrading Then
            grdInvoice.DisplayLayout.Bands(0).Columns(KEY_AMOUNT).CellActivation = Activation.NoEdit
            grdInvoice.DisplayLayout.Bands(0).Columns(KEY_UNITCODE).CellActivation = Activation.NoEdit
        End If

        If bState = True Then
            Me.grdInvoice.DisplayLayout.Override.AllowDelete = DefaultableBoolean.True
        Else
            Me.grdInvoice.DisplayLayout.Override.AllowDelete = DefaultableBoolean.False
        End If

        ' Comes last so that, in modify mode, it overrides the enabling of the account selector
        ' done above and the customer cannot be changed.
        If Me.Mode = eMode.Mode_Modify Then
            Me.ContactAccounts1.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Clears any earlier filters first so repeated calls do not stack. It then keeps only VAT
    ''' summary rows whose Goods value is not "0".
    ''' </summary>
    Private Sub RowFilters()
        Dim ColFilters As Infragistics.Win.UltraWinGrid.ColumnFiltersCollection = Me.grdVATSummary.DisplayLayout.Bands(0).ColumnFilters
        ColFilters.ClearAllFilters()
        ColFilters("Goods").FilterConditions.Add(FilterComparisionOperator.NotEquals, "0")
        Me.grdVATSummary.DisplayLayout.RefreshFilters()
    End Sub

    ''' <summary>
    ''' Resolves the customer by code and copies its ID and code onto the invoice contact. It then
    ''' loads the default nominal account, address and discount code. A blank code does nothing.
    ''' </summary>
    Private Sub SelectAccount(ByVal sCode As String)
        'If it is ever possible that the user can enter a blank ref. to an already entered contact
        'we need to check that it's not blank before attempting to get the CustMaster object
        If sCode <> "" Then
            ' AfterCellUpdate is switched off while the customer and related controls change, so
            ' grid handlers do not react to these programmatic updates; it is switched back on at
            ' the end.
            grdInvoice.EventManager.SetEnabled(GridEventIds.AfterCellUpdate, False)
            m_Customer = g_AppIFin.CustomerMasterList.Item(sCode)

            If Not m_Customer Is Nothing Then
                m_Invoice.ConnectionBroker = g_AppIFin.ConnectionBroker
                m_Invoice.Contact.ContactID = m_Customer.ContactID
                m_Invoice.Contact.Code = m_Customer.Code

                If Not m_Customer Is Nothing Then
                    If Not m_Customer.NominalAccount Is Nothing Then
                        m_Customer.Refresh()
                        ' The customer is refreshed before its nominal account ID is read to fetch
                        ' the default nominal account.
                        m_DefaultNomAcc = g_AppIFin.GetNominalAccount(m_Customer.NominalAccount.AccountID)
                    End If
                End If

                DisplayAddress()

                If Not m_Customer.PSDisc Is Nothing AndAlso m_Customer.PSDisc.Code <> "" Then
                    ' The customer's discount code is shown in the combo; a missing or blank code
                    ' clears the combo text.
                    Me.PsDiscCombo1.cmbPSDisc.Text = m_Customer.PSDisc.Code
                Else
                    Me.PsDiscCombo1.cmbPSDisc.Text = ""
                End If
            Else
                ' An unknown code leaves the previous m_Customer unchanged only if the lookup
                ' returned Nothing; since it did, m_Customer is now Nothing and the invoice
                ' contact ID is reset to 0.
                m_Invoice.Contact.ContactID = 0 'set invoice contactid to 0 if customer doesn't exist
            End If


            grdInvoice.EventManager.SetEnabled(GridEventIds.AfterCellUpdate, True)
        End If
    End Sub

#End Region

#End Region

End Class
