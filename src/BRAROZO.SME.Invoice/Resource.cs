using System;

namespace BRAROZO.SME.Invoice
{
    /// <summary>
    ///  Resources for Invoice Object
    /// </summary>
    public class Resource
    {
        #region Constructor

        /// <summary>
        /// Constructor Function
        /// </summary>
        public Resource()
        {
        }

        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string InvoiceID { get { return "InvoiceID"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string ContactID { get { return "ContactID"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string TransDate { get { return "TransDate"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string UserRef { get { return "UserRef"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string Reference { get { return "Reference"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string BatchRef { get { return "BatchRef"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string Type { get { return "Type"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string SubType { get { return "SubType"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string BasePaid { get { return "BasePaid"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string BaseTotalNet { get { return "BaseTotalNet"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string BaseTotalVAT { get { return "baseTotalVAT"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string BaseTotalGross { get { return "BaseTotalGross"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string ConvRate { get { return "ConvRate"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string Status { get { return "Status"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string PurchTrans { get { return "PurchTrans"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string SalesTrans { get { return "SalesTrans"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string CurrCode { get { return "CurrCode"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string Recurring { get { return "Recurring"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string Ongoing { get { return "Ongoing"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string MaxInvoiceID { get { return "MaxInvoiceID"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string PeriodID { get { return "PeriodID"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string Matched { get { return "Matched"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string LastChange { get { return "LastChange"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string VatCodeID { get { return "VatCodeID"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string Printed { get { return "Printed"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string InvoiceRef { get { return "InvoiceReference"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string InvoiceStatus { get { return "InvoiceStatus"; } }
        /// <summary>
        /// Property addressed Function
        /// </summary>
        public static string NarrativeBody { get { return "Body"; } }

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string InsertInvoice { get { return "qryInsertIntoInvoice"; } } 
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string UpdateInvoice { get { return "qryUpdateInvoice"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectMaxInvoice { get { return "qrySelectMaxInvoiceID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectPurchaseInvoicesAll { get { return "qrySelectPurchaseInvoiceAll"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectPurchaseInvoicesByPeriodId { get { return "qrySelectPurchaseInvoiceByPeriodId"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectPurchaseInvoicesByPeriodRange { get { return "qrySelectPurchaseInvoiceByPeriodRange"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectPurchaseInvoicesByDateRange { get { return "qrySelectPurchaseInvoiceByDateRange"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectPurchaseInvoicesNoPeriodID { get { return "qrySelectPurchaseInvoicesNoPeriodID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectPurchaseInvoicesbyContact { get { return "qrySelectPurchaseInvoiceByContactID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectPurchaseInvoiceByContactIDExcludeCreditNotesAndCancelations { get { return "qrySelectPurchaseInvoiceByContactIDNotCN"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectPurchaseInvoice { get { return "qrySelectPurchaseInvoiceByInvoiceID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectSalesInvoicesAllPosted { get { return "qrySelectSalesInvoicesAllPosted"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectSalesInvoicesAll { get { return "qrySelectSalesInvoicesAll"; } }

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectSalesInvoicesByDateRange { get { return "qrySelectSalesInvoicesByDateRange"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectSalesInvoicesByPeriodId { get { return "qrySelectSalesInvoicesByPeriodId"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectSalesInvoicesByPeriodRange { get { return "qrySelectSalesInvoicesByPeriodRange"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectOpeningBalances { get { return "qrySelectOpeningBalances"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectSalesInvoicesNoPeriodID { get { return "qrySelectSalesInvoicesNoPeriodID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectInvoicesByType { get { return "qrySelectInvoicesByType"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectUnpostedOnGoingInvoices { get { return "qrySelectUnpostedOnGoingInvoices"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectUnpostedRecurringInvoices { get { return "qrySelectUnpostedRecurringInvoices"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectSalesInvoicesbyContact { get { return "qrySelectSalesInvoiceByContactID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectSalesInvoiceByContactIDExcludeCreditNotesAndCancelations { get { return "qrySelectSalesInvoiceByContactIDNotCN"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectTradeServiceInvoice { get { return "qrySelectTradeServiceInvoiceByInvID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectSalesInvoice { get { return "qrySelectSalesInvoiceByInvoiceID"; } }

        /// <summary>
        /// Select daybook information for transactions
        /// </summary>
        public static string SelectSalesDaybookInvoices { get { return "qrySelectSalesDaybookInvoices"; } }
        /// <summary>
        /// Select daybook information for transactions
        /// </summary>
        public static string SelectPurchaseDaybookInvoices { get { return "qrySelectPurchaseDaybookInvoices"; } }
        /// <summary>
        /// Select list of invoice transactions to show statement
        /// </summary>
        public static string SelectStatement { get { return "qrySelectStatementReport"; } }
        /// <summary>
        /// Select list of invoice transactions to show statement
        /// </summary>
        public static string SelectStatementDateRange { get { return "qrySelectStatementReportDateRange"; } }

        /// <summary>
        /// Select list of invoice transactions to show statement
        /// </summary>
        public static string SelectStatementPeriodRange { get { return "qrySelectStatementReportPeriodRange"; } }

        //parameters
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramContactID { get { return "pnContactID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramTransDate { get { return "pdtTransDate"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramUserRef { get { return "psUserRef"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramReference { get { return "psReference"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramType { get { return "pnType"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramSubType { get { return "pnSubType"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramBasePaid { get { return "pcurBasePaid"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramBaseTotalNet { get { return "pcurBaseTotalNet"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramBaseTotalVAT { get { return "pcurBaseTotalVAT"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramBaseTotalGross { get { return "pcurBaseTotalGross"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramConvRate { get { return "pcurConvRate"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramStatus { get { return "pnStatus"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramPurchTrans { get { return "pnPurchTrans"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramSalesTrans { get { return "pnSalesTrans"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramCurrCode { get { return "psCurrCode"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramRecurring { get { return "pboolRecurring"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramOngoing { get { return "pboolOngoing"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramLastChange { get { return "pdtLastChange"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramVatCodeID { get { return "pnVatCodeID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramInvoiceID { get { return "pnInvoiceID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramPeriodID { get { return "pnPeriodID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramMinPeriodID { get { return "pnMinPeriodID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramMaxPeriodID { get { return "pnMaxPeriodID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramMatched { get { return "pboolMatched"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramInvType { get { return "pnType"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramInvSubType { get { return "pnSubType"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramInvPurchaseType { get { return "pnPurchaseType"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramStartPeriod { get { return "pnStartPeriod"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramEndPeriod { get { return "pnEndPeriod"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramCurrentPeriod { get { return "pnCurrentPeriod"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramStartTM { get { return "pdtStartTM"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramEndTM { get { return "pdtEndTM"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramStartDate { get { return "pdtStartDate"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramEndDate { get { return "pdtEndDate"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramRunDate { get { return "pdtRunDate"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramDatePeriodStart { get { return "pdtDatePeriodStart"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramDatePeriodEnd { get { return "pdtDatePeriodEnd"; } }

        //InvoiceLine

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string InvoiceLine { get { return "InvoiceLine"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string NominalID { get { return "NominalID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string BaseNet { get { return "BaseNet"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string BaseVat { get { return "BaseVat"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string BaseGross { get { return "BaseGross"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string VATCode { get { return "VATCode"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string VATRate { get { return "VATRate"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string IndCode { get { return "IndCodeID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string InsertInvoiceLine { get { return "qryInsertIntoInvoiceLine"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string UpdateInvoiceLine { get { return "qryUpdateInvoiceLine"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectInvoiceLinesAll { get { return "qrySelectInvoiceLinesAll"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectInvoiceLinesByInvoice { get { return "qrySelectInvoiceLinesByInvoiceID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectInvoiceLine { get { return "qrySelectInvoiceLineSingle"; } }
        /// <summary>
        /// Stored procedure to Delete the invoice line from the database
        /// </summary>
        public static string DeleteInvoiceLine { get { return "qryDeleteInvoiceLine"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string DeleteInvoice { get { return "qryDeleteInvoice"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// Stored procedure to Delete the row from the SalesDetail table in the database
        /// </summary>
        public static string DeleteSalesDetailByInvoiceID { get { return "qryDeleteFromSalesDetailByInvoiceID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// Stored procedure to Delete the rows from the InvoiceLine table in the database
        /// </summary>
        public static string DeleteInvoiceLinesByInvoiceID { get { return "qryDeleteFromInvoiceLinesByInvoiceID"; } }

        //parameters

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramInvoiceLine { get { return "pnInvoiceLine"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramNominalID { get { return "pnNominalID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramBaseNet { get { return "pcurBaseNet"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramBaseVat { get { return "pcurBaseVat"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramBaseGross { get { return "pcurBaseGross"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramVATCode { get { return "pnVATCode"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramVATRate { get { return "pdblVATRate"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramIndCodeID { get { return "pnIndCodeID"; } }
        //SalesHeader

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string InvoiceNumber { get { return "InvNum"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string InvoiceReference { get { return "InvRef"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string DiscountCode { get { return "DiscCode"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string DiscountDays { get { return "DiscDays"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string DiscountAmount { get { return "DiscAmount"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string InvoiceType { get { return "InvType"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string DeliveryAddressID { get { return "DelAddID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string DelAddressName { get { return "DelName"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string DelAddress1 { get { return "DelAddress1"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string DelAddress2 { get { return "DelAddress2"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string DelAddress3 { get { return "DelAddress3"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string DelAddressTown { get { return "DelTown"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string DelAddressCounty { get { return "DelCounty"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string DelAddressPostCode { get { return "DelPostCode"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string DelAddressCountry { get { return "DelCountry"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string LedgerTransNum { get { return "LedgerTransNo"; } }

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string InsertSalesHeader { get { return "qryInsertIntoSalesHeader"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string UpdateSalesHeader { get { return "qryUpdateSalesHeader"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectSalesTransAll { get { return "qrySelectSalesTransAll"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectSalesTransByContact { get { return "qrySelectSalesTransByContactID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectSalesTransByInvoice { get { return "qrySelectSalesTransByInvoiceID"; } }

        //parameters
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramInvoiceNumber { get { return "pnInvNum"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramInvoiceReference { get { return "psInvRef"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramDiscountCode { get { return "psDiscCode"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramDiscountDays { get { return "pnDiscDays"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramDiscountAmount { get { return "pcurDiscAmount"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramInvoiceType { get { return "psInvType"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramDeliveryAddressID { get { return "pnDelAddID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramDelName { get { return "psDelName"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramDelAddress1 { get { return "psDelAddress1"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramDelAddress2 { get { return "psDelAddress2"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramDelAddress3 { get { return "psDelAddress3"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramDelTown { get { return "psDelTown"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramDelCounty { get { return "psDelCounty"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramDelPostCode { get { return "psDelPostCode"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramDelCountry { get { return "psDelCountry"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramLedgerTransNo { get { return "pnLedgerID"; } }

        //SalesDetail

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string StockID { get { return "StockID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string StockCode { get { return "StockCode"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string Description { get { return "Desc"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string Price { get { return "Price"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string Quantity { get { return "Quantity"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string Units { get { return "Units"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string TotalDiscount { get { return "TotalDisc"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string DPPrices { get { return "DPPrices"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string DPQuant { get { return "DPQuant"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string BinID { get { return "BinID"; } }

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string InsertSalesDetail { get { return "qryInsertIntoSalesDetail"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string UpdateSalesDetail { get { return "qryUpdateSalesDetail"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectSalesLinesByInvoiceID { get { return "qrySelectSalesInvoiceLinesByInvoiceID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectManualLinesByInvoiceID { get { return "qrySelectManualInvoiceLinesByInvoiceID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectSalesLine { get { return "qrySelectSalesInvoiceLineSingle"; } }
        //parameters
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramStockID { get { return "pnStockID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramStockCode { get { return "psStockCode"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramDescription { get { return "psDesc"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramPrice { get { return "pcurPrice"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramQuantity { get { return "pnQuantity"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramUnits { get { return "psUnits"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramTotalDiscount { get { return "pcurTotalDisc"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramDPPrices { get { return "pnDPPrices"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramDPQuant { get { return "pnDPQuant"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramBinID { get { return "pnBinID"; } }
        
        //Receipts

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string ReceiptID { get { return "ReceiptID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string BankID { get { return "Bank"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string BaseValue { get { return "BaseValue"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string BaseDiscount { get { return "BaseDiscount"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string NomLedgNo { get { return "NomLedgNum"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string PaymentNo { get { return "PaymentNo"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string MaxReceipt { get { return "MaxReceiptID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string PaySlipNo { get { return "PaySlipNo"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string PaySlipIntNo { get { return "PaySlipIntNo"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string DiscountValue { get { return "DiscountValue"; } }

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string InsertReceipts { get { return "qryInsertIntoReceipts"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string UpdateReceipt { get { return "qryUpdateReceipt"; } }

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string DeleteReceipt { get { return "qryDeleteReceipt"; } }

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string DeleteRemittance { get { return "qryDeleteRemittance"; } }

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectMaxReceipt { get { return "qrySelectMaxReceiptID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectReceipt { get { return "qrySelectReceiptAll"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectReceiptByContactCode { get { return "qrySelectReceiptByContactCode"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectReceiptByContactID { get { return "qrySelectReceiptByContactID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectReceiptByDateRange { get { return "qrySelectReceiptByDateRange"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectReceiptByLedger { get { return "qrySelectReceiptByLedgerID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectReceiptByID { get { return "qrySelectReceiptByReceiptID"; } }
        //parameters
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramReceiptID { get { return "pnReceiptID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramBankID { get { return "pnBank"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramBaseValue { get { return "pcurBaseValue"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramBaseDiscount { get { return "pcurBaseDiscount"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramNomLedgNo { get { return "pnNomLedgNum"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramPaymentNo { get { return "pnPaymentNo"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramPaySlipNo { get { return "psPaySlipNo"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramPaySlipIntNo { get { return "pnPaySlipIntNo"; } }

        //Remittance

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string RemittanceID { get { return "RemittanceID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string Outstanding { get { return "Outstanding"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string TotalOutstanding { get { return "TotalOutstanding"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string PaidToDate { get { return "PaidToDate"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string Remaining { get { return "Remaining"; } }        
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string LedgTransNo { get { return "LedgerTransNo"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string MaxRemittance { get { return "MaxRemittanceID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string RemittanceNo { get { return "RemittanceNo"; } }

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string InsertRemittance { get { return "qryInsertIntoRemittance"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string UpdateRemittance { get { return "qryUpdateRemittance"; } }

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectMaxRemittance { get { return "qrySelectMaxRemittanceID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectRemittance { get { return "qrySelectRemittanceAll"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectRemittanceExcludingPrinted { get { return "qrySelectRemittanceExcludingPrinted"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectRemittanceByContactCode { get { return "qrySelectRemittanceByContactCode"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectRemittanceByContactID { get { return "qrySelectRemittanceByContactID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectRemittanceByDateRangeExcludingPrinted { get { return "qrySelectRemittanceByDateRangeExcludingPrinted"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectRemittanceByPeriodRangeExcludingPrinted { get { return "qrySelectRemittanceByPeriodRangeExcludingPrinted"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectRemittanceByLedger { get { return "qrySelectRemittanceByLedgerID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectRemittanceByID { get { return "qrySelectRemittanceByRemittanceID"; } }
        //parameters
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramRemittanceID { get { return "pnRemittanceID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramLedgerID { get { return "pnLedgerID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramOutstanding { get { return "pcurOutstanding"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramPaidToDate { get { return "pcurPaidToDate"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramRemaining { get { return "pcurRemaining"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramDiscountValue { get { return "pcurDiscountValue"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramLedgTransNo { get { return "pcurLedgerTransNo"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramMinDate { get { return "pdtMinDate"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramMaxDate { get { return "pdtMaxDate"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramRemittanceNo { get { return "pnRemittanceNo"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramPrinted { get { return "pbPrinted"; } }

        //Quote
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string QuoteID { get { return "QuoteID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string MaxQuoteID { get { return "MaxQuoteID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string QuoteLine { get { return "QuoteLine"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string QuoteRef { get { return "QuoteRef"; } }
        //parameters
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramQuoteID { get { return "pnQuoteID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramQuoteLine { get { return "pnQuoteLine"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramQuoteRef { get { return "psQuoteRef"; } }

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectQuote { get { return "qrySelectQuote"; } }

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectQuotes { get { return "qrySelectQuotes"; } }

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectQuoteByContactID { get { return "qrySelectQuoteByContact"; } }

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectMaxQuote { get { return "qrySelectMaxQuoteID"; } }

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectQuoteLines { get { return "qrySelectQuoteLines"; } }

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectQuoteLine { get { return "qrySelectQuoteLine"; } }

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string UpdateQuote { get { return "qryUpdateQuote"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string InsertQuote { get { return "qryInsertQuote"; } }

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string InsertQuoteHeader { get { return "qryInsertQuoteHeader"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string UpdateQuoteHeader { get { return "qryUpdateQuoteHeader"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string InsertQuoteLine { get { return "qryInsertQuoteLine"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string UpdateQuoteLine { get { return "qryUpdateQuoteLine"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string InsertQuoteDetail { get { return "qryInsertQuoteDetail"; } }

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string UpdateQuoteDetail { get { return "qryUpdateQuoteDetail"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string DeleteQuote { get { return "qryDeleteQuote"; } }

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string DeleteQuoteLine { get { return "qryDeleteQuoteLine"; } }

        /// <summary>
        /// Message shown when an invoice cannot be printed as part of a batch
        /// </summary>
        public readonly static string MsgInvoiceCannotBeBatchPrint = "Sales Trading Invoices of type OnGoing, Recurring or Quotation cannot be printed by clicking on 'Print Batch'. \n Please click on 'Print Invoice'";

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectInvoiceNarrative { get { return "qrySelectInvoiceNarrative"; } }

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SaveInvoiceNarrative { get { return "qryInsertIntoInvoiceNarrative"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SaveReceiptNarrative { get { return "qryInsertIntoReceiptNarrative"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SaveRemittanceNarrative { get { return "qryInsertIntoRemittanceNarrative"; } }

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectBankRecsByNomID { get { return "qrySelectBankReconciliationsByNominalID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectBankRecsDrillDown { get { return "qrySelectBankRecDrillDownRecs"; } }

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectBankRecsByNomIDGrouped { get { return "qrySelectBankRecsByNomIDGrouped"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string SelectBankRecByLedgerID { get { return "qrySelectBankReconciliationsByLedgerID"; } }

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string UpdateBankRec { get { return "qryUpdateBankReconciliation"; } }

        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string LedgerID { get { return "LedgerID"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string Reconciled { get { return "Reconciled"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string TransType { get { return "TransType"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string paramReconciled { get { return "pboolReconciled"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string LedgerRef { get { return "LedgerRef"; } }
        /// <summary>
        /// Store properties to be called on by the stored procedures in the database
        /// </summary>
        public static string BaseAmount { get { return "BaseAmount"; } }
    
        
        #endregion Store procedures
    }

}
