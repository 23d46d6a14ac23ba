Option Strict Off
Option Explicit On

Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Contact.UI.Win
Imports BRAROZO.SME.UI.Win

Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win

Partial Public Class TradingInvoice
    Inherits System.Windows.Forms.UserControl

#Region "Member Variables"

    '--------

    Public Property WindowsManager() As Financials.Win.WinManager.finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As Financials.Win.WinManager.finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    Public Property Mode() As eMode
        Get
            Return m_Mode
        End Get
        Set(ByVal Value As eMode)
            m_Mode = Value
        End Set
    End Property

    Public WriteOnly Property AppEngine() As Financials.BusinessLogic.appEngine
        Set(ByVal Value As Financials.BusinessLogic.appEngine)
            ' Sets the shared engine used by every invoicing call in this control. Assigning
            ' Nothing leaves the discount combo on its previous engine.
            g_AppIFin = Value
            If Not g_AppIFin Is Nothing Then
                PsDiscCombo1.setAppEngine = g_AppIFin
            End If
        End Set
    End Property

    Public Property InvoiceFormat() As eInvoiceFormat
        Get
            Return m_InvFormat
        End Get
        Set(ByVal Value As eInvoiceFormat)
            m_InvFormat = Value
        End Set
    End Property

    Public Property Editable() As Boolean
        Get
            Return m_bEditable
        End Get
        Set(ByVal Value As Boolean)
            m_bEditable = Value
        End Set
    End Property

    Public Property InvoiceID() As Integer
        Get
            Return m_InvoiceID
        End Get
        Set(ByVal Value As Integer)
            m_InvoiceID = Value
        End Set
    End Property

    Public Property ConnectString() As String
        Get
            Return m_ConnectionString
        End Get
        Set(ByVal Value As String)
            m_ConnectionString = Value
        End Set
    End Property

    Public Property Toolbar() As Infragistics.Win.UltraWinToolbars.UltraToolbar
        Get
            Return m_Toolbar
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinToolbars.UltraToolbar)
            m_Toolbar = Value
        End Set
    End Property

    Public Property ToolbarManager() As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
        Get
            Return m_ToolbarManager
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager)
            m_ToolbarManager = Value
        End Set
    End Property

#End Region

    '--------------------------------------------------------------------------------------
    '                               START Invoicing Procedures
    '--------------------------------------------------------------------------------------

