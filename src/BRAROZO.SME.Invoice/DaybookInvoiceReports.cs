/*
 * Loads daybook invoice rows for either the sales or the purchase ledger into a DataTable as soon
 * as the object is constructed. The constructor calls SetSalesDaybookInvoicesDataSet, which gets
 * an adapter from SelectDaybookInvoices and fills a new table from it. That adapter is built
 * around one of two fixed SQL queries. The DataTable property then exposes the filled table. Each
 * row is one invoice line joined with its invoice header, contact code, nominal analysis code,
 * optional narrative and nominal ledger transaction, ordered by InvoiceID.
 */
using System;
using System.Data;
using System.Data.OleDb;

namespace BRAROZO.SME.Invoice
{

	public class DaybookInvoiceReports
	{
		/// <summary>
		/// Enum enumerates the types of daybook ledger for a daybook invoice		
		/// </summary>
		public enum DaybookLedger
		{
			DaybookLedger_Sales = 0,
			DaybookLedger_Purchase = 1,			
		}

		/// <summary>
		/// Starts empty; the constructor always swaps in the table it fills, and the DataTable
		/// setter can replace it afterwards.
		/// </summary>
		private DataTable DayBookInvoices = new DataTable("DaybookInvoices");

		/// <summary>
		/// Returns the daybook invoices of the selected ledger.
		/// </summary>
		public DataTable DataTable
		{
			get { return DayBookInvoices; }
			set { DayBookInvoices = value; }
		}

		/// <summary>
		/// Initialize DayBookInvoice.
		/// </summary>
		public DaybookInvoiceReports(string connectString, DaybookLedger Ledger)
		{
			// The query runs here, so constructing the object hits the database; a connection or
			// query error from Fill escapes the constructor because nothing catches it.
			SetSalesDaybookInvoicesDataSet(connectString, Ledger);
		}

