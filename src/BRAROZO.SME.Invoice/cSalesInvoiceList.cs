/*
 * Fills a list of sales invoices from QueryLibInvoice queries and finds invoices in it by
 * customer, net value and date. Every Populate overload runs one query, hands the reader to
 * PopulateDetails and then closes the reader if it is still open; a null reader leaves the list
 * unchanged. PopulateDetails turns each row into a cSalesInvoice and appends it, so calling
 * Populate twice adds the rows twice. The indexers scan the filled list in order and return the
 * first match.
 */
#region References

using System;
using System.Collections;
using System.Data.OleDb;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Functions;
using BRAROZO.SME.Invoice;

#endregion

namespace BRAROZO.SME.Invoice
{
    #region cSalesInvoiceList

    public class cSalesInvoiceList : cTransactionList
    {
        #region Populate methods

        /// <summary>
        /// The populate method to return the customer Opening Balances
        /// </summary>
        /// <param name="connectBroker"></param>
        /// <param name="openingBalanceType">The Opening Balance Type</param>
        public void Populate(string connectBroker, InvoiceType openingBalanceType)
        {
            // Loads the opening balances of the given type.
            OleDbDataReader objReader;
            objReader = QueryLibInvoice.SelectOpeningBalances(connectBroker, openingBalanceType);
            if (objReader != null)
                this.PopulateDetails(connectBroker, objReader);
            if (objReader != null)
                if (!objReader.IsClosed) objReader.Close();
        }

        /// <summary>
        /// Populate the collection from the customer invoice list.
        /// </summary>
        /// <param name="connectBroker">cnnStr: the connection string</param>
        public void Populate(string connectBroker)
        {
            // Loads the sales invoices returned by the unfiltered SelectSalesInvoices query.
            OleDbDataReader objReader;
            objReader = QueryLibInvoice.SelectSalesInvoices(connectBroker);
            if (objReader != null)
                this.PopulateDetails(connectBroker, objReader);
            if (objReader != null)
                if (!objReader.IsClosed) objReader.Close();
        }

        /// <summary>
        /// Populate the collection from the customer invoice list.
        /// </summary>
        /// <param name="connectBroker">Connection String</param>
        /// <param name="selectedChoice">Available Date Choices: Current, Last, Total</param>
        /// <param name="currentPeriodNumber">PID of the current accounting period</param>
        /// <param name="startPeriodNumber">PID of the start accounting period</param>
        /// <param name="endPeriodNumber">PID of the end accounting period</param>
        /// <param name="startDate">Start date for the customer invoice list entry</param>
        /// <param name="endDate">End date for the customer invoice list entry</param>
        public void Populate(string connectBroker, DateRangeChoice selectedChoice, int currentPeriodNumber,
            int startPeriodNumber, int endPeriodNumber, DateTime startDate, DateTime endDate)
        {
            // The date choice, period numbers and dates are passed unchanged to the query, which
            // picks the range.
            OleDbDataReader objReader = QueryLibInvoice.SelectSalesInvoices(connectBroker, selectedChoice, currentPeriodNumber,
                startPeriodNumber, endPeriodNumber, startDate, endDate);
            if (objReader != null)
                this.PopulateDetails(connectBroker, objReader);
            if (objReader != null)
                if (!objReader.IsClosed) objReader.Close();
        }

        /// <summary>
        /// The flag is passed unchanged to SelectSalesInvoices.
        /// </summary>
        public void Populate(string connectBroker, bool NoPeriodID)
        {
            OleDbDataReader objReader;
            objReader = QueryLibInvoice.SelectSalesInvoices(connectBroker, NoPeriodID);
            if (objReader != null)
                this.PopulateDetails(connectBroker, objReader);
            if (objReader != null)
                if (!objReader.IsClosed) objReader.Close();
        }