#Region "Invoicing procedures"

    Private Sub InitialiseInvoice()

        Dim oPSDisc As New SME.Codes.cPSDisc
        Dim oCurrencyCode As SME.Codes.cCurrencyCode

        'Clear class variables
        m_Invoice = Nothing
        m_OriginalInvoice = Nothing


        'Get new invoice object from application engine

        If Me.InvoiceFormat = eInvoiceFormat.invoiceTrading Then

            m_Invoice = g_AppIFin.RaiseTradingInvoice(InvoiceType.typeInvoice, InvoiceSubType.subSales)
            ' Raised by its own call rather than assigned from m_Invoice. Only m_Invoice gets the
            ' discount and currency set below.
            m_OriginalInvoice = g_AppIFin.RaiseTradingInvoice(InvoiceType.typeInvoice, InvoiceSubType.subSales)

        Else

            m_Invoice = g_AppIFin.RaiseServiceInvoice(InvoiceType.typeInvoice, InvoiceSubType.subSales)
            m_OriginalInvoice = g_AppIFin.RaiseServiceInvoice(InvoiceType.typeInvoice, InvoiceSubType.subSales)

        End If


        ' New invoices are raised in GBP at a conversion rate of 1.
        oCurrencyCode = g_AppIFin.GetCurrencyCode("GBP")
        ' The invoice date defaults to the engine's run date, not the system clock.
        dtEdInvDate.Value = g_AppIFin.RunDate


        If Not oPSDisc Is Nothing Then
            m_Invoice.DiscountDays = oPSDisc.Days
            m_Invoice.DiscountCode = oPSDisc
        End If

        m_Invoice.CurrCode = oCurrencyCode
        m_Invoice.ConvRate = 1

        ' Cleared last so the setup above is not counted as user edits.
        m_bChangesMade = False

    End Sub

    ''' <summary>
    ''' Reuses the existing m_Invoice, so InitialiseInvoice must have run first and VATSummary must
    ''' exist.
    ''' </summary>
    Private Sub ClearInvoice()

        'Clear invoice object, from application engine

        m_Invoice.Lines.Clear()
        m_Invoice.InvoiceID = 0
        m_Invoice.Narrative.Clear()
        ' Reads the counter without advancing it. With a counter of 1041 the screen shows 1042.
        m_Invoice.InvoiceNumber = g_AppIFin.LookupCodes.Counters.InvoiceNo + 1

        Me.AddressSelector2.Contact = Nothing

        Me.ContactAccounts1.Clear()

        Me.txtInvoiceNo.Text = ""
        Me.txtInvAddress.Text = ""
        Me.txtRef.Clear()
        Me.txtNarrative.Clear()

        'Display Invoice
        '---------------
        Me.txtInvoiceNo.Text = m_Invoice.InvoiceNumber.ToString


        ' Only the rows are emptied. The grid's columns were already built from the blank row in
        ' ConfigureVATSummaryGrid.
        VATSummary.Clear()
        Me.grdVATSummary.Rows.Refresh(RefreshRow.ReloadData)


        'Blank Code
        '----------
        m_Customer = g_AppIFin.CustomerMasterList("")

        ' The invoice contact becomes a new, empty customer until one is chosen.
        m_Invoice.Contact = New SME.Contact.cCustomer(m_ConnectionString)

        'Clear Grid and Display Codes
        '----------------------------
        Me.grdInvoice.Rows.Refresh(RefreshRow.ReloadData)
        Call DisplayInvoiceLineIndCodes()
        Me.grdInvoice.Rows.Refresh(RefreshRow.FireInitializeRow)

        grdInvoice.Refresh()

        'Blank Financial Totals
        '----------------------
        m_Invoice.TotalInvoice()
        Call DisplayInvoiceTotals()

        m_bChangesMade = False

    End Sub

    Private Sub DisplayInvoice()

        Dim oNote As New SME.cNote
        Dim nLines As Integer

        Me.ContactAccounts1.ContactCode = CStr(m_Invoice.Contact.Code)
        Me.txtInvoiceNo.Text = m_Invoice.InvoiceNumber.ToString


        If Not m_Invoice.Narrative Is Nothing Then
            If m_Invoice.Narrative.Count > 0 Then
                ' Only the first note of the narrative is shown.
                oNote = CType(m_Invoice.Narrative.Item(0), SME.cNote)
                Me.txtNarrative.Text = oNote.Narrative
            End If
        End If

        Me.txtRef.Text = CStr(m_Invoice.Reference)
        If Not m_Invoice.DiscountCode Is Nothing Then
            Me.PsDiscCombo1.cmbPSDisc.Text = CStr(m_Invoice.DiscountCode.Code)
        End If

        Me.dtEdInvDate.Value = m_Invoice.TransDate

        'Pick up the invoice contact object to set the invoice address.
        m_Invoice.Contact.Refresh()
        m_Customer = g_AppIFin.CustomerMasterList.Item(m_Invoice.Contact.Code)
        m_Customer.Refresh()

        Call DisplayAddress()

        Call SetInvoiceTypeCombo()

        nLines = m_Invoice.Lines.Count
        Me.grdInvoice.Rows.Refresh(RefreshRow.ReloadData)
        Call DisplayInvoiceLineIndCodes()
        Call DisplayInvoiceTotals()
        Call RefreshVATSummary()

        m_bChangesMade = False

    End Sub

    Private Sub DisplayAddress()

        Dim nAddress As Integer
        Dim oAddress As Object
        Dim oDelAddress As Object

        'Display Contact and address
        '---------------------------


        If Not m_Customer.Addresses Is Nothing Then
            ' The invoice address always comes from the customer's first address, not from the
            ' invoice. If Addresses is Nothing, none of the address fields change.
            If m_Customer.Addresses.Count > 0 Then
                ' Show the invoice address to start.... whether we are about to Edit (and hence modify) the address
                ' or not. Modification of the address can be performed in this form. The original delivery and invoice
                ' addresses can be found in this form also.

                oAddress = m_Customer.Addresses.Item(0)
                Me.txtInvAddress.Text = m_Customer.Name + vbCr + _
                                        oAddress.Address1 + vbCr + _
                                        oAddress.Address2 + vbCr + _
                                        oAddress.Address3 + vbCr + _
                                        oAddress.Town + vbCr + _
                                        oAddress.County + vbCr + _
                                        oAddress.Postcode + vbCr + _
                                        oAddress.Country
                oAddress = Nothing

                ' Display mode shows the delivery address stored on the invoice, read only. Other
                ' modes use the selector.
                If Mode = eMode.Mode_Display Then
                    ' Adjust visibility and then control the contents of the display from invoice object
                    Me.txtDelAddress.Visible = True
                    Me.AddressSelector2.Visible = False

                    oDelAddress = m_Invoice.DeliveryAddress
                    Me.txtDelAddress.Text = oDelAddress.AddressContact + vbCr + _
                                            oDelAddress.Address1 + vbCr + _
                                            oDelAddress.Address2 + vbCr + _
                                            oDelAddress.Address3 + vbCr + _
                                            oDelAddress.Town + vbCr + _
                                            oDelAddress.County + vbCr + _
                                            oDelAddress.Postcode + vbCr + _
                                            oDelAddress.Country
                    oDelAddress = Nothing

                Else

                    ' Adjust visibility and then control the invoice delivery address when it is modified the first time

                    Me.txtDelAddress.Visible = False
                    Me.AddressSelector2.Visible = True

                    Me.AddressSelector2.Contact = m_Customer

                    ' Only Modify preselects the stored delivery address; other modes keep the
                    ' selector's own choice.
                    If Me.Mode = eMode.Mode_Modify Then

                        nAddress = m_Invoice.DeliveryAddress.AddressID
                        Me.AddressSelector2.SelectAddress(nAddress)

                    End If

                End If

            Else
                Me.AddressSelector2.Contact = Nothing
                Me.AddressSelector2.Enabled = False
                Me.txtInvAddress.Clear()
                Me.txtDelAddress.Clear()
            End If

        End If

    End Sub

    Public Function SaveData(ByVal bTestIfCanBeSaved As Boolean) As SaveReturnEnum

        '         the test parameter is true, only return whether or not we are saving the document.
        '         As we perform checking etc in the save calls

        Dim nID As Integer

        ' Unless an error is flagged, this keeps the enum's default zero value.
        Dim eReturnValue As SaveReturnEnum


        ' With the test flag set nothing is saved; the caller is only told to defer shutdown.
        If Not bTestIfCanBeSaved Then


            nID = SaveInvoice()

            If m_ErrorOccurred Then
                eReturnValue = SaveReturnEnum.SAVE_ERR
            End If

            ' An ID of zero is taken as nothing saved. In that case the changes flag stays set and
            ' nothing prints.
            If nID <> 0 Then
                ' We are happening to print the invoice document directly from the screen
                ChangesMade = False

                ' Listings are never printed from here, and with batch printing on, printing is
                ' left to the batch.
                If m_Invoice.SubType <> InvoiceSubType.subListings Then
                    If Not g_AppIFin.PrintInvoicesBatch Then
                        PrintInvoice(nID)
                    End If
                End If

            End If

        Else
            If Not m_bIsInvoiceUpdatable Then
                ' The invoice changes made will be lost when the invoicing form shuts down.
                ChangesMade = False
            End If
            eReturnValue = SaveReturnEnum.SAVE_DEFER_FORM_SHUTDOWN
        End If

        Return eReturnValue

    End Function

    Private Sub SetTextBoxSizes()

        ' These limit typed input only; values set from code are not truncated.
        Me.txtNarrative.MaxLength = 100
        Me.txtRef.MaxLength = 50

    End Sub

    Private Sub ConfigureVATSummaryGrid()
        ' Configure the VAT Summary grid. Set the formats and headings. Set up the spread to have the following column order
        ' VATCode,VATRate,Goods and then VAT.  The order of fields in the structure VATRec is the oppsite of what we want for display
        ' however we must leave the structure as is as it is used throughout the invoicing system.


        '--------------------------------------------------------------------------------------
        '   VATSummary
        '--------------------------------------------------------------------------------------

        Dim oVATRec As New VATRec
        Dim nCol As Integer
        Dim oBand As UltraGridBand


        ' Add a blank row
        VATSummary.Add(oVATRec)
        ' set binded data to grid
        Me.grdVATSummary.DataSource = VATSummary
        ' Set up the grid column formating
        Me.grdVATSummary.DisplayLayout.AutoFitColumns = True
        Me.grdVATSummary.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False

        ' Set up column widths
        oBand = Me.grdVATSummary.DisplayLayout.Bands(0)
        For nCol = 0 To oBand.Columns.Count - 1
            ' Set column width
            oBand.Columns(nCol).Width = 100

            ' Set cell border colour
            oBand.Columns(nCol).CellAppearance.BorderColor = Color.White

        Next nCol

        ' Set the display position of the columns, this is for owner draw opertion and DB binded display
        oBand.Columns.Item("VATCode").Header.VisiblePosition = 0
        oBand.Columns.Item("VATRate").Header.VisiblePosition = 1
        oBand.Columns.Item("Goods").Header.VisiblePosition = 2
        oBand.Columns.Item("VAT").Header.VisiblePosition = 3

        ' The headers are disabled below; this keeps their text in the normal window colour
        ' instead of greyed.
        oBand.Columns.Item("VAT").Header.Appearance.ForeColorDisabled = SystemColors.WindowText
        oBand.Columns.Item("VATRate").Header.Appearance.ForeColorDisabled = SystemColors.WindowText
        oBand.Columns.Item("Goods").Header.Appearance.ForeColorDisabled = SystemColors.WindowText
        oBand.Columns.Item("VATCode").Header.Appearance.ForeColorDisabled = SystemColors.WindowText

        oBand.Columns.Item("VATCode").Header.Enabled = False
        oBand.Columns.Item("VATRate").Header.Enabled = False
        oBand.Columns.Item("Goods").Header.Enabled = False
        oBand.Columns.Item("VAT").Header.Enabled = False

        oBand.Columns.Item("Goods").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
        oBand.Columns.Item("VAT").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
        oBand.Columns.Item("VATRate").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right

        oBand.Columns.Item("Goods").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
        oBand.Columns.Item("VAT").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
        oBand.Columns.Item("VATRate").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right


        ' set up format string for the display of the values' number formatting
        oBand.Columns.Item("Goods").Format = INV_VALUE_FORMAT
        oBand.Columns.Item("VAT").Format = INV_VALUE_FORMAT
        oBand.Columns.Item("VATRate").Format = "#,##0.00 ;#,##0.00-"

        ' Set up column headers
        oBand.Columns.Item("VATCode").Header.Caption = "Code"
        oBand.Columns.Item("VATRate").Header.Caption = "Rate"
        oBand.Columns.Item("Goods").Header.Caption = "Goods"
        oBand.Columns.Item("VAT").Header.Caption = "VAT"

        oBand = Nothing

        ' Remove the cell and row borders of the grid
        grdVATSummary.DisplayLayout.Override.BorderStyleCell = UIElementBorderStyle.None
        grdVATSummary.DisplayLayout.Override.BorderStyleRow = UIElementBorderStyle.None


        RowFilters()


    End Sub

#End Region

    '--------------------------------------------------------------------------------------
    '                               END Invoicing Procedures
    '--------------------------------------------------------------------------------------


End Class