		private static OleDbDataAdapter SelectDaybookInvoices(string connectBroker, DaybookLedger Ledger)
		{
			OleDbDataAdapter objAdapter;
			OleDbCommand dbSel;

			// Sales rows link the invoice to the nominal ledger through SalesTrans and keep only
			// transaction types '1' and '2'. The tab at the end of the FROM string is the only
			// separator before WHERE, so removing it would merge the two clauses. Grouping by
			// every selected column folds identical rows produced by the joins into one.
			const string qrySelectSalesDaybookInvoices =
"SELECT tblInvoice.InvoiceID, tblInvoice.ContactID, tblContact.Code, tblInvoice.Type, tblInvoice.SubType, tblNominalLedger.TransType, tblInvoice.BaseTotalNet, tblInvoice.BaseTotalVAT, tblInvoice.BaseTotalGross, tblInvoice.TransDate, tblInvoice.Reference, tblInvoiceNarrative.Body, tblInvoice.PurchTrans, tblInvoice.SalesTrans, tblNominalLedger.BatchRef, tblInvoice.PeriodID, tblInvoiceLine.InvoiceLine, tblInvoiceLine.NominalID, tblNominalList.AnalysisCode1, tblInvoiceLine.VATCode, tblInvoiceLine.BaseNet, tblInvoiceLine.BaseVat, tblInvoiceLine.BaseGross " +
"FROM ((((tblInvoice INNER JOIN tblContact ON tblInvoice.ContactID=tblContact.ContactID) INNER JOIN tblInvoiceLine ON tblInvoice.InvoiceID=tblInvoiceLine.InvoiceID) INNER JOIN tblNominalList ON tblInvoiceLine.NominalID=tblNominalList.NominalID) LEFT JOIN tblInvoiceNarrative ON tblInvoice.InvoiceID=tblInvoiceNarrative.InvoiceID) INNER JOIN tblNominalLedger ON tblInvoice.SalesTrans=tblNominalLedger.TransNo\t" +
"WHERE tblNominalLedger.TransType In ('1','2') " +
"GROUP BY tblInvoice.InvoiceID, tblInvoice.ContactID, tblContact.Code, tblInvoice.Type, tblInvoice.SubType, tblNominalLedger.TransType, tblInvoice.BaseTotalNet, tblInvoice.BaseTotalVAT, tblInvoice.BaseTotalGross, tblInvoice.TransDate, tblInvoice.Reference, tblInvoiceNarrative.Body, tblInvoice.PurchTrans, tblInvoice.SalesTrans, tblNominalLedger.BatchRef, tblInvoice.PeriodID, tblInvoiceLine.InvoiceLine, tblInvoiceLine.NominalID, tblNominalList.AnalysisCode1, tblInvoiceLine.VATCode, tblInvoiceLine.BaseNet, tblInvoiceLine.BaseVat, tblInvoiceLine.BaseGross " +
"ORDER BY tblInvoice.InvoiceID";

			// Same shape as the sales query, but joined through PurchTrans and limited to type
			// '3'; BaseVat is reported as 0 for any line whose IndCodeID is -2, otherwise as the
			// stored line VAT.
			const string qrySelectPurchaseDaybookInvoices =
"SELECT tblInvoice.InvoiceID, tblInvoice.ContactID, tblContact.Code, tblInvoice.Type, tblInvoice.SubType, tblNominalLedger.TransType, tblInvoice.BaseTotalNet, tblInvoice.BaseTotalVAT, tblInvoice.BaseTotalGross, tblInvoice.TransDate, tblInvoice.Reference, tblInvoiceNarrative.Body, tblInvoice.PurchTrans, tblInvoice.SalesTrans, tblNominalLedger.BatchRef, tblInvoice.PeriodID, tblInvoiceLine.InvoiceLine, tblInvoiceLine.NominalID, tblNominalList.AnalysisCode1, tblInvoiceLine.VATCode, tblInvoiceLine.BaseNet, MAX(IIF([tblInvoiceLine.IndCodeID] = -2, 0, tblInvoiceLine.BaseVat)) as BaseVat, tblInvoiceLine.BaseGross " +
"FROM ((((tblInvoice INNER JOIN tblContact ON tblInvoice.ContactID=tblContact.ContactID) INNER JOIN tblInvoiceLine ON tblInvoice.InvoiceID=tblInvoiceLine.InvoiceID) INNER JOIN tblNominalList ON tblInvoiceLine.NominalID=tblNominalList.NominalID) LEFT JOIN tblInvoiceNarrative ON tblInvoice.InvoiceID=tblInvoiceNarrative.InvoiceID) INNER JOIN tblNominalLedger ON tblInvoice.PurchTrans=tblNominalLedger.TransNo\t" +
"WHERE tblNominalLedger.TransType In ('3') " +
"GROUP BY tblInvoice.InvoiceID, tblInvoice.ContactID, tblContact.Code, tblInvoice.Type, tblInvoice.SubType, tblNominalLedger.TransType, tblInvoice.BaseTotalNet, tblInvoice.BaseTotalVAT, tblInvoice.BaseTotalGross, tblInvoice.TransDate, tblInvoice.Reference, tblInvoiceNarrative.Body, tblInvoice.PurchTrans, tblInvoice.SalesTrans, tblNominalLedger.BatchRef, tblInvoice.PeriodID, tblInvoiceLine.InvoiceLine, tblInvoiceLine.NominalID, tblNominalList.AnalysisCode1, tblInvoiceLine.VATCode, tblInvoiceLine.BaseNet, BaseVat, tblInvoiceLine.BaseGross " +
"ORDER BY tblInvoice.InvoiceID";

			// Any value other than DaybookLedger_Sales, including an undefined integer cast to the
			// enum, selects the purchase query.
			if (Ledger == DaybookLedger.DaybookLedger_Sales)
				dbSel = new OleDbCommand(qrySelectSalesDaybookInvoices , new OleDbConnection(connectBroker));
			else
				dbSel = new OleDbCommand(qrySelectPurchaseDaybookInvoices , new OleDbConnection(connectBroker));
			
			dbSel.CommandType = CommandType.Text;

			// The connection is handed to the adapter unopened; DataAdapter.Fill opens a closed
			// connection for the fill and closes it again.
			objAdapter = new OleDbDataAdapter(dbSel);

			if (objAdapter != null)
				return objAdapter;
			else
				return null;
		}

		private void SetSalesDaybookInvoicesDataSet(string connectString, DaybookLedger Ledger)
		{
			DataTable dataTable = new DataTable("DaybookInvoices");
			OleDbDataAdapter dbAdapter = SelectDaybookInvoices(connectString, Ledger);

			if (dbAdapter != null)
				dbAdapter.Fill(dataTable);

			// A fresh table is assigned even when no adapter came back, leaving an empty
			// DaybookInvoices table rather than older rows.
			DayBookInvoices = dataTable;
		}
	}
}