        /// <summary>
        /// Populate the collection from the customer invoice list.
        /// </summary>
        /// <param name="connectBroker">Connection String</param>
        /// <param name="nCustomerID">The customer ID: Retrieve customer invoice for this customer only</param>
        public void Populate(string connectBroker, int nCustomerID)
        {
            OleDbDataReader objReader = QueryLibInvoice.SelectSalesInvoices(connectBroker, nCustomerID);
            if (objReader != null)
                this.PopulateDetails(connectBroker, objReader);
            if (objReader != null)
                if (!objReader.IsClosed) objReader.Close();
        }

        /// <summary>
        /// Filters by customer, the exclusion flag and the current period, all handled by the
        /// query.
        /// </summary>
        public void Populate(string connectBroker, int CustomerID, bool ExcludeCreditNotesQuotesOngoing,
            int CurrentPeriod)
        {
            OleDbDataReader objReader = QueryLibInvoice.SelectSalesInvoices(connectBroker, CustomerID,
                ExcludeCreditNotesQuotesOngoing, CurrentPeriod);
            if (objReader != null)
                this.PopulateDetails(connectBroker, objReader);
            if (objReader != null)
                if (!objReader.IsClosed) objReader.Close();
        }

        /// <summary>
        /// The bool only selects this overload over Populate(string); its value is not read. Rows
        /// come from the statement report query.
        /// </summary>
        public void Populate(bool Statement, string connectBroker)
        {
            OleDbDataReader objReader = QueryLibInvoice.SelectStatementReport(connectBroker);
            if (objReader != null)
                this.PopulateDetails(connectBroker, objReader);
            if (objReader != null)
                if (!objReader.IsClosed) objReader.Close();
        }

        /// <summary>
        /// Statement report rows for a run date limited by a start and end date.
        /// </summary>
        public void Populate(string connectBroker, DateTime runDate, DateTime startDate, DateTime endDate)
        {
            OleDbDataReader objReader = QueryLibInvoice.SelectStatementReport(connectBroker, runDate, startDate, endDate);
            if (objReader != null)
                this.PopulateDetails(connectBroker, objReader);
            if (objReader != null)
                if (!objReader.IsClosed) objReader.Close();
        }

        /// <summary>
        /// Statement report rows for a run date limited by a start and end period.
        /// </summary>
        public void Populate(string connectBroker, DateTime runDate, int startPeriod, int endPeriod)
        {
            OleDbDataReader objReader = QueryLibInvoice.SelectStatementReport(connectBroker, runDate, startPeriod, endPeriod);
            if (objReader != null)
                this.PopulateDetails(connectBroker, objReader);
            if (objReader != null)
                if (!objReader.IsClosed) objReader.Close();
        }

        /// <summary>
        /// Fills the transaction from the database
        /// </summary>
        /// <param name="connectBroker">Connects to the data source</param>
        /// <param name="objReader">the instantiated data source</param>
        private void PopulateDetails(string connectBroker, OleDbDataReader objReader)
        {
            // Builds one cSalesInvoice per row; a row that fails to parse is written to the
            // console and its error thrown out of Populate, with the rows before it in the list.
            cSalesInvoice objTrans;
            ArrayList arrCheckObject = new ArrayList();
            cNote objNote = null;
            if (objReader != null)
                while (objReader.Read())
                {
                    try
                    {
                        // Each invoice gets only the connection string, not a connection or
                        // transaction.
                        objTrans = new cSalesInvoice(connectBroker);
                        objTrans.Ongoing = bool.Parse(objReader[Resource.Ongoing].ToString());
                        objTrans.Recurring = bool.Parse((objReader[Resource.Recurring].ToString()));
                        objTrans.InvoiceID = int.Parse(objReader[Resource.InvoiceID].ToString());
                        objTrans.BasePaid = double.Parse(objReader[Resource.BasePaid].ToString());
                        objTrans.BaseInvoiceNet = double.Parse(objReader[Resource.BaseTotalNet].ToString());
                        objTrans.BaseVatTotal = double.Parse(objReader[Resource.BaseTotalVAT].ToString());
                        objTrans.BaseInvoiceTotal = double.Parse(objReader[Resource.BaseTotalGross].ToString());
                        objTrans.ConvRate = double.Parse(objReader[Resource.ConvRate].ToString());
                        objTrans.TransDate = DateTime.Parse(objReader[Resource.TransDate].ToString());
                        objTrans.Status = int.Parse(objReader[Resource.Status].ToString());
                        objTrans.CurrCode.CurrencyCode = (objReader[Resource.CurrCode].ToString());
                        // Reading Contact creates an empty cCustomer on the new invoice, so only
                        // its ID is set here; the customer is not loaded.
                        objTrans.Contact.ContactID = int.Parse(objReader[Resource.ContactID].ToString());
                        // Unlike cSalesInvoice.Refresh, only the SalesTrans column is read here.
                        objTrans.TransactionNumber = int.Parse(objReader[Resource.SalesTrans].ToString());
                        objTrans.Reference = objReader[Resource.Reference].ToString();
                        objTrans.UserRef = objReader[Resource.UserRef].ToString();
                        objTrans.Type = int.Parse(objReader[Resource.Type].ToString());
                        objTrans.SubType = int.Parse(objReader[Resource.SubType].ToString());
                        objTrans.BatchRef = objReader[Resource.BatchRef].ToString();
                        objTrans.PeriodID = int.Parse(objReader[Resource.PeriodID].ToString());
                        try
                        {
                            // The note gets the body only, no title. Reading Narrative on this
                            // invoice first runs its narrative query for the InvoiceID just set,
                            // then the body is added; a failure here is printed and the row is
                            // still kept.
                            objNote = new cNote();
                            objNote.Narrative = objReader[Resource.NarrativeBody].ToString();
                            objTrans.Narrative.Add(objNote);
                        }
                        catch (Exception e)
                        {
                            Console.WriteLine(e.Message);
                        }
                        try
                        {
                            // A null LastChange keeps the default value; a parse failure is
                            // printed and the row is still kept.
                            if (objReader[Resource.LastChange] != DBNull.Value)
                                objTrans.LastChange = DateTime.Parse((objReader[Resource.LastChange].ToString()));
                        }
                        catch (Exception e)
                        {
                            Console.WriteLine(e.Message);
                        }

                        this.Add(objTrans);
                        arrCheckObject.Add(objTrans);
                    }
                    catch (Exception e)
                    {
                        Console.WriteLine(e.Message);
                        throw;
                    }
                }
            if (objReader != null)
                if (!objReader.IsClosed) objReader.Close();
        }

        #endregion

        #region Indexers

        /// <summary>
        /// Returns the first invoice whose contact ID, net value and date all match, or null. The
        /// double and DateTime comparisons are exact: 100.0 does not match 100.001, and a date with
        /// a time of day does not match the same date at midnight.
        /// </summary>
        public cSalesInvoice this[int contactID, double NetValue, DateTime transDate]
        {
            get
            {
                for (int i = 0; i < Count; i++)
                {
                    if ((((cSalesInvoice) this[i]).Contact.ContactID == contactID) &&
                        (((cSalesInvoice) this[i]).BaseInvoiceNet == NetValue) &&
                        (((cSalesInvoice) this[i]).TransDate == transDate))
                        return (cSalesInvoice) this[i];
                }
                return null;
            }
        }

        /// <summary>
        /// Same search as the ID indexer but matches on the contact's Code, which is only set if
        /// the Contact object was filled in.
        /// </summary>
        public cSalesInvoice this[string contactCode, double NetValue, DateTime transDate]
        {
            get
            {
                for (int i = 0; i < Count; i++)
                {
                    if ((((cSalesInvoice) this[i]).Contact.Code == contactCode) &&
                        (((cSalesInvoice) this[i]).BaseInvoiceNet == NetValue) &&
                        (((cSalesInvoice) this[i]).TransDate == transDate))
                        return (cSalesInvoice) this[i];
                }
                return null;
            }
        }

        #endregion
    }

    #endregion
}
