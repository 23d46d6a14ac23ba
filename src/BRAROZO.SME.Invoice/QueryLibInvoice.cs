/*
 * Builds OLE DB stored-procedure commands for invoices, purchase and sales transactions, quotes,
 * receipts, remittances, bank reconciliation and narratives, and returns what they produce as
 * readers or ids. Each method creates its own OleDbCommand, sets CommandType to StoredProcedure,
 * takes the query name and most parameter names from Resource, and passes the command to
 * dataLayer.ExecuteOLEReader, so the class keeps no state between calls. Select methods hand back
 * the reader only when it has columns (or, in a few, rows) and otherwise close it and return null.
 * Save methods choose an insert or an update query from a zero or non-zero id, and the
 * header-level saves follow an insert with a max-id query to learn the new id. Many methods come
 * in pairs: one passes connectBroker to the data layer, the other sets the caller's
 * OleDbConnection and OleDbTransaction on the command so that a sequence of saves can commit or
 * roll back together.
 */
using System;
using System.Data;
using System.Data.OleDb;

using BRAROZO.SME;
using BRAROZO.SME.Codes;

using BRAROZO.Core.DataAccess;

namespace BRAROZO.SME.Invoice
{
    /// <summary>
    /// Static helpers that run stored queries for invoices, quotes, receipts, remittances, bank
    /// reconciliation and notes. OLE DB binds parameters by position, not by name, so the order of
    /// each Parameters.Add call must match the parameter order of the query it feeds. Every reader
    /// returned here is open, and the caller must close it.
    /// </summary>
    internal class QueryLibInvoice
    {
        /// <summary>
        /// Returns an open reader on the invoice line, or null. Null means the data layer returned
        /// no reader, or the reader had no columns.
        /// </summary>
        static public OleDbDataReader SelectInvoiceLine(string connectBroker, int nInvoiceID, int nInvoiceLine)
        {
            OleDbDataReader dataRead;
            // A fresh command is built on every call and no Connection is set on it, so the data
            // layer receives only the command and connectBroker; this method never opens or closes
            // a connection itself.
            OleDbCommand dataCommand = new OleDbCommand();
            // With StoredProcedure, CommandText is the name of a saved query rather than SQL text,
            // so each Resource entry used as CommandText must name a query that exists in the
            // database.
            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.CommandText = Resource.SelectInvoiceLine;
            dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID.ToString());
            dataCommand.Parameters.Add(Resource.paramInvoiceLine, nInvoiceLine.ToString());
            // The data layer gets the untouched connectBroker string together with the prepared
            // command; whatever it returns, including null, is handled by the checks below.
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);

            // A reader with no columns is closed here and null is returned, so callers only ever
            // get null or a reader that has a result set.
            if (dataRead != null)
            {
                // FieldCount counts columns, not rows, so a request for a line that does not exist
                // still yields a reader with columns and is returned; the caller finds there is no
                // row only when its first Read returns false.
                if (dataRead.FieldCount > 0)
                    return dataRead;
                else
                {
                    // Closing here matters because the caller is about to receive null and
                    // therefore has no reader of its own to close.
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
            }
            // Reached only when the data layer returned no reader at all.
            return null;
        }

        /// <summary>
        /// Returns every sales line for the invoice as an open reader, or null under the same rules
        /// as SelectInvoiceLine.
        /// </summary>
        static public OleDbDataReader SelectInvoiceLines(string connectBroker, int nInvoiceID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // The query is chosen by invoice id alone, so the reader carries every sales line of
            // that invoice, in whatever order the saved query produces them.
            dataCommand.CommandText = Resource.SelectSalesLinesByInvoiceID;
            // A single positional parameter, sent as text; an id of 0 is sent as "0" like any
            // other value, with no special case here.
            dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID.ToString());
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);

            if (dataRead != null)
            {
                // Same column test as SelectInvoiceLine: an invoice with no lines still returns an
                // open reader whose first Read returns false, not null, so callers loop on Read
                // rather than test for null to detect an empty invoice.
                if (dataRead.FieldCount > 0)
                    return dataRead;
                else
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
            }
            return null;
        }

        /// <summary>
        /// Runs on a connection of its own built from connectBroker, not inside a transaction.
        /// </summary>
        static public OleDbDataReader SelectManualInvoiceLines(string connectBroker, int nInvoiceID)
        {
            // Passing null for both the connection and the transaction sends this call down the
            // connectBroker branch of the four-argument overload.
            return SelectManualInvoiceLines(connectBroker, null, null, nInvoiceID);
        }

        /// <summary>
        /// When oleConnection is given, the query runs on it and inside oleTransaction, so it can
        /// see rows the caller wrote in that transaction but has not committed. When it is null,
        /// connectBroker is used and the transaction is ignored.
        /// </summary>
        static public OleDbDataReader SelectManualInvoiceLines(string connectBroker, OleDbConnection oleConnection, OleDbTransaction oleTransaction, int nInvoiceID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.CommandText = Resource.SelectManualLinesByInvoiceID;
            // The parameter is added before Transaction and Connection are assigned; the order of
            // those property sets has no effect on binding, which depends only on the order of the
            // Add calls.
            dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID.ToString());
            // When a connection is passed and it has a transaction open, OleDbCommand requires
            // this to be that same transaction when it executes, so callers must pass the pair
            // together.
            dataCommand.Transaction = oleTransaction;
            dataCommand.Connection = oleConnection;

            // The choice of data-layer call depends only on whether a connection was passed. A
            // transaction passed without a connection has no effect.
            if (oleConnection != null)    
                dataRead = dataLayer.ExecuteOLEReader(dataCommand);
            else
                dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);

            if (dataRead != null)
            {
                // FieldCount rather than HasRows is tested, so on the transactional path an
                // invoice whose manual lines have not been written yet still comes back as an
                // open, empty reader.
                if (dataRead.FieldCount > 0)
                    return dataRead;
                else
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
            }
            return null;
        }

        /// <summary>
        /// selects all purchase transactions
        /// </summary>
        /// <param name="connectString">connection string</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectPurchaseTrans(string connectBroker)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // No parameters are added: the query returns every purchase invoice, and it is the
            // same query the NoPeriodID overload uses for false and the date-range overload uses
            // as its default.
            dataCommand.CommandText = Resource.SelectPurchaseInvoicesAll;
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                // The test is written the other way round from the line lookups above
                // (non-positive closes, otherwise return) but behaves the same: any reader with
                // columns is returned, even one with no rows.
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
                else
                    return dataRead;
            }
            else
                return null;
        }
        /// <summary>
        /// selects all purchase transactions
        /// </summary>
        /// <param name="selectedChoice"></param>
        /// <param name="currentPeriodNumber"></param>
        /// <param name="startPeriodNumber"></param>
        /// <param name="endPeriodNumber"></param>
        /// <param name="startDate"></param>
        /// <param name="endDate"></param>
        /// <param name="connectString">connection string</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectPurchaseTrans(string connectBroker, DateRangeChoice selectedChoice, int currentPeriodNumber, int startPeriodNumber,int endPeriodNumber, DateTime startDate, DateTime endDate)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;

            // Only the arguments belonging to the chosen case are sent; for example PeriodRange
            // sends startPeriodNumber then endPeriodNumber and ignores currentPeriodNumber,
            // startDate and endDate entirely.
            switch (selectedChoice)
            {
                case DateRangeChoice.CurrentPeriod:
                    dataCommand.CommandText = Resource.SelectPurchaseInvoicesByPeriodId;
                    // These parameter names are literals, not resource entries, but OLE DB matches
                    // parameters by position, so the order start then end is what counts.
                    dataCommand.Parameters.Add("pnPeriodId", currentPeriodNumber);
                    break;
                case DateRangeChoice.PeriodRange:
                    dataCommand.CommandText = Resource.SelectPurchaseInvoicesByPeriodRange;
                    // Start before end, matching the range query's parameter positions; swapping
                    // these two calls would hand the query its range in reverse.
                    dataCommand.Parameters.Add("pnStartPeriod", startPeriodNumber);
                    dataCommand.Parameters.Add("pnEndPeriod", endPeriodNumber);
                    break;
                case DateRangeChoice.DateRange:
                    dataCommand.CommandText = Resource.SelectPurchaseInvoicesByDateRange;
                    // Dates go in as DateTime values here, whereas SaveInvoice, SaveReceipt and
                    // SaveRemittance send their dates as long-date text built from the current
                    // culture.
                    dataCommand.Parameters.Add("pnStartDate", startDate);
                    dataCommand.Parameters.Add("pnEndDate", endDate);
                    break;
                // Any other DateRangeChoice value, including one cast from an int that names no
                // member, falls back to all purchase invoices and sends no parameters.
                default:
                    dataCommand.CommandText = Resource.SelectPurchaseInvoicesAll;
                    break;
            }

            // Executed the same way whichever query was picked; the command carries zero, one or
            // two parameters depending on the case taken above.
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// NoPeriodID true picks the query for invoices without a period. False returns all
        /// purchase invoices, the same as the one-argument overload.
        /// </summary>
        static public OleDbDataReader SelectPurchaseTrans(string connectBroker, bool NoPeriodID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            if (NoPeriodID)
                dataCommand.CommandText = Resource.SelectPurchaseInvoicesNoPeriodID;
            else
                dataCommand.CommandText = Resource.SelectPurchaseInvoicesAll;

            // Neither of the two queries takes parameters, so the command goes out with an empty
            // Parameters collection whichever branch was taken.
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
                else
                    return dataRead;
            }
            else
                return null;
        }
                
        /// <summary>
        /// selects purchase transactions by contact id
        /// </summary>
        /// <param name="connectString">connection string</param>
        /// <param name="nContactID">contact id</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectPurchaseTrans(string connectBroker, int nContactID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.CommandText = Resource.SelectPurchaseInvoicesbyContact;
            // The contact id is sent as text, for example 17 as "17", while the sales counterpart
            // SelectSalesInvoices(connectBroker, nContactID) sends the same kind of id as an int.
            dataCommand.Parameters.Add(Resource.paramContactID, nContactID.ToString());
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// ExcludeCreditNotes is not read. The query always excludes credit notes and
        /// cancellations, filtered by contact and by CurrentPeriod.
        /// </summary>
        static public OleDbDataReader SelectPurchaseTrans(string connectBroker, int ContactID, bool ExcludeCreditNotes, int CurrentPeriod)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.CommandText = Resource.SelectPurchaseInvoiceByContactIDExcludeCreditNotesAndCancelations;
            // ContactID is sent as text while CurrentPeriod goes in as an int, so the two
            // parameters of this query arrive with different .NET types and the provider converts
            // each to the query's declared type.
            dataCommand.Parameters.Add(Resource.paramContactID, ContactID.ToString());
            // The period must come after the contact id to match the query's parameter positions.
            dataCommand.Parameters.Add(Resource.paramPeriodID, CurrentPeriod);
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
                else
                    return dataRead;
            }
            else
                return null;
        }
        
        /// <summary>
        /// selects purchase invoice by invoice id
        /// </summary>
        /// <param name="connectString">connection string</param>
        /// <param name="nInvoiceID">invoice id</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectPurchaseInvoice(string connectBroker, int nInvoiceID)
        {
            // Null connection and transaction route the four-argument overload to its
            // connectBroker call.
            return SelectPurchaseInvoice(connectBroker, null, null, nInvoiceID);
        }

        /// <summary>
        /// Same connection and transaction rules as SelectManualInvoiceLines. Here the check reads
        /// the command's Connection, which was set just above.
        /// </summary>
        static public OleDbDataReader SelectPurchaseInvoice(string connectBroker,OleDbConnection oleConnection,OleDbTransaction oleTransaction, int nInvoiceID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.CommandText = Resource.SelectPurchaseInvoice;
            dataCommand.Connection = oleConnection;
            dataCommand.Transaction = oleTransaction;
            // Unlike most lookups in this class, the invoice id is added as an int rather than as
            // text.
            dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID);

            if (dataCommand.Connection != null)
                dataRead = dataLayer.ExecuteOLEReader(dataCommand);
            else
                dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);

            if (dataRead != null)
            {
                // A missing purchase invoice still yields a reader with columns, so callers on
                // either path must test the first Read, not null, to detect it.
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// selects invoice line by invoice id
        /// </summary>
        /// <param name="connectString">connection string</param>
        /// <param name="nInvoiceID">invoice id</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectPurchaseLines(string connectBroker, int nInvoiceID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // The query named here is SelectInvoiceLinesByInvoice; no purchase-specific query is
            // involved, so the lines returned are whatever that query selects for the given id.
            dataCommand.CommandText = Resource.SelectInvoiceLinesByInvoice;
            dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID.ToString());
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);

            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// selects all sales invoices
        /// </summary>
        /// <param name="connectString">connection string</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectSalesInvoices(string connectBroker, bool NoPeriodID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // Mirrors the purchase NoPeriodID overload: true reads the sales invoices without a
            // period, false reads all of them, and neither query takes parameters.
            if (NoPeriodID)
                dataCommand.CommandText = Resource.SelectSalesInvoicesNoPeriodID;
            else
                dataCommand.CommandText = Resource.SelectSalesInvoicesAll;

            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();
                    
                    return null;
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// selects all sales invoices
        /// </summary>
        /// <param name="connectString">connection string</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectSalesInvoices(string connectBroker)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // The same query as the false branch of the bool overload and the default case of the
            // date-range overload, so the three calls return the same rows.
            dataCommand.CommandText = Resource.SelectSalesInvoicesAll;

            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
                else
                    return dataRead;
            }
            else
                return null;
        }


        /// <summary>
        /// selects all sales invoices
        /// </summary>
        /// <param name="selectedChoice"></param>
        /// <param name="currentPeriodNumber"></param>
        /// <param name="startPeriodNumber"></param>
        /// <param name="endPeriodNumber"></param>
        /// <param name="startDate"></param>
        /// <param name="endDate"></param>
        /// <param name="connectString">connection string</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectSalesInvoices(string connectBroker, DateRangeChoice selectedChoice, int currentPeriodNumber, int startPeriodNumber, int endPeriodNumber, DateTime startDate, DateTime endDate)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;

            // Mirrors the purchase version case by case, using the same literal parameter names;
            // only the Resource query names differ between the two methods.
            switch (selectedChoice)
            {
                case DateRangeChoice.CurrentPeriod:
                    dataCommand.CommandText = Resource.SelectSalesInvoicesByPeriodId;
                    // One parameter only; startPeriodNumber, endPeriodNumber and both dates are
                    // not sent in this case.
                    dataCommand.Parameters.Add("pnPeriodId", currentPeriodNumber);
                    break;
                case DateRangeChoice.PeriodRange:
                    dataCommand.CommandText = Resource.SelectSalesInvoicesByPeriodRange;
                    // For example start 3 and end 6 sends 3 then 6; the query receives them in
                    // that order whatever their names.
                    dataCommand.Parameters.Add("pnStartPeriod", startPeriodNumber);
                    dataCommand.Parameters.Add("pnEndPeriod", endPeriodNumber);
                    break;
                case DateRangeChoice.DateRange:
                    dataCommand.CommandText = Resource.SelectSalesInvoicesByDateRange;
                    // The DateTime values are passed as objects, so no culture-dependent date text
                    // is built here, unlike the long-date strings sent by the save methods.
                    dataCommand.Parameters.Add("pnStartDate", startDate);
                    dataCommand.Parameters.Add("pnEndDate", endDate);
                    break;
                // Covers any value not matched above and sends no parameters, returning every
                // sales invoice.
                default:
                    dataCommand.CommandText = Resource.SelectSalesInvoicesAll;
                    break;
            }

            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;  
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// The InvoiceType value is passed to the query as a parameter.
        /// </summary>
        static public OleDbDataReader SelectOpeningBalances(string connectBroker,InvoiceType invType)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.CommandText = Resource.SelectOpeningBalances;
            // The enum value is added as it is, whereas SaveInvoiceLine and SaveQuoteLine cast
            // their indicator code to int before adding it.
            dataCommand.Parameters.Add("pnInvoiceType", invType);
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;  
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// selects sales invoices by contact id
        /// </summary>
        /// <param name="connectString">connection string</param>
        /// <param name="nContactID">contact id</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectSalesInvoices(string connectBroker, int nContactID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.CommandText = Resource.SelectSalesInvoicesbyContact;
            // The contact id goes in as an int here, unlike the purchase-by-contact lookup, which
            // sends it as text.
            dataCommand.Parameters.Add(Resource.paramContactID, nContactID);
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;  
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// ExcludeCreditNotes is not read. Exclusion comes from the query itself, filtered by
        /// contact and period.
        /// </summary>
        static public OleDbDataReader SelectSalesInvoices(string connectBroker, int ContactID, bool ExcludeCreditNotes, int CurrentPeriod)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.CommandText = Resource.SelectSalesInvoiceByContactIDExcludeCreditNotesAndCancelations;
            // Contact first, period second, matching the purchase counterpart; both are ints here,
            // while the purchase version sends the contact as text.
            dataCommand.Parameters.Add(Resource.paramContactID, ContactID);
            dataCommand.Parameters.Add(Resource.paramPeriodID, CurrentPeriod);
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;  
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// selects statement report
        /// </summary>
        /// <param name="connectString">connection string</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectStatementReport(string connectBroker)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // No parameters are added, so any filtering the statement applies is fixed inside the
            // saved query itself.
            dataCommand.CommandText = Resource.SelectStatement;
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;  
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// selects statement report by dates
        /// </summary>
        /// <param name="connectString">connection string</param>
        /// <param name="runDate">run date</param>
        /// <param name="startDate">start date</param>
        /// <param name="endDate">end date</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectStatementReport(string connectBroker, DateTime runDate, DateTime startDate, DateTime endDate)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();

            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.CommandText = Resource.SelectStatementDateRange;
            // The run date leads, then start and end, all as DateTime values; the saved query must
            // declare its parameters in exactly this order.
            dataCommand.Parameters.Add(Resource.paramRunDate, runDate);
            dataCommand.Parameters.Add(Resource.paramStartDate, startDate);
            dataCommand.Parameters.Add(Resource.paramEndDate, endDate);
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;  
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// selects statement report by periods
        /// </summary>
        /// <param name="connectString">connection string</param>
        /// <param name="runDate">run date</param>
        /// <param name="startPeriod">start period</param>
        /// <param name="endPeriod">end period</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectStatementReport(string connectBroker, DateTime runDate, int startPeriod, int endPeriod)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();

            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.CommandText = Resource.SelectStatementPeriodRange;
            // Same layout as the date-range overload with the two dates replaced by period
            // numbers; the run date still leads and stays a DateTime.
            dataCommand.Parameters.Add(Resource.paramRunDate, runDate);
            dataCommand.Parameters.Add(Resource.paramStartPeriod, startPeriod);
            dataCommand.Parameters.Add(Resource.paramEndPeriod, endPeriod);
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;       
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// selects trading service invoice by invoice id
        /// </summary>
        /// <param name="connectString">connection string</param>
        /// <param name="nInvoiceID">invoice id</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectTradeServiceInvoice(string connectBroker, int nInvoiceID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();

            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.CommandText = Resource.SelectTradeServiceInvoice;
            // The id is sent as text, the single parameter of the trade service invoice query.
            dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID.ToString());
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);

            // A reader with columns is returned even when no invoice matches the id, so the caller
            // must check the first Read.
            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// selects info from invoice record
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="nInvoiceID">invoice id</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectSalesInvoice(string connectBroker, int nInvoiceID)
        {
            // Null connection sends the four-argument overload down its connectBroker branch.
            return SelectSalesInvoice(connectBroker, null, null, nInvoiceID);   
        }

        /// <summary>
        /// Uses the caller's connection and transaction when oleConnection is not null, and
        /// otherwise a new connection from connectBroker.
        /// </summary>
        static public OleDbDataReader SelectSalesInvoice(string connectBroker,OleDbConnection oleConnection,OleDbTransaction oleTransaction, int nInvoiceID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.CommandText = Resource.SelectSalesInvoice;
            // The parameter is added before Transaction and Connection are set; only the order of
            // the Add calls matters for binding, not the order of these assignments.
            dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID.ToString());
            dataCommand.Transaction = oleTransaction;
            dataCommand.Connection = oleConnection;

            // Tests the argument directly; the branches are written in the opposite order from
            // SelectPurchaseInvoice but choose in the same way.
            if (oleConnection == null)
                dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            else
                dataRead = dataLayer.ExecuteOLEReader(dataCommand);

            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// selects all sales transactions
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectSalesTrans(string connectBroker)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // No parameters: the query returns every sales transaction.
            dataCommand.CommandText = Resource.SelectSalesTransAll;
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// selects a sales transaction by contact id
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="nContactID">contact id</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectSalesTrans(string connectBroker, int nCustomerID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.CommandText = Resource.SelectSalesTransByContact;
            // Bound under paramContactID although the argument is named nCustomerID; this query
            // has a single parameter, so its position is the only thing that counts.
            dataCommand.Parameters.Add(Resource.paramContactID, nCustomerID);
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// selects a sales transaction by invoice id
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="nInvoiceID">invoice id</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectSalesHeader(string connectBroker, int nInvoiceID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // Reads through the sales-transactions-by-invoice query, with the id added as an int.
            dataCommand.CommandText = Resource.SelectSalesTransByInvoice;
            dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID);
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);

            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null; 
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// selects a sales transaction by invoice id and invoice line
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="nInvoiceID">invoice id</param>
        /// <param name="nInvoiceLine">invoice line</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectSalesInvoiceLine(string connectBroker, int nInvoiceID, int nInvoiceLine)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.CommandText = Resource.SelectSalesLine;
            // Invoice id before line number, both as ints, whereas SelectInvoiceLine sends the
            // same kind of pair as text.
            dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID);
            dataCommand.Parameters.Add(Resource.paramInvoiceLine, nInvoiceLine);
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();
                    
                    return null;
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// selects info from receipt record
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="nReceiptID">receipt id</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectReceipt(string connectBroker,int nReceiptID)
        {
            // Connection and transaction come first in the four-argument form and are null here,
            // so the lookup runs through connectBroker.
            return SelectReceipt(null,null,connectBroker,nReceiptID);
        }

        /// <summary>
        /// The connection and transaction come first in this overload, unlike the invoice
        /// overloads, which take connectBroker first.
        /// </summary>
        static public OleDbDataReader SelectReceipt(OleDbConnection oleConnection,OleDbTransaction oleTransaction,string connectBroker, int nReceiptID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.Connection = oleConnection;
            dataCommand.Transaction = oleTransaction;
            // The parameter is added before CommandText is set; the order of these property sets
            // does not matter, only the order of the Add calls does.
            dataCommand.Parameters.Add(Resource.paramReceiptID, nReceiptID.ToString());           
            dataCommand.CommandText = Resource.SelectReceiptByID;

            // The command's Connection was just copied from oleConnection, so this is the same
            // test as checking the argument.
            if (dataCommand.Connection != null)
                dataRead = dataLayer.ExecuteOLEReader(dataCommand);
            else
                dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);


            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// Two-argument form: passes null for the connection and transaction, so the four-argument
        /// overload uses connectBroker.
        /// </summary>
        static public OleDbDataReader SelectInvoiceReceipt(string connectBroker, int nLedgerID)
        {
            return SelectInvoiceReceipt(null,null,connectBroker, nLedgerID);
        }

        /// <summary>
        /// Looks up receipts by ledger id, not by receipt id. The caller's transaction rules are
        /// the same as for SelectReceipt.
        /// </summary>
        static public OleDbDataReader SelectInvoiceReceipt(OleDbConnection oleConnection,OleDbTransaction oleTransaction,string connectBroker, int nLedgerID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.Connection = oleConnection;
            dataCommand.Transaction = oleTransaction;
            // The ledger id is sent as text; a ledger with no receipts still yields a reader with
            // columns, which is returned rather than null.
            dataCommand.Parameters.Add(Resource.paramLedgerID, nLedgerID.ToString());
            dataCommand.CommandText = Resource.SelectReceiptByLedger;

            if (dataCommand.Connection != null)
                dataRead = dataLayer.ExecuteOLEReader(dataCommand);
            else
                dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);


            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// selects all receipts
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectReceipts(string connectBroker)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // No parameters are added, so the query runs unfiltered; the single-receipt lookup in
            // SelectReceipt uses SelectReceiptByID instead.
            dataCommand.CommandText = Resource.SelectReceipt;
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);

            // This method has no null check. FieldCount is read directly on whatever the data
            // layer returned.
            if (dataRead.FieldCount <= 0)
            {
                if (dataRead != null && dataRead.IsClosed == false)
                    dataRead.Close();

                return null;
            }
            else
                return dataRead;
        }

        /// <summary>
        /// deletes a receipt
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="nReceiptID">receipt id</param>
        /// <returns>error code</returns>
        static public int DeleteReceipt(string connectBroker,int nReceiptID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.Parameters.Add(Resource.paramReceiptID, nReceiptID.ToString());
            dataCommand.CommandText = Resource.DeleteReceipt;
            // The delete goes through the same reader call as the selects; the reader that comes
            // back carries nothing this method uses and is closed at once.
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                if (dataRead.IsClosed == false)
                    dataRead.Close();
            }            
            
            // -1 is returned on every path that does not throw, so the value says nothing about
            // whether a receipt row was actually deleted.
            return -1;
        }
        
        /// <summary>
        /// delete a remittance
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="RemittanceID">remittance id</param>
        /// <returns>error code</returns>
        static public int DeleteRemittance(string connectBroker, int RemittanceID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // The id is sent as text, like DeleteReceipt, whereas DeleteInvoice and DeleteLine
            // send their ids as ints.
            dataCommand.Parameters.Add(Resource.paramRemittanceID, RemittanceID.ToString());
            dataCommand.CommandText = Resource.DeleteRemittance;
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
                if (dataRead.IsClosed == false)
                    dataRead.Close();

            // Always -1 when no exception is thrown, as in the other delete methods here.
            return -1;
        }
        /// <summary>
        /// deletes an invoice line
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="InvoiceID">invoice ids</param>
        /// <param name="InvoiceLine">invoice line</param>
        /// <returns>error code</returns>
        static public int DeleteLine(string connectBroker, int InvoiceID, int InvoiceLine)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // Invoice id, then line number, both as ints; the delete query must take them in that
            // order to remove the intended line.
            dataCommand.Parameters.Add(Resource.paramInvoiceID, InvoiceID);
            dataCommand.Parameters.Add(Resource.paramInvoiceLine, InvoiceLine);
            dataCommand.CommandText = Resource.DeleteInvoiceLine;
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
                if (dataRead.IsClosed == false)
                    dataRead.Close();

            return -1;
        }

        /// <summary>
        /// deletes an invoice
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="InvoiceID">invoice id</param>
        /// <returns>error code</returns>
        static public int DeleteInvoice(string connectBroker, int InvoiceID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.Parameters.Add(Resource.paramInvoiceID, InvoiceID);
            // Only Resource.DeleteInvoice is run here; DeleteInvoiceLines and
            // DeleteSalesDetailLines are separate calls that take the same invoice id.
            dataCommand.CommandText = Resource.DeleteInvoice;
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
                if (dataRead.IsClosed == false)
                    dataRead.Close();

            return -1;
        }

        /// <summary>
        /// selects all remittance advices
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectRemittances(string connectBroker)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // No parameters are added, so every remittance is returned.
            dataCommand.CommandText = Resource.SelectRemittance;
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);

            // As in SelectReceipts, FieldCount is read directly on the reader the data layer
            // returned.
            if (dataRead.FieldCount <= 0)
            {
                if (dataRead != null && dataRead.IsClosed == false)
                    dataRead.Close();

                return null;
            }
            else
                return dataRead;
        }


        /// <summary>
        /// selects all remittances
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <returns>reader</returns>
        static public OleDbDataReader SelectRemittances(string connectBroker, DateTime startTM, DateTime endTM)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // Both values are cut to short-date text in the current culture, so any time of day in
            // startTM or endTM is dropped before the query sees them.
            dataCommand.Parameters.Add(Resource.paramStartTM, startTM.ToShortDateString());
            dataCommand.Parameters.Add(Resource.paramEndTM, endTM.ToShortDateString());
            // The excluding-printed query receives start then end, the order of the two Add calls
            // above.
            dataCommand.CommandText = Resource.SelectRemittanceExcludingPrinted;
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead.FieldCount <= 0)
            {
                if (dataRead != null && dataRead.IsClosed == false)
                    dataRead.Close();

                return null;
            }
            else
                return dataRead;
        }

        /// <summary>
        /// selects week ending remittance
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="nContactID">contact id</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectRemittances(string connectBroker, string sContCode)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // The contact code is passed as the string given, with no trimming or case change; a
            // string second argument selects this overload, an int selects the by-id one below.
            dataCommand.Parameters.Add("psContactCode", sContCode);
            dataCommand.CommandText = Resource.SelectRemittanceByContactCode;
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// selects all remittances for contact
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="nContactID">contact id</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectRemittances(string connectString, int nContactID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // Contact id as text. The first argument is named connectString here but is passed to
            // ExecuteOLEReader exactly as connectBroker is in the other overloads.
            dataCommand.Parameters.Add(Resource.paramContactID, nContactID.ToString());
            dataCommand.CommandText = Resource.SelectRemittanceByContactID;
            dataRead = dataLayer.ExecuteOLEReader(connectString, dataCommand);
            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// selects all remittances for expected transactions
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="dtMinDate">min date</param>
        /// <param name="dtMaxDate">max date</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectRemittances(string connectBroker, DateTime dtMinDate, DateTime dtMaxDate, DateTime startTM, DateTime endTM)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // Min and max are sent as long-date text, whereas the two-date overload uses
            // short-date text; the time of day is dropped in both.
            dataCommand.Parameters.Add(Resource.paramMinDate, dtMinDate.ToLongDateString());
            dataCommand.Parameters.Add(Resource.paramMaxDate, dtMaxDate.ToLongDateString());
            dataCommand.CommandText = Resource.SelectRemittanceByDateRangeExcludingPrinted;
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                // Unlike most methods here, this tests HasRows, so a result with columns but no
                // rows also returns null.
                if (!dataRead.HasRows)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// selects all remittances for period
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="nMinPeriod">min period</param>
        /// <param name="nMaxPeriod">max period</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectRemittances(string connectBroker, int nMinPeriod, int nMaxPeriod, DateTime startTM, DateTime endTM)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // Period numbers are sent as text, min before max; for example 1 and 12 go in as "1"
            // then "12".
            dataCommand.Parameters.Add(Resource.paramMinPeriodID, nMinPeriod.ToString());
            dataCommand.Parameters.Add(Resource.paramMaxPeriodID, nMaxPeriod.ToString());
            dataCommand.CommandText = Resource.SelectRemittanceByPeriodRangeExcludingPrinted;
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                // HasRows, as in the date-range form: when no remittance falls in the range the
                // caller gets null, not an empty reader.
                if (!dataRead.HasRows)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// Lookup by ledger id with no transaction; connectBroker leads here, and in the
        /// four-argument form it also comes before the connection and transaction, unlike
        /// SelectInvoiceReceipt.
        /// </summary>
        static public OleDbDataReader SelectInvoiceRemittance(string connectBroker, int nLedgerID)
        {
            return SelectInvoiceRemittance(connectBroker, null, null, nLedgerID);
        }

        /// <summary>
        /// Looks up remittances by ledger id, optionally inside the caller's transaction.
        /// </summary>
        static public OleDbDataReader SelectInvoiceRemittance(string connectBroker,OleDbConnection oleConnection,OleDbTransaction oleTransaction, int nLedgerID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.Connection = oleConnection;
            dataCommand.Transaction = oleTransaction;
            // The ledger id is sent as text and is the only parameter of the remittance-by-ledger
            // query.
            dataCommand.Parameters.Add(Resource.paramLedgerID, nLedgerID.ToString());
            dataCommand.CommandText = Resource.SelectRemittanceByLedger;

            // The command's Connection was set from the argument just above, so a null connection
            // uses connectBroker even if a transaction was passed.
            if (dataCommand.Connection != null)
                dataRead = dataLayer.ExecuteOLEReader(dataCommand);
            else
                dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);

            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
                else
                    return dataRead;
            }
            else
                return null;
        }
        /// <summary>
        /// selects info from remittance record
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="nRemittanceID">remittance id</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectRemittance(string connectBroker, int nRemittanceID)
        {
            return SelectRemittance(connectBroker, null, null, nRemittanceID);
        }

        /// <summary>
        /// Single-remittance lookup by id, optionally inside the caller's transaction, so a
        /// remittance saved but not yet committed in that transaction can be read back.
        /// </summary>
        static public OleDbDataReader SelectRemittance(string connectBroker,OleDbConnection oleConnection,OleDbTransaction oleTransaction, int nRemittanceID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.Connection = oleConnection;
            dataCommand.Transaction = oleTransaction;
            // The remittance id is sent as text.
            dataCommand.Parameters.Add(Resource.paramRemittanceID, nRemittanceID.ToString());
            dataCommand.CommandText = Resource.SelectRemittanceByID;

            if (dataCommand.Connection != null)
                dataRead = dataLayer.ExecuteOLEReader(dataCommand);
            else
                dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);

            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// selects bank reconciliation record
        /// </summary>
        /// <param name="connectString">connection string</param>
        /// <param name="nLedgerID">ledger id</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectBankRec(string connectBroker, int nLedgerID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // This uses Resource.LedgerID, not paramLedgerID, as the parameter name. Binding is
            // still by position.
            dataCommand.Parameters.Add(Resource.LedgerID, nLedgerID.ToString());
            dataCommand.CommandText = Resource.SelectBankRecByLedgerID;
            // The bank reconciliation row is looked up through the Resource.LedgerID parameter
            // name, the same entry SaveBankRec uses when it updates the row.
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// selects all records for reconciliation for nominal account
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="nNominalID">nominal id</param>
        /// <param name="dtTransDate">transaction date</param>
        /// <param name="bGrouped">grouped purchase/sales</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectBankRecs(string connectBroker, int nNominalID, DateTime dtTransDate, bool bGrouped)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // Both queries receive the date first, as long-date text in the current culture, and
            // the nominal id second, as text; whichever query bGrouped picks must declare its
            // parameters in that order.
            dataCommand.Parameters.Add(Resource.TransDate, dtTransDate.ToLongDateString());
            dataCommand.Parameters.Add(Resource.NominalID, nNominalID.ToString());
            if (bGrouped)
                dataCommand.CommandText = Resource.SelectBankRecsByNomIDGrouped;
            else
                dataCommand.CommandText = Resource.SelectBankRecsDrillDown;

            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                if (dataRead.FieldCount <= 0)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
                else
                    return dataRead;
            }
            else
                return null;
        }
        
        /// <summary>
        /// saves invoice record
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="nInvoiceID">invoice id</param>
        /// <param name="nContactID">contact id</param>
        /// <param name="dtTransDate">transaction date</param>
        /// <param name="sUserRef">user ref</param>
        /// <param name="sRef">ref</param>
        /// <param name="nType">type</param>
        /// <param name="nSubType">type</param>
        /// <param name="dBasePaid">value paid</param>
        /// <param name="dBaseTotalNet">total net</param>
        /// <param name="dBaseTotalVat">total vat</param>
        /// <param name="dBaseTotalGross">total gross</param>
        /// <param name="dConvRate">conversion rate</param>
        /// <param name="sCurrCode">currency code</param>
        /// <param name="nStatus">status</param>
        /// <param name="nPurchTrans">purchase transaction number</param>
        /// <param name="nSalesTrans">sales transaction number</param>
        /// <param name="bRecurring">recurring</param>
        /// <param name="bOngoing">ongoing</param>
        /// <param name="nPeriodID"></param>
        /// <param name="bMatched"></param>
        /// <param name="lastChange">user last changes</param>
        /// <returns>ids for invoice and financial ledger link</returns>
        static public int SaveInvoice(string connectBroker, int nInvoiceID, int nContactID, DateTime dtTransDate, string sUserRef, string sRef, int nType, int nSubType,
                               double dBasePaid, double dBaseTotalNet, double dBaseTotalVat, double dBaseTotalGross, double dConvRate, string sCurrCode, int nStatus,
                               int nPurchTrans, int nSalesTrans, bool bRecurring, bool bOngoing, int nPeriodID, bool bMatched, DateTime lastChange)
        {
            // No connection is set on this command, so both the save and any max-id read go
            // through connectBroker as two separate data-layer calls.
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            OleDbDataReader dataRead;
            // Holds the new id read back after an insert; it stays 0 if that read finds no row.
            int nPostedTrans = 0;

            // These Add calls fix the parameter positions for both InsertInvoice and
            // UpdateInvoice; putting a new parameter anywhere in this list shifts every later one
            // in both queries.
            dataCommand.Parameters.Add(Resource.paramContactID, nContactID);
            // Sent as long-date text, which carries no time of day, so any time part of
            // dtTransDate does not reach the query.
            dataCommand.Parameters.Add(Resource.paramTransDate, dtTransDate.ToLongDateString());
            dataCommand.Parameters.Add(Resource.paramUserRef, sUserRef);
            dataCommand.Parameters.Add(Resource.paramReference, sRef);
            dataCommand.Parameters.Add(Resource.paramType, nType);
            dataCommand.Parameters.Add(Resource.paramSubType, nSubType);
            // Round-trips through the "N" format, which rounds to two decimal places in the
            // current culture. For example, 1234.567 becomes "1,234.57" and parses back as
            // 1234.57. double.Parse accepts the group separator by default.
            dataCommand.Parameters.Add(Resource.paramBasePaid, double.Parse(dBasePaid.ToString("N")));
            dataCommand.Parameters.Add(Resource.paramBaseTotalNet, double.Parse(dBaseTotalNet.ToString("N")));
            dataCommand.Parameters.Add(Resource.paramBaseTotalVAT, double.Parse(dBaseTotalVat.ToString("N")));
            // Each total is rounded on its own, so the rounded net and VAT need not add up to the
            // rounded gross: net 0.004 and VAT 0.004 each become 0, while gross 0.008 becomes
            // 0.01.
            dataCommand.Parameters.Add(Resource.paramBaseTotalGross, double.Parse(dBaseTotalGross.ToString("N")));
            // The conversion rate is sent as the full ToString text, not rounded to two places
            // like the amounts.
            dataCommand.Parameters.Add(Resource.paramConvRate, dConvRate.ToString());
            // Status and the two transaction numbers go in as text, for example nSalesTrans 0 as
            // "0".
            dataCommand.Parameters.Add(Resource.paramStatus, nStatus.ToString());
            dataCommand.Parameters.Add(Resource.paramPurchTrans, nPurchTrans.ToString());
            dataCommand.Parameters.Add(Resource.paramSalesTrans, nSalesTrans.ToString());
            dataCommand.Parameters.Add(Resource.paramCurrCode, sCurrCode);
            // Flags go through ParseBool and are sent as "-1" or "0". bMatched two lines below is
            // passed as a bool instead.
            dataCommand.Parameters.Add(Resource.paramRecurring, ParseBool(bRecurring));
            dataCommand.Parameters.Add(Resource.paramOngoing, ParseBool(bOngoing));
            dataCommand.Parameters.Add(Resource.paramPeriodID, nPeriodID);
            dataCommand.Parameters.Add(Resource.paramMatched, bMatched);
            // The last-change stamp is built from the current local time as long date, a space,
            // then long time, all as culture-dependent text.
            dataCommand.Parameters.Add(Resource.paramLastChange, (DateTime.Now.ToLongDateString() + " " + DateTime.Now.ToLongTimeString()));

            // On update the invoice id is appended last, after every other parameter, so the
            // update query must take the id as its final parameter. The insert query takes no id.
            if (nInvoiceID == 0)
                dataCommand.CommandText = Resource.InsertInvoice;
            else
            {
                dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID.ToString());
                dataCommand.CommandText = Resource.UpdateInvoice;
            }

            // The insert or update runs here; its reader, if any, is closed before the command is
            // reused for the max-id query.
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
                if (dataRead.IsClosed == false)
                    dataRead.Close();

            // After an insert, the new id is taken as the highest invoice id returned by the
            // max-invoice query. The same command and parameters are reused with only the query
            // text changed.
            if (nInvoiceID == 0)
            {
                dataCommand.CommandText = Resource.SelectMaxInvoice;
                dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
                // Only the first row of the max-id query is used; with no row, 0 is returned as
                // the new id.
                if (dataRead.Read())
                {
                    // The max id is read by resource column name and parsed from text. A
                    // non-numeric or null value makes int.Parse throw.
                    nPostedTrans = int.Parse(dataRead[Resource.MaxInvoiceID].ToString());
                    
                    if (dataRead != null)
                        if (dataRead.IsClosed == false)
                            dataRead.Close();

                    return nPostedTrans;
                }
                else
                {
                    if (dataRead != null)
                        if (dataRead.IsClosed == false)
                            dataRead.Close();

                    return 0;
                }
            }
            else
                return nInvoiceID;
        }

        /// <summary>
        /// Same as the connectBroker overload, but both the save and the max-id read run on the
        /// caller's connection and transaction. The new invoice is therefore visible to the max-id
        /// query before commit.
        /// </summary>
        static public int SaveInvoice(OleDbConnection oleConnection, OleDbTransaction oleTransaction,int nInvoiceID, int nContactID, DateTime dtTransDate, string sUserRef, string sRef, int nType, int nSubType,
                               double dBasePaid, double dBaseTotalNet, double dBaseTotalVat, double dBaseTotalGross, double dConvRate, string sCurrCode, int nStatus,
                               int nPurchTrans, int nSalesTrans, bool bRecurring, bool bOngoing, int nPeriodID, bool bMatched, DateTime lastChange)
        {
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // The caller owns the connection and transaction: this method never opens, commits or
            // closes either, so the new or changed invoice stays uncommitted until the caller
            // commits.
            dataCommand.Connection = oleConnection;
            dataCommand.Transaction = oleTransaction;
            OleDbDataReader dataRead;
            int nPostedTrans = 0;

            dataCommand.Parameters.Add(Resource.paramContactID, nContactID);
            dataCommand.Parameters.Add(Resource.paramTransDate, dtTransDate.ToLongDateString());
            dataCommand.Parameters.Add(Resource.paramUserRef, sUserRef);
            dataCommand.Parameters.Add(Resource.paramReference, sRef);
            dataCommand.Parameters.Add(Resource.paramType, nType);
            dataCommand.Parameters.Add(Resource.paramSubType, nSubType);
            // Amounts are rounded to two places through the "N" round trip, the same as in the
            // connectBroker overload; for example 99.999 is sent as 100.
            dataCommand.Parameters.Add(Resource.paramBasePaid, double.Parse(dBasePaid.ToString("N")));
            dataCommand.Parameters.Add(Resource.paramBaseTotalNet, double.Parse(dBaseTotalNet.ToString("N")));
            dataCommand.Parameters.Add(Resource.paramBaseTotalVAT, double.Parse(dBaseTotalVat.ToString("N")));
            dataCommand.Parameters.Add(Resource.paramBaseTotalGross, double.Parse(dBaseTotalGross.ToString("N")));
            // The conversion rate is sent as full-precision text, for example 1.2345 as "1.2345";
            // in a culture whose decimal separator is a comma the text holds a comma.
            dataCommand.Parameters.Add(Resource.paramConvRate, dConvRate.ToString());
            dataCommand.Parameters.Add(Resource.paramStatus, nStatus.ToString());
            dataCommand.Parameters.Add(Resource.paramPurchTrans, nPurchTrans.ToString());
            dataCommand.Parameters.Add(Resource.paramSalesTrans, nSalesTrans.ToString());
            dataCommand.Parameters.Add(Resource.paramCurrCode, sCurrCode);
            dataCommand.Parameters.Add(Resource.paramRecurring, ParseBool(bRecurring));
            dataCommand.Parameters.Add(Resource.paramOngoing, ParseBool(bOngoing));
            dataCommand.Parameters.Add(Resource.paramPeriodID, nPeriodID);
            dataCommand.Parameters.Add(Resource.paramMatched, bMatched);
            dataCommand.Parameters.Add(Resource.paramLastChange, (DateTime.Now.ToLongDateString() + " " + DateTime.Now.ToLongTimeString()));

            // Zero means new: InsertInvoice takes no id, and any non-zero value, including a
            // negative one, is treated as the id of an existing invoice to update.
            if (nInvoiceID == 0)
                dataCommand.CommandText = Resource.InsertInvoice;
            else
            {
                dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID.ToString());
                dataCommand.CommandText = Resource.UpdateInvoice;
            }

            // Runs on the command's own connection; no connection string is passed to the data
            // layer on this path.
            dataRead = dataLayer.ExecuteOLEReader( dataCommand);
            if (dataRead != null)
                if (dataRead.IsClosed == false)
                    dataRead.Close();

            if (nInvoiceID == 0)
            {
                dataCommand.CommandText = Resource.SelectMaxInvoice;
                dataRead = dataLayer.ExecuteOLEReader( dataCommand);
                if (dataRead.Read())
                {
                    // For example a MaxInvoiceID value of 105 becomes the int 105 and is returned
                    // as the new invoice id.
                    nPostedTrans = int.Parse(dataRead[Resource.MaxInvoiceID].ToString());

                    if (dataRead != null)
                        if (dataRead.IsClosed == false)
                            dataRead.Close();

                    return nPostedTrans;
                }
                else
                {
                    if (dataRead != null)
                        if (dataRead.IsClosed == false)
                            dataRead.Close();

                    // No row from the max-id query yields 0, the same value a caller passes to ask
                    // for an insert.
                    return 0;
                }
            }
            else
                return nInvoiceID;
        }
        
        
        /// <summary>
        /// saves an invoice line
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="newLine">is new line</param>
        /// <param name="nInvoiceID">invoice id</param>
        /// <param name="nInvoiceLine">invoice line</param>
        /// <param name="nNominalID">nominal id</param>
        /// <param name="dBaseNet">base net amount</param>
        /// <param name="dBaseVat">base vat amount</param>
        /// <param name="dBaseGross">base gross amount</param>
        /// <param name="dConvRate">conversion rate</param>
        /// <param name="nVATCode">cat code id</param>
        /// <param name="sCurrCode">currency code</param>
        /// <returns>error code</returns>
        static public int SaveInvoiceLine(OleDbConnection oleConnection,OleDbTransaction oleTransaction,bool newLine, int nInvoiceID, int nInvoiceLine, int nNominalID, double dBaseNet, double dBaseVat,
                                   double dBaseGross, double dConvRate, int nVATCode,double dblVATRate, string sCurrCode,IndicatorCodeEnum indicatorCode)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.Connection = oleConnection;
            dataCommand.Transaction = oleTransaction;
            dataCommand.CommandType = CommandType.StoredProcedure;
            
            // New lines put invoice id and line number first, before the shared values; updates
            // append them last, after the indicator code, so the insert and update queries expect
            // the key at opposite ends.
            if (newLine)
            {
                dataCommand.CommandText = Resource.InsertInvoiceLine;
                // Ints here on insert, text on update below; the key values are the same either
                // way.
                dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID);
                dataCommand.Parameters.Add(Resource.paramInvoiceLine, nInvoiceLine);
            }
            dataCommand.Parameters.Add(Resource.paramNominalID, nNominalID);
            // Line amounts use the same two-place round trip as the invoice totals; for example
            // 0.999 is sent as 1.
            dataCommand.Parameters.Add(Resource.paramBaseNet, double.Parse(dBaseNet.ToString("N")));
            dataCommand.Parameters.Add(Resource.paramBaseVat, double.Parse(dBaseVat.ToString("N")));
            dataCommand.Parameters.Add(Resource.paramBaseGross, double.Parse(dBaseGross.ToString("N")));
            // The line conversion rate goes in as a double, whereas SaveInvoice sends the header
            // rate as text.
            dataCommand.Parameters.Add(Resource.paramConvRate, dConvRate);
            dataCommand.Parameters.Add(Resource.paramVATCode, nVATCode);
            // The VAT rate is sent exactly as given, with no rounding.
            dataCommand.Parameters.Add(Resource.paramVATRate, dblVATRate);
            dataCommand.Parameters.Add(Resource.paramCurrCode, sCurrCode);
            // The indicator code is sent as its underlying int.
            dataCommand.Parameters.Add(Resource.paramIndCodeID, (int)indicatorCode);
            if (!newLine)
            {
                dataCommand.CommandText = Resource.UpdateInvoiceLine;
                dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID.ToString());
                dataCommand.Parameters.Add(Resource.paramInvoiceLine, nInvoiceLine.ToString());
            }

            // Uses the command's connection and transaction; nothing here commits, so the line
            // becomes permanent only when the caller commits.
            dataRead = dataLayer.ExecuteOLEReader(dataCommand);
            if (dataRead != null)
                if (dataRead.IsClosed == false)
                    dataRead.Close();

            // Always returns -1.
            return -1;
        }

        /// <summary>
        /// Same as the transaction overload, but uses a new connection from connectBroker.
        /// </summary>
        static public int SaveInvoiceLine(string connectBroker, bool newLine, int nInvoiceID, int nInvoiceLine, int nNominalID, double dBaseNet, double dBaseVat,
                                   double dBaseGross, double dConvRate, int nVATCode, double dblVATRate, string sCurrCode, IndicatorCodeEnum indicatorCode)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;

            // Same parameter layout as the transactional overload; only where the connection comes
            // from differs.
            if (newLine)
            {
                dataCommand.CommandText = Resource.InsertInvoiceLine;
                dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID);
                dataCommand.Parameters.Add(Resource.paramInvoiceLine, nInvoiceLine);
            }
            dataCommand.Parameters.Add(Resource.paramNominalID, nNominalID);
            dataCommand.Parameters.Add(Resource.paramBaseNet, double.Parse(dBaseNet.ToString("N")));
            dataCommand.Parameters.Add(Resource.paramBaseVat, double.Parse(dBaseVat.ToString("N")));
            dataCommand.Parameters.Add(Resource.paramBaseGross, double.Parse(dBaseGross.ToString("N")));
            dataCommand.Parameters.Add(Resource.paramConvRate, dConvRate);
            dataCommand.Parameters.Add(Resource.paramVATCode, nVATCode);
            dataCommand.Parameters.Add(Resource.paramVATRate, dblVATRate);
            dataCommand.Parameters.Add(Resource.paramCurrCode, sCurrCode);
            dataCommand.Parameters.Add(Resource.paramIndCodeID, (int)indicatorCode);
            if (!newLine)
            {
                dataCommand.CommandText = Resource.UpdateInvoiceLine;
                dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID.ToString());
                dataCommand.Parameters.Add(Resource.paramInvoiceLine, nInvoiceLine.ToString());
            }

            // Each call goes through connectBroker on its own, and nothing here ties successive
            // line saves to one transaction.
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
                if (dataRead.IsClosed == false)
                    dataRead.Close();

            // -1 on every path that returns normally.
            return -1;
        }

        /// <summary>
        /// saves an trade service invoice header record
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="newHeader">is new header</param>
        /// <param name="nInvoiceID">invoice id</param>
        /// <param name="nInvNum">invoice num</param>
        /// <param name="sInvRef">invoice ref</param>
        /// <param name="nSubType">sub type</param>
        /// <param name="sDiscCode">discount code</param>
        /// <param name="nDiscDays">discount days</param>
        /// <param name="dDiscAmount">discount amount</param>
        /// <param name="sInvType">invoice type</param>
        /// <param name="nAddressID">address id</param>
        /// <param name="nLedgerTransNo">ledger trans no</param>
        /// <returns>error code</returns>

        static public int SaveSalesHeader(string connectBroker, bool newHeader, int nInvoiceID, int nInvNum, string sInvRef, int nSubType, string sDiscCode, int nDiscDays, double dDiscAmount,
                                   string sInvType, int nAddressID, string sDelName, string sDelAddress1, string sDelAddress2, string sDelAddress3, string sDelTown,
                                   string sDelCounty, string sDelPostCode, string sDelCountry, int nLedgerTransNo)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // Insert puts the invoice id first; update appends it after the ledger transaction
            // number, so the two header queries expect the id at opposite ends of the list.
            if (newHeader)
            {
                dataCommand.CommandText = Resource.InsertSalesHeader;
                dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID.ToString());
            }
            dataCommand.Parameters.Add(Resource.paramInvoiceNumber, nInvNum);
            dataCommand.Parameters.Add(Resource.paramInvoiceReference, sInvRef);
            dataCommand.Parameters.Add(Resource.paramSubType, nSubType);
            dataCommand.Parameters.Add(Resource.paramDiscountCode, sDiscCode);
            dataCommand.Parameters.Add(Resource.paramDiscountDays, nDiscDays);
            // The discount amount is passed as the double given, without the two-place rounding
            // applied to invoice totals.
            dataCommand.Parameters.Add(Resource.paramDiscountAmount, dDiscAmount);
            // The invoice type is a string here, not the InvoiceType enum used by
            // SelectOpeningBalances and the report code.
            dataCommand.Parameters.Add(Resource.paramInvoiceType, sInvType);
            dataCommand.Parameters.Add(Resource.paramDeliveryAddressID, nAddressID);
            // The delivery name and address fields are passed as given, one parameter each, in a
            // fixed order from name through country.
            dataCommand.Parameters.Add(Resource.paramDelName, sDelName);
            dataCommand.Parameters.Add(Resource.paramDelAddress1, sDelAddress1);
            dataCommand.Parameters.Add(Resource.paramDelAddress2, sDelAddress2);
            dataCommand.Parameters.Add(Resource.paramDelAddress3, sDelAddress3);
            dataCommand.Parameters.Add(Resource.paramDelTown, sDelTown);
            dataCommand.Parameters.Add(Resource.paramDelCounty, sDelCounty);
            dataCommand.Parameters.Add(Resource.paramDelPostCode, sDelPostCode);
            dataCommand.Parameters.Add(Resource.paramDelCountry, sDelCountry);
            // The ledger transaction number is sent as a string.
            dataCommand.Parameters.Add(Resource.paramLedgerTransNo, nLedgerTransNo.ToString());
            if (!newHeader)
            {
                dataCommand.CommandText = Resource.UpdateSalesHeader;
                dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID.ToString());
            }

            dataRead = dataLayer.ExecuteOLEReader( connectBroker, dataCommand);
            if (dataRead != null)
                if (dataRead.IsClosed == false)
                    dataRead.Close();

            // -1 whatever the query did.
            return -1;
        }

        /// <summary>
        /// Transactional form of SaveSalesHeader, with the same parameter layout.
        /// </summary>
        static public int SaveSalesHeader(OleDbConnection oleConnection,OleDbTransaction oleTransaction, bool newHeader, int nInvoiceID, int nInvNum, string sInvRef, int nSubType, string sDiscCode, int nDiscDays, double dDiscAmount,
                                   string sInvType, int nAddressID, string sDelName, string sDelAddress1, string sDelAddress2, string sDelAddress3, string sDelTown,
                                   string sDelCounty, string sDelPostCode, string sDelCountry, int nLedgerTransNo)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            // The caller's connection and transaction let the header be written in the same
            // transaction as the invoice from the transactional SaveInvoice and its lines.
            dataCommand.Connection = oleConnection;
            dataCommand.Transaction = oleTransaction;
            dataCommand.CommandType = CommandType.StoredProcedure;
            if (newHeader)
            {
                dataCommand.CommandText = Resource.InsertSalesHeader;
                dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID.ToString());
            }
            dataCommand.Parameters.Add(Resource.paramInvoiceNumber, nInvNum);
            dataCommand.Parameters.Add(Resource.paramInvoiceReference, sInvRef);
            dataCommand.Parameters.Add(Resource.paramSubType, nSubType);
            dataCommand.Parameters.Add(Resource.paramDiscountCode, sDiscCode);
            dataCommand.Parameters.Add(Resource.paramDiscountDays, nDiscDays);
            dataCommand.Parameters.Add(Resource.paramDiscountAmount, dDiscAmount);
            dataCommand.Parameters.Add(Resource.paramInvoiceType, sInvType);
            dataCommand.Parameters.Add(Resource.paramDeliveryAddressID, nAddressID);
            dataCommand.Parameters.Add(Resource.paramDelName, sDelName);
            dataCommand.Parameters.Add(Resource.paramDelAddress1, sDelAddress1);
            dataCommand.Parameters.Add(Resource.paramDelAddress2, sDelAddress2);
            dataCommand.Parameters.Add(Resource.paramDelAddress3, sDelAddress3);
            dataCommand.Parameters.Add(Resource.paramDelTown, sDelTown);
            dataCommand.Parameters.Add(Resource.paramDelCounty, sDelCounty);
            dataCommand.Parameters.Add(Resource.paramDelPostCode, sDelPostCode);
            dataCommand.Parameters.Add(Resource.paramDelCountry, sDelCountry);
            // Ledger transaction number as text, the last shared parameter before the update key.
            dataCommand.Parameters.Add(Resource.paramLedgerTransNo, nLedgerTransNo.ToString());
            if (!newHeader)
            {
                dataCommand.CommandText = Resource.UpdateSalesHeader;
                dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID.ToString());
            }

            dataRead = dataLayer.ExecuteOLEReader( dataCommand);
            if (dataRead != null)
                if (dataRead.IsClosed == false)
                    dataRead.Close();

            return -1;
        }
        
        /// <summary>
        /// saves trading service invoice line
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="newLine">is new line</param>
        /// <param name="nInvoiceID">invoice id</param>
        /// <param name="nInvoiceLine">invoice line</param>
        /// <param name="nStockID">stock id</param>
        /// <param name="sStockCode">stock code</param>
        /// <param name="sDesc">description</param>
        /// <param name="dPrice">price</param>
        /// <param name="nQty">quantity</param>
        /// <param name="sUnit">unit</param>
        /// <param name="dTotalDisc">totakl</param>
        /// <param name="nDPPrices">decimal points for prices</param>
        /// <param name="nDPQuant">decimal points for quantity</param>
        /// <param name="nBinID">bin id</param>
        /// <returns>error code</returns>
        static public int SaveSalesDetail(string connectBroker, bool newLine, int nInvoiceID, int nInvoiceLine, int nStockID, string sStockCode,
                                   string sDesc, double dPrice, double nQty, string sUnit, double dTotalDisc, int nDPPrices,
                                   int nDPQuant, int nBinID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // Any exception from building or running the command is written to the console and
            // turned into a 0 return, so 0 marks a caught failure and -1 a normal finish.
            try
            {
                if (newLine)
                {
                    dataCommand.CommandText = Resource.InsertSalesDetail;
                    dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID.ToString());
                    // Invoice id and line, both as text, lead on insert; on update they trail
                    // after the bin id.
                    dataCommand.Parameters.Add(Resource.paramInvoiceLine, nInvoiceLine.ToString());
                }
                dataCommand.Parameters.Add(Resource.paramStockID, nStockID.ToString());
                dataCommand.Parameters.Add(Resource.paramStockCode, sStockCode);
                dataCommand.Parameters.Add(Resource.paramDescription, sDesc);
                // Price is sent as "N" text and not parsed back, so the query gets two decimals
                // with group separators, for example 1234.5 as "1,234.50" in a culture that groups
                // with commas.
                dataCommand.Parameters.Add(Resource.paramPrice, dPrice.ToString("N"));
                // Quantity is sent with full precision, not rounded like price; for example 2.125
                // goes in as "2.125" in a culture with a period decimal separator.
                dataCommand.Parameters.Add(Resource.paramQuantity, nQty.ToString());
                dataCommand.Parameters.Add(Resource.paramUnits, sUnit);
                dataCommand.Parameters.Add(Resource.paramTotalDiscount, dTotalDisc.ToString("N"));
                // The decimal-place counts are stored alongside the values; nothing here rounds
                // price or quantity to them.
                dataCommand.Parameters.Add(Resource.paramDPPrices, nDPPrices.ToString());
                dataCommand.Parameters.Add(Resource.paramDPQuant, nDPQuant.ToString());
                dataCommand.Parameters.Add(Resource.paramBinID, nBinID.ToString());
                if (!newLine)
                {
                    dataCommand.CommandText = Resource.UpdateSalesDetail;
                    dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID.ToString());
                    dataCommand.Parameters.Add(Resource.paramInvoiceLine, nInvoiceLine.ToString());
                }

                dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
                if (dataRead != null)
                    if (dataRead.IsClosed == false)
                        dataRead.Close();

            }
            catch (Exception ex)
            {
                // Only the message is written; the stack trace and exception type are not kept.
                Console.Write(ex.Message);
                return 0;
            }

            return -1;
        }
        
        /// <summary>
        /// Transactional form. Here an exception is written to the console and then rethrown, so
        /// the caller can roll back its transaction. The connectBroker form returns 0 instead.
        /// </summary>
        static public int SaveSalesDetail(OleDbConnection oleConnection,  OleDbTransaction oleTransaction,bool newLine, int nInvoiceID, int nInvoiceLine, int nStockID, string sStockCode,
                                   string sDesc, double dPrice, double nQty, string sUnit, double dTotalDisc, int nDPPrices,
                                   int nDPQuant, int nBinID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.Connection = oleConnection;
            dataCommand.Transaction = oleTransaction;
            dataCommand.CommandType = CommandType.StoredProcedure;
            try
            {
                if (newLine)
                {
                    dataCommand.CommandText = Resource.InsertSalesDetail;
                    dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID.ToString());
                    dataCommand.Parameters.Add(Resource.paramInvoiceLine, nInvoiceLine.ToString());
                }
                dataCommand.Parameters.Add(Resource.paramStockID, nStockID.ToString());
                dataCommand.Parameters.Add(Resource.paramStockCode, sStockCode);
                dataCommand.Parameters.Add(Resource.paramDescription, sDesc);
                // Price and total discount use the same "N" text as the connectBroker form.
                dataCommand.Parameters.Add(Resource.paramPrice, dPrice.ToString("N"));
                dataCommand.Parameters.Add(Resource.paramQuantity, nQty.ToString());
                dataCommand.Parameters.Add(Resource.paramUnits, sUnit);
                dataCommand.Parameters.Add(Resource.paramTotalDiscount, dTotalDisc.ToString("N"));
                dataCommand.Parameters.Add(Resource.paramDPPrices, nDPPrices.ToString());
                dataCommand.Parameters.Add(Resource.paramDPQuant, nDPQuant.ToString());
                dataCommand.Parameters.Add(Resource.paramBinID, nBinID.ToString());
                if (!newLine)
                {
                    dataCommand.CommandText = Resource.UpdateSalesDetail;
                    dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID.ToString());
                    dataCommand.Parameters.Add(Resource.paramInvoiceLine, nInvoiceLine.ToString());
                }

                dataRead = dataLayer.ExecuteOLEReader(dataCommand);
                if (dataRead != null)
                    if (dataRead.IsClosed == false)
                        dataRead.Close();

            }
            catch (Exception ex)
            {
                // The message is written to the console before the rethrow; nothing else is done
                // with the exception here.
                Console.Write(ex.Message);
                // "throw ex" resets the stack trace to this line.
                throw ex;
            }

            // Reached only when no exception occurred; this overload has no 0 return.
            return -1;
        }

        /// <summary>
        /// deletes a trading service invoice for line level 
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="nInvoiceID">invoice id</param>
        static public void DeleteSalesDetailLines(string connectBroker, int nInvoiceID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // The query takes only the invoice id, so it acts on the invoice as a whole rather
            // than on one line, unlike DeleteLine, which also takes a line number.
            dataCommand.CommandText = Resource.DeleteSalesDetailByInvoiceID;
            dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID);
            // The method returns nothing, so a caller cannot learn how many rows were removed.
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
                if (dataRead.IsClosed == false)
                    dataRead.Close();
        }

        /// <summary>
        /// deletes an invoice line
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="nInvoiceID">invoice id</param>
        static public void DeleteInvoiceLines(string connectBroker, int nInvoiceID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // Paired with DeleteSalesDetailLines: each takes only the invoice id, and this one
            // runs Resource.DeleteInvoiceLinesByInvoiceID.
            dataCommand.CommandText = Resource.DeleteInvoiceLinesByInvoiceID;
            dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID);
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
                if (dataRead.IsClosed == false)
                    dataRead.Close();
        }
        
        /// <summary>
        /// selects a Quote
        /// </summary>
        /// <param name="connectString">connection string</param>
        /// <param name="QuoteID">Quote id</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectQuote(string connectBroker, int QuoteID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.CommandText = Resource.SelectQuote;
            // The quote id is added as an int.
            dataCommand.Parameters.Add(Resource.paramQuoteID, QuoteID);
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                // HasRows, not FieldCount: an unknown quote id gives null here, while the invoice
                // lookups give an empty reader for the same situation.
                if (dataRead.HasRows)
                    return dataRead;
                else
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
            }
            else
                return null;
        }

        /// <summary>
        /// selects all Quotes
        /// </summary>
        /// <param name="connectString">connection string</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectQuotes(string connectBroker)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.CommandText = Resource.SelectQuotes;
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                // With no quotes at all the caller gets null rather than an empty reader, so
                // callers must test for null before looping.
                if (dataRead.HasRows)
                    return dataRead;
                else
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
            }
            else
                return null;
        }
        
        /// <summary>
        /// selects Quotes by contact
        /// </summary>
        /// <param name="connectString">connection string</param>
        /// <param name="ContactID">Quote id</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectQuotesByContact(string connectBroker, int ContactID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.CommandText = Resource.SelectQuoteByContactID;
            // Contact id as an int; a contact with no quotes yields null.
            dataCommand.Parameters.Add(Resource.paramContactID, ContactID);
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                if (dataRead.HasRows)
                    return dataRead;
                else
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
            }
            else
                return null;
        }

        /// <summary>
        /// selects a Quote line
        /// </summary>
        /// <param name="connectString">connection string</param>
        /// <param name="QuoteID">Quote id</param>
        /// <param name="QuoteLine">Quote line</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectQuoteLine(string connectBroker, int QuoteID, int QuoteLine)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.CommandText = Resource.SelectQuoteLine;
            // Quote id then line number, both as ints.
            dataCommand.Parameters.Add(Resource.paramQuoteID, QuoteID);
            dataCommand.Parameters.Add(Resource.paramQuoteLine, QuoteLine);
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                // Tested with HasRows, so the reader is returned before the first row, as in
                // SelectQuote.
                if (!dataRead.HasRows)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
                else
                    return dataRead;
            }
            else
                return null;
        }

        /// <summary>
        /// selects a Quote lines
        /// </summary>
        /// <param name="connectString">connection string</param>
        /// <param name="nQuoteID">invoice id</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectQuoteLines(string connectBroker, int QuoteID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.CommandText = Resource.SelectQuoteLines;
            dataCommand.Parameters.Add(Resource.paramQuoteID, QuoteID);
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                // A quote with no lines yields null, so null here can mean no lines as well as no
                // reader.
                if (!dataRead.HasRows)
                {
                    if (dataRead != null && dataRead.IsClosed == false)
                        dataRead.Close();

                    return null;
                }
                else
                    return dataRead;
            }
            else
                return null;
        }
        
        /// <summary>
        /// saves an Quote record
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="QuoteID">Quote id</param>
        /// <param name="nContactID">contact id</param>
        /// <param name="dtTransDate">transaction date</param>
        /// <param name="sUserRef">user ref</param>
        /// <param name="sRef">ref</param>
        /// <param name="sType">type</param>
        /// <param name="sSubType">sub type</param>
        /// <param name="dBaseNet">base net</param>
        /// <param name="dBasePaid">value paid</param>
        /// <param name="dBaseTotalNet">total net</param>
        /// <param name="dBaseTotalVat">total vat</param>
        /// <param name="dBaseTotalGross">total gross</param>
        /// <param name="dConvRate">conversion rate</param>
        /// <param name="sCurrCode">currency code</param>
        /// <param name="nStatus">status</param>
        /// <param name="nPurchTrans">purchase transaction number</param>
        /// <param name="nSalesTrans">sales transaction number</param>
        /// <param name="bRecurring">recurring</param>
        /// <param name="bOngoing">ongoing</param>
        /// <param name="lastChange">user last changes</param>
        /// <returns>ids for Quote and financial ledger link</returns>
        static public int SaveQuote(string connectBroker, int QuoteID, int nContactID, DateTime dtTransDate, string sUserRef, string sRef, string sType, string sSubType,
                               double dBasePaid,double dBaseTotalNet, double dBaseTotalVat, double dBaseTotalGross, double dConvRate, string sCurrCode, int nStatus,
                               int nPurchTrans, int nSalesTrans, bool bRecurring, bool bOngoing, DateTime lastChange)
        {
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            OleDbDataReader dataRead;
            // New quote id from the max-id read; it stays 0 if that read gives no reader or no
            // row.
            int nPostedTrans = 0;

            dataCommand.Parameters.Add(Resource.paramContactID, nContactID);
            // The transaction date goes in as a DateTime value, not long-date text as in
            // SaveInvoice, so its time of day reaches the query.
            dataCommand.Parameters.Add(Resource.paramTransDate, dtTransDate);
            dataCommand.Parameters.Add(Resource.paramUserRef, sUserRef);
            dataCommand.Parameters.Add(Resource.paramReference, sRef);
            // Type and subtype are strings here, where SaveInvoice sends ints for the same two
            // positions.
            dataCommand.Parameters.Add(Resource.paramType, sType);
            dataCommand.Parameters.Add(Resource.paramSubType, sSubType);
            // Amounts are passed unrounded; there is no "N" round trip as in SaveInvoice.
            dataCommand.Parameters.Add(Resource.paramBasePaid, dBasePaid);
            dataCommand.Parameters.Add(Resource.paramBaseTotalNet, dBaseTotalNet);
            dataCommand.Parameters.Add(Resource.paramBaseTotalVAT, dBaseTotalVat);
            dataCommand.Parameters.Add(Resource.paramBaseTotalGross, dBaseTotalGross);
            dataCommand.Parameters.Add(Resource.paramConvRate, dConvRate.ToString());
            dataCommand.Parameters.Add(Resource.paramStatus, nStatus.ToString());
            dataCommand.Parameters.Add(Resource.paramPurchTrans, nPurchTrans.ToString());
            dataCommand.Parameters.Add(Resource.paramSalesTrans, nSalesTrans.ToString());
            dataCommand.Parameters.Add(Resource.paramCurrCode, sCurrCode);
            dataCommand.Parameters.Add(Resource.paramRecurring, ParseBool(bRecurring));
            dataCommand.Parameters.Add(Resource.paramOngoing, ParseBool(bOngoing));
            // The stamp comes from the lastChange argument, formatted as long date, a space, then
            // long time in the current culture.
            dataCommand.Parameters.Add(Resource.paramLastChange, (lastChange.ToLongDateString() + " " + lastChange.ToLongTimeString()));

            // 0 selects InsertQuote; otherwise the quote id goes last for UpdateQuote, after the
            // last-change stamp.
            if (QuoteID == 0)
                dataCommand.CommandText = Resource.InsertQuote;
            else
            {
                dataCommand.Parameters.Add(Resource.paramQuoteID, QuoteID.ToString());
                dataCommand.CommandText = Resource.UpdateQuote;
            }

            // The reader from this call is replaced by the max-id read below without being closed
            // first.
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);

            if (QuoteID == 0)
            {
                // The max-quote query runs on the same command, so it is sent every insert
                // parameter as well.
                dataCommand.CommandText = Resource.SelectMaxQuote;
                dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
                if (dataRead != null)
                    if (dataRead.Read())
                    {
                        // For example a MaxQuoteID value of 12 returns 12 as the new quote id.
                        nPostedTrans = int.Parse(dataRead[Resource.MaxQuoteID].ToString());

                        if (dataRead != null && dataRead.IsClosed == false)
                            dataRead.Close();

                        return nPostedTrans;
                    }
                    else
                    {
                        if (dataRead != null && dataRead.IsClosed == false)
                            dataRead.Close();

                        return 0;
                    }
                else
                    return 0;
            }
            else
                return QuoteID;
        }

        /// <summary>
        /// saves an Quote line
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="newLine">is new line</param>
        /// <param name="QuoteID">Quote id</param>
        /// <param name="QuoteLine">Quote line</param>
        /// <param name="nNominalID">nominal id</param>
        /// <param name="dBaseNet">base net amount</param>
        /// <param name="dBaseVat">base vat amount</param>
        /// <param name="dBaseGross">base gross amount</param>
        /// <param name="dConvRate">conversion rate</param>
        /// <param name="nVATCode">cat code id</param>
        /// <param name="sCurrCode">currency code</param>
        /// <returns>error code</returns>
        static public int SaveQuoteLine(string connectBroker, bool newLine, int QuoteID, int QuoteLine, int nNominalID, double dBaseNet, double dBaseVat,
                                   double dBaseGross, double dConvRate, int nVATCode, string sCurrCode, IndicatorCodeEnum indicatorCode)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // Insert leads with quote id and line; update appends them after the indicator code,
            // as in SaveInvoiceLine.
            if (newLine)
            {
                dataCommand.CommandText = Resource.InsertQuoteLine;
                dataCommand.Parameters.Add(Resource.paramQuoteID, QuoteID);
                dataCommand.Parameters.Add(Resource.paramQuoteLine, QuoteLine);
            }
            dataCommand.Parameters.Add(Resource.paramNominalID, nNominalID);
            // Amounts are unrounded, unlike SaveInvoiceLine, and there is no VAT rate parameter
            // here, only the VAT code.
            dataCommand.Parameters.Add(Resource.paramBaseNet, dBaseNet);
            dataCommand.Parameters.Add(Resource.paramBaseVat, dBaseVat);
            dataCommand.Parameters.Add(Resource.paramBaseGross, dBaseGross);
            dataCommand.Parameters.Add(Resource.paramConvRate, dConvRate);
            dataCommand.Parameters.Add(Resource.paramVATCode, nVATCode);
            dataCommand.Parameters.Add(Resource.paramCurrCode, sCurrCode);
            // The indicator code is sent as its underlying int, the last shared parameter.
            dataCommand.Parameters.Add(Resource.paramIndCodeID, (int)indicatorCode);
            if (!newLine)
            {
                dataCommand.CommandText = Resource.UpdateQuoteLine;
                // Update keys are sent as text, insert keys as ints.
                dataCommand.Parameters.Add(Resource.paramQuoteID, QuoteID.ToString());
                dataCommand.Parameters.Add(Resource.paramQuoteLine, QuoteLine.ToString());
            }

            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
                if (dataRead.IsClosed == false)
                    dataRead.Close();

            return -1;
        }

        /// <summary>
        /// saves a Quote header record
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="newHeader">is new header</param>
        /// <param name="QuoteID">Quote id</param>
        /// <param name="nInvNum">invoice num</param>
        /// <param name="sInvRef">invoice ref</param>
        /// <param name="nSubType">sub type</param>
        /// <param name="sDiscCode">discount code</param>
        /// <param name="nDiscDays">discount days</param>
        /// <param name="dDiscAmount">discount amount</param>
        /// <param name="sInvType">invoice type</param>
        /// <param name="nAddressID">address id</param>
        /// <param name="nLedgerTransNo">ledger trans no</param>
        /// <returns>error code</returns>

        static public int SaveQuoteHeader(string connectBroker, bool newHeader, int QuoteID, int nInvNum, string sInvRef, int nSubType, string sDiscCode, int nDiscDays, double dDiscAmount,
                                   string sInvType, int nAddressID, int nLedgerTransNo)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // Same key layout as SaveSalesHeader, id first on insert and last on update; there are
            // no delivery address fields, so the ledger transaction number directly precedes the
            // update key.
            if (newHeader)
            {
                dataCommand.CommandText = Resource.InsertQuoteHeader;
                dataCommand.Parameters.Add(Resource.paramQuoteID, QuoteID.ToString());
            }
            // Bound under the invoice parameter names from Resource; binding is by position, so
            // those names do not tie this parameter to invoice rows.
            dataCommand.Parameters.Add(Resource.paramInvoiceNumber, nInvNum);
            dataCommand.Parameters.Add(Resource.paramInvoiceReference, sInvRef);
            dataCommand.Parameters.Add(Resource.paramSubType, nSubType);
            dataCommand.Parameters.Add(Resource.paramDiscountCode, sDiscCode);
            dataCommand.Parameters.Add(Resource.paramDiscountDays, nDiscDays);
            dataCommand.Parameters.Add(Resource.paramDiscountAmount, dDiscAmount);
            dataCommand.Parameters.Add(Resource.paramInvoiceType, sInvType);
            dataCommand.Parameters.Add(Resource.paramDeliveryAddressID, nAddressID);
            dataCommand.Parameters.Add(Resource.paramLedgerTransNo, nLedgerTransNo.ToString());
            if (!newHeader)
            {
                dataCommand.CommandText = Resource.UpdateQuoteHeader;
                dataCommand.Parameters.Add(Resource.paramQuoteID, QuoteID.ToString());
            }

            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
                if (dataRead.IsClosed == false)
                    dataRead.Close();

            return -1;
        }

        /// <summary>
        /// saves an Quote line
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="newLine">is new line</param>
        /// <param name="QuoteID">invoice id</param>
        /// <param name="QuoteLine">invoice line</param>
        /// <param name="nStockID">stock id</param>
        /// <param name="sDesc">description</param>
        /// <param name="dPrice">price</param>
        /// <param name="nQty">quantity</param>
        /// <param name="nUnits">unit</param>
        /// <param name="dTotalDisc">total disc</param>
        /// <param name="nDPPrices">decimal points for prices</param>
        /// <param name="nDPQuant">decimal points for quantity</param>
        /// <returns>error code</returns>
        static public int SaveQuoteDetail(string connectBroker, bool newLine, int QuoteID, int QuoteLine, int nStockID,
                                    string sDesc, double dPrice, double nQty, int nUnits, double dTotalDisc, int nDPPrices,
                                   int nDPQuant)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            try
            {
                if (newLine)
                {
                    dataCommand.CommandText = Resource.InsertQuoteDetail;
                    dataCommand.Parameters.Add(Resource.paramQuoteID, QuoteID.ToString());
                    dataCommand.Parameters.Add(Resource.paramQuoteLine, QuoteLine.ToString());
                }
                dataCommand.Parameters.Add(Resource.paramStockID, nStockID.ToString());
                dataCommand.Parameters.Add(Resource.paramDescription, sDesc);
                // Price and total discount use plain ToString, not the "N" format of
                // SaveSalesDetail, so 1234.5 is sent as "1234.5" without grouping in a
                // period-decimal culture.
                dataCommand.Parameters.Add(Resource.paramPrice, dPrice.ToString());
                dataCommand.Parameters.Add(Resource.paramQuantity, nQty.ToString());
                // Units are an int sent as text here, where SaveSalesDetail takes a units string;
                // there is also no stock code or bin id in this layout.
                dataCommand.Parameters.Add(Resource.paramUnits, nUnits.ToString());
                dataCommand.Parameters.Add(Resource.paramTotalDiscount, dTotalDisc.ToString());
                dataCommand.Parameters.Add(Resource.paramDPPrices, nDPPrices.ToString());
                dataCommand.Parameters.Add(Resource.paramDPQuant, nDPQuant.ToString());
                if (!newLine)
                {
                    dataCommand.CommandText = Resource.UpdateQuoteDetail;
                    dataCommand.Parameters.Add(Resource.paramQuoteID, QuoteID.ToString());
                    dataCommand.Parameters.Add(Resource.paramQuoteLine, QuoteLine.ToString());
                }

                dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
                if (dataRead != null)
                    if (dataRead.IsClosed == false)
                        dataRead.Close();

            }
            catch (Exception ex)
            {
                // Only the message is written before 0 is returned.
                Console.Write(ex.Message);
                return 0;
            }

            return -1;
        }


        /// <summary>
        /// deletes an Quote
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="QuoteID">Quote id</param>
        /// <returns>error code</returns>
        static public int DeleteQuote(string connectBroker, int QuoteID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.CommandText = Resource.DeleteQuote;
            // This runs only DeleteQuote; DeleteQuoteLine is the separate per-line delete.
            dataCommand.Parameters.Add(Resource.paramQuoteID, QuoteID);
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
                if (dataRead.IsClosed == false)
                    dataRead.Close();
            // -1 regardless of how many rows the delete affected.
            return -1;
        }

        /// <summary>
        /// deletes an Quote line
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="QuoteID">invoice id's</param>
        /// <param name="QuoteLine">invoice line</param>
        /// <returns>error code</returns>
        static public int DeleteQuoteLine(string connectBroker, int QuoteID, int QuoteLine)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.CommandText = Resource.DeleteQuoteLine;
            // Quote id then line number, both as ints, matching the delete query's parameter
            // positions.
            dataCommand.Parameters.Add(Resource.paramQuoteID, QuoteID);
            dataCommand.Parameters.Add(Resource.paramQuoteLine, QuoteLine);
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
                if (dataRead.IsClosed == false)
                    dataRead.Close();

            return -1;
        }

        /// <summary>
        /// saves a receipt record
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="nReceiptID">receipt id</param>
        /// <param name="nContactID">contact id</param>
        /// <param name="nInvoiceID">invoice id</param>
        /// <param name="dtTransDate">transaction date</param>
        /// <param name="sReference">reference</param>
        /// <param name="dBaseValue">base value paid</param>
        /// <param name="dConvRate">conversion rate</param>
        /// <param name="sCurrCode">currency code</param>
        /// <param name="dDiscValue">discount value</param>
        /// <param name="dBaseValue">base net</param>
        /// <param name="nNomLedgNum">nom ledger nom</param>
        /// <param name="nPaymentNo">payment no</param>
        /// <param name="nPayslipNo">pay slip no</param>
        /// <returns>receipt id</returns>
        static public int SaveReceipt(string connectBroker, int nReceiptID, int nContactID, int nInvoiceID, DateTime dtTransDate, string sReference, int nBank,
                                      double dBaseValue, double dConvRate, string sCurrCode, double dBaseDiscount, int nNomLedgNum, int nPaymentNo,
                                      int nPaySlipIntNo, string sPaySlipNo, int nVatCodeID)
        {
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // These parameters are shared by InsertReceipts and UpdateReceipt in exactly this
            // order; most numbers are sent as text, for example nBank 3 as "3".
            dataCommand.Parameters.Add(Resource.paramContactID, nContactID.ToString());
            dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID.ToString());
            // Long-date text, so the receipt keeps no time of day.
            dataCommand.Parameters.Add(Resource.paramTransDate, dtTransDate.ToLongDateString());
            dataCommand.Parameters.Add(Resource.paramReference, sReference);
            dataCommand.Parameters.Add(Resource.paramBankID, nBank.ToString());
            // Value and discount go as full-precision ToString text with no two-place rounding,
            // for example 50.125 as "50.125" in a period-decimal culture.
            dataCommand.Parameters.Add(Resource.paramBaseValue, dBaseValue.ToString());
            dataCommand.Parameters.Add(Resource.paramConvRate, dConvRate.ToString());
            dataCommand.Parameters.Add(Resource.paramCurrCode, sCurrCode);
            dataCommand.Parameters.Add(Resource.paramBaseDiscount, dBaseDiscount.ToString());
            dataCommand.Parameters.Add(Resource.paramNomLedgNo, nNomLedgNum.ToString());
            dataCommand.Parameters.Add(Resource.paramPaymentNo, nPaymentNo.ToString());
            dataCommand.Parameters.Add(Resource.paramPaySlipIntNo, nPaySlipIntNo.ToString());
            dataCommand.Parameters.Add(Resource.paramPaySlipNo, sPaySlipNo);
            // Stamped from the clock at the time of the call, not from any argument.
            dataCommand.Parameters.Add(Resource.paramLastChange, (DateTime.Now.ToLongDateString() + " " + DateTime.Now.ToLongTimeString()));
            // The VAT code is the last shared parameter. On update the receipt id follows it, so
            // the update query must take the receipt id last.
            dataCommand.Parameters.Add(Resource.paramVatCodeID, nVatCodeID);

            // 0 inserts; any other id updates that receipt and is returned unchanged.
            if (nReceiptID == 0)
                dataCommand.CommandText = Resource.InsertReceipts;
            else
            {
                dataCommand.CommandText = Resource.UpdateReceipt;
                dataCommand.Parameters.Add(Resource.paramReceiptID, nReceiptID.ToString());
            }

            // On insert, this reader is replaced by the max-id reader below. Only the last reader
            // is closed.
            OleDbDataReader dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (nReceiptID == 0)
            {
                // The max-receipt query reuses the command and its parameters; only the query text
                // changes.
                dataCommand.CommandText = Resource.SelectMaxReceipt;
                dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
                // If no reader comes back, nReceiptID stays 0 and 0 is returned; if the reader has
                // no row, it is set to 0 explicitly.
                if (dataRead != null)
                    if (dataRead.Read())
                        nReceiptID = int.Parse(dataRead[Resource.MaxReceipt].ToString());
                    else
                        nReceiptID = 0;
            }

            // Closes whichever reader is current: the max-id reader after an insert, the save's
            // own reader after an update.
            if (dataRead != null)
                if (dataRead.IsClosed == false)
                    dataRead.Close();

            return nReceiptID;
        }

        /// <summary>
        /// Transactional form of SaveReceipt. The insert and the max-id read share the caller's
        /// connection and transaction.
        /// </summary>
        static public int SaveReceipt(OleDbConnection oleConnection, OleDbTransaction oleTransaction,int nReceiptID, int nContactID, int nInvoiceID, DateTime dtTransDate, string sReference, int nBank,
                                      double dBaseValue, double dConvRate, string sCurrCode, double dBaseDiscount, int nNomLedgNum, int nPaymentNo,
                                      int nPaySlipIntNo, string sPaySlipNo, int nVatCodeID)
        {
            OleDbCommand dataCommand = new OleDbCommand();
            // The caller's connection and transaction; this method neither commits nor closes
            // them.
            dataCommand.Connection = oleConnection;
            dataCommand.Transaction = oleTransaction;
            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.Parameters.Add(Resource.paramContactID, nContactID.ToString());
            dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID.ToString());
            dataCommand.Parameters.Add(Resource.paramTransDate, dtTransDate.ToLongDateString());
            dataCommand.Parameters.Add(Resource.paramReference, sReference);
            dataCommand.Parameters.Add(Resource.paramBankID, nBank.ToString());
            dataCommand.Parameters.Add(Resource.paramBaseValue, dBaseValue.ToString());
            dataCommand.Parameters.Add(Resource.paramConvRate, dConvRate.ToString());
            dataCommand.Parameters.Add(Resource.paramCurrCode, sCurrCode);
            dataCommand.Parameters.Add(Resource.paramBaseDiscount, dBaseDiscount.ToString());
            dataCommand.Parameters.Add(Resource.paramNomLedgNo, nNomLedgNum.ToString());
            dataCommand.Parameters.Add(Resource.paramPaymentNo, nPaymentNo.ToString());
            dataCommand.Parameters.Add(Resource.paramPaySlipIntNo, nPaySlipIntNo.ToString());
            dataCommand.Parameters.Add(Resource.paramPaySlipNo, sPaySlipNo);
            dataCommand.Parameters.Add(Resource.paramLastChange, (DateTime.Now.ToLongDateString() + " " + DateTime.Now.ToLongTimeString()));
            dataCommand.Parameters.Add(Resource.paramVatCodeID, nVatCodeID);

            if (nReceiptID == 0)
                dataCommand.CommandText = Resource.InsertReceipts;
            else
            {
                dataCommand.CommandText = Resource.UpdateReceipt;
                dataCommand.Parameters.Add(Resource.paramReceiptID, nReceiptID.ToString());
            }

            OleDbDataReader dataRead = dataLayer.ExecuteOLEReader( dataCommand);
            if (nReceiptID == 0)
            {
                dataCommand.CommandText = Resource.SelectMaxReceipt;
                dataRead = dataLayer.ExecuteOLEReader( dataCommand);
                if (dataRead != null)
                    if (dataRead.Read())
                        nReceiptID = int.Parse(dataRead[Resource.MaxReceipt].ToString());
                    else
                        nReceiptID = 0;
            }

            if (dataRead != null)
                if (dataRead.IsClosed == false)
                    dataRead.Close();

            // Returns the id read back, 0 when nothing was read, or the id given for an update.
            return nReceiptID;
        }

        /// <summary>
        /// saves a remittance advice
        /// /// </summary>
        /// <param name="connectString">conncetion string></param>
        /// <param name="nRemittanceID">remittance id</param>
        /// <param name="nInvoiceID">invoice id</param>
        /// <param name="nContactID">contact id</param>
        /// <param name="dtTransDate">trans date</param>
        /// <param name="sReference">reference</param>
        /// <param name="dOutstanding">outstanding amount</param>
        /// <param name="dPaidToDate">paid amount</param>
        /// <param name="dRemaining">remaining amount</param>
        /// <param name="dBaseValue">base amount</param>
        /// <param name="dDiscountValue">discount value</param>
        /// <param name="sCurrCode">currency code</param>
        /// <param name="dConvRate">conversion rate</param>
        /// <param name="nType">type</param>
        /// <param name="nBankID">bank id</param>
        /// <param name="nLedgerTransNum">ledger trans num</param>
        /// <param name="nRemittanceNo">remittance no</param>
        /// <param name="bPrinted">is printed</param>
        /// <returns>remittance id</returns>
        static public int SaveRemittance(string connectBroker, int nRemittanceID, int nInvoiceID, int nContactID, DateTime dtTransDate, string sReference,
                                         double dOutstanding, double dPaidToDate, double dRemaining, double dBaseValue, double dDiscountValue, string sCurrCode,
                                         double dConvRate, int nType, int nBankID, int nLedgerTransNum, int nRemittanceNo, bool bPrinted, int nVatCodeID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // Invoice id comes before contact id here, the reverse of SaveReceipt; each query's
            // parameter list follows its own method's order.
            dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID);
            dataCommand.Parameters.Add(Resource.paramContactID, nContactID);
            dataCommand.Parameters.Add(Resource.paramTransDate, dtTransDate.ToLongDateString());
            dataCommand.Parameters.Add(Resource.paramReference, sReference);
            // Outstanding, paid-to-date and remaining amounts are passed as doubles without
            // rounding, and nothing here checks how the three relate to one another.
            dataCommand.Parameters.Add(Resource.paramOutstanding, dOutstanding);
            dataCommand.Parameters.Add(Resource.paramPaidToDate, dPaidToDate);
            dataCommand.Parameters.Add(Resource.paramRemaining, dRemaining);
            dataCommand.Parameters.Add(Resource.paramBaseValue, dBaseValue);
            dataCommand.Parameters.Add(Resource.paramDiscountValue, dDiscountValue);
            dataCommand.Parameters.Add(Resource.paramCurrCode, sCurrCode);
            dataCommand.Parameters.Add(Resource.paramConvRate, dConvRate);
            dataCommand.Parameters.Add(Resource.paramType, nType);
            dataCommand.Parameters.Add(Resource.paramBankID, nBankID);
            // The ledger transaction number uses paramLedgTransNo, a different Resource entry from
            // the paramLedgerTransNo of SaveSalesHeader.
            dataCommand.Parameters.Add(Resource.paramLedgTransNo, nLedgerTransNum);
            dataCommand.Parameters.Add(Resource.paramRemittanceNo, nRemittanceNo);
            dataCommand.Parameters.Add(Resource.paramLastChange, (DateTime.Now.ToLongDateString() + " " + DateTime.Now.ToLongTimeString()));
            dataCommand.Parameters.Add(Resource.paramVatCodeID, nVatCodeID);

            if (nRemittanceID == 0)
                dataCommand.CommandText = Resource.InsertRemittance;
            else
            {
                // The printed flag is sent only on update, before the remittance id, so a new
                // remittance never receives bPrinted.
                dataCommand.Parameters.Add(Resource.paramPrinted, ParseBool(bPrinted));
                dataCommand.Parameters.Add(Resource.paramRemittanceID, nRemittanceID.ToString());
                dataCommand.CommandText = Resource.UpdateRemittance;
            }

            // The insert or update runs here and its reader is closed before any max-id read,
            // unlike SaveReceipt.
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
                if (dataRead.IsClosed == false)
                    dataRead.Close();

            if (nRemittanceID == 0)
            {
                dataCommand.CommandText = Resource.SelectMaxRemittance;
                dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
                // No reader leaves nRemittanceID at 0; a reader with no row sets it to 0.
                if (dataRead != null)
                    if (dataRead.Read())
                        nRemittanceID = int.Parse(dataRead[Resource.MaxRemittance].ToString());
                    else
                        nRemittanceID = 0;
            }

            // On the insert path this closes the max-id reader; on the update path the reader was
            // already closed above, so IsClosed is true and nothing happens.
            if (dataRead != null)
                if (dataRead.IsClosed == false)
                    dataRead.Close();

            return nRemittanceID;
        }

        /// <summary>
        /// Transactional form of SaveRemittance, with the same parameter layout.
        /// </summary>
        static public int SaveRemittance(OleDbConnection oleConnection,OleDbTransaction oleTransaction, int nRemittanceID, int nInvoiceID, int nContactID, DateTime dtTransDate, string sReference,
                                         double dOutstanding, double dPaidToDate, double dRemaining, double dBaseValue, double dDiscountValue, string sCurrCode,
                                         double dConvRate, int nType, int nBankID, int nLedgerTransNum, int nRemittanceNo, bool bPrinted, int nVatCodeID)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            // Both the save and the max-id read run on the caller's connection and transaction,
            // which this method leaves open.
            dataCommand.Connection = oleConnection;
            dataCommand.Transaction = oleTransaction;
            dataCommand.CommandType = CommandType.StoredProcedure;
            dataCommand.Parameters.Add(Resource.paramInvoiceID, nInvoiceID);
            dataCommand.Parameters.Add(Resource.paramContactID, nContactID);
            dataCommand.Parameters.Add(Resource.paramTransDate, dtTransDate.ToLongDateString());
            dataCommand.Parameters.Add(Resource.paramReference, sReference);
            dataCommand.Parameters.Add(Resource.paramOutstanding, dOutstanding);
            dataCommand.Parameters.Add(Resource.paramPaidToDate, dPaidToDate);
            dataCommand.Parameters.Add(Resource.paramRemaining, dRemaining);
            dataCommand.Parameters.Add(Resource.paramBaseValue, dBaseValue);
            dataCommand.Parameters.Add(Resource.paramDiscountValue, dDiscountValue);
            dataCommand.Parameters.Add(Resource.paramCurrCode, sCurrCode);
            dataCommand.Parameters.Add(Resource.paramConvRate, dConvRate);
            dataCommand.Parameters.Add(Resource.paramType, nType);
            dataCommand.Parameters.Add(Resource.paramBankID, nBankID);
            dataCommand.Parameters.Add(Resource.paramLedgTransNo, nLedgerTransNum);
            dataCommand.Parameters.Add(Resource.paramRemittanceNo, nRemittanceNo);
            dataCommand.Parameters.Add(Resource.paramLastChange, (DateTime.Now.ToLongDateString() + " " + DateTime.Now.ToLongTimeString()));
            dataCommand.Parameters.Add(Resource.paramVatCodeID, nVatCodeID);

            if (nRemittanceID == 0)
                dataCommand.CommandText = Resource.InsertRemittance;
            else
            {
                // Update-only parameters, appended after the VAT code in the same order as the
                // connectBroker form.
                dataCommand.Parameters.Add(Resource.paramPrinted, ParseBool(bPrinted));
                dataCommand.Parameters.Add(Resource.paramRemittanceID, nRemittanceID.ToString());
                dataCommand.CommandText = Resource.UpdateRemittance;
            }

            dataRead = dataLayer.ExecuteOLEReader( dataCommand);
            if (dataRead != null)
                if (dataRead.IsClosed == false)
                    dataRead.Close();

            if (nRemittanceID == 0)
            {
                dataCommand.CommandText = Resource.SelectMaxRemittance;
                // Reads inside the caller's transaction, so the uncommitted remittance inserted
                // above is included in the max.
                dataRead = dataLayer.ExecuteOLEReader( dataCommand);
                if (dataRead != null)
                    if (dataRead.Read())
                        nRemittanceID = int.Parse(dataRead[Resource.MaxRemittance].ToString());
                    else
                        nRemittanceID = 0;
            }

            if (dataRead != null)
                if (dataRead.IsClosed == false)
                    dataRead.Close();

            return nRemittanceID;
        }

        /// <summary>
        /// saves a bank rec record
        /// </summary>
        /// <param name="connectString">connection string</param>
        /// <param name="nLedgerID">ledger id</param>
        /// <param name="bReconciled">reconciliation</param>
        /// <returns>ledger id</returns>
        static public int SaveBankRec(string connectBroker, int nLedgerID, bool bReconciled)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
            // The reconciled flag comes first and the ledger id second, so the update query must
            // take the flag before the key.
            dataCommand.Parameters.Add(Resource.Reconciled, ParseBool(bReconciled));
            // Uses the Resource.LedgerID name shared with SelectBankRec rather than paramLedgerID.
            dataCommand.Parameters.Add(Resource.LedgerID, nLedgerID.ToString());
            dataCommand.CommandText = Resource.UpdateBankRec;
            dataRead = dataLayer.ExecuteOLEReader(connectBroker, dataCommand);
            if (dataRead != null)
            {
                if (dataRead.IsClosed == false)
                    dataRead.Close();
            }
            // Returns the ledger id it was given, whether or not a row was updated.
            return nLedgerID;
        }

        /// <summary>
        /// saves a narrative record
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="narrID">narrative id</param>
        /// <param name="narrTitle">narrative title</param>
        /// <param name="narrBody">narrative body</param>
        /// <param name="NarrType">narrative type</param>
        /// <returns>error code</returns>
        static public int SaveNote(string connectString, int narrID, string narrTitle, string narrBody, NarrativeType NarrType)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            dataCommand.CommandType = CommandType.StoredProcedure;
          
            // Three separate ifs, not else-if; the values are distinct, so at most one matches.
            // For an unlisted value such as 0, no query text and no id parameter are set, and only
            // the title, body and stamp are added.
            if (NarrType == NarrativeType.NarrativeInvoice)
            {
                dataCommand.CommandText = Resource.SaveInvoiceNarrative;
              
                // The id parameter is added first for every narrative type, ahead of title, body
                // and stamp, so each narrative query must take the owner id first.
                dataCommand.Parameters.Add("pnInvoiceID", narrID);
            }
            if (NarrType == NarrativeType.NarrativeReceipt)
            {
                dataCommand.CommandText = Resource.SaveReceiptNarrative;
              
                dataCommand.Parameters.Add("pnReceiptID", narrID);
            }
            if (NarrType == NarrativeType.NarrativeRemittance)
            {
                dataCommand.CommandText = Resource.SaveRemittanceNarrative;
                dataCommand.Parameters.Add("pnRemittanceID", narrID);
            }

            // The title, narrative and date-stamp parameter names come from cNarrative rather than
            // Resource.
            dataCommand.Parameters.Add(cNarrative.paramTitle, narrTitle);
            dataCommand.Parameters.Add(cNarrative.paramNarrative, narrBody);
            // The stamp uses the culture's short date and short time patterns, coarser than the
            // long-date long-time stamps the invoice, receipt and remittance saves write.
            dataCommand.Parameters.Add(cNarrative.paramDateStamp, (DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString()));

            dataRead = dataLayer.ExecuteOLEReader(connectString, dataCommand);
            if (dataRead != null)
            {
                if (dataRead.IsClosed == false)
                    dataRead.Close();
            }
            // -1 on every normal return.
            return -1;
        }

        /// <summary>
        /// saves a narrative record
        /// </summary>
        /// <param name="connectString">conncetion string</param>
        /// <param name="narrID">narrative id</param>
        /// <param name="narrTitle">narrative title</param>
        /// <param name="narrBody">narrative body</param>
        /// <param name="NarrType">narrative type</param>
        /// <returns>error code</returns>
        static public int SaveNote(OleDbConnection oleConnection, OleDbTransaction oleTransaction, int narrID, string narrTitle, string narrBody, NarrativeType NarrType)
        {
            OleDbDataReader dataRead;
            OleDbCommand dataCommand = new OleDbCommand();
            // The caller's connection and transaction let a narrative saved with a new invoice,
            // receipt or remittance be committed together with it.
            dataCommand.Connection = oleConnection;
            dataCommand.Transaction = oleTransaction;
            dataCommand.CommandType = CommandType.StoredProcedure;
          
            if (NarrType == NarrativeType.NarrativeInvoice)
            {
                dataCommand.CommandText = Resource.SaveInvoiceNarrative;
                
                dataCommand.Parameters.Add("pnInvoiceID", narrID);
            }
            if (NarrType == NarrativeType.NarrativeReceipt)
            {
                dataCommand.CommandText = Resource.SaveReceiptNarrative;
               
                dataCommand.Parameters.Add("pnReceiptID", narrID);
            }
            if (NarrType == NarrativeType.NarrativeRemittance)
            {
                dataCommand.CommandText = Resource.SaveRemittanceNarrative;
                dataCommand.Parameters.Add("pnRemittanceID", narrID);
            }

            dataCommand.Parameters.Add(cNarrative.paramTitle, narrTitle);
            dataCommand.Parameters.Add(cNarrative.paramNarrative, narrBody);
            dataCommand.Parameters.Add(cNarrative.paramDateStamp, (DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString()));

            // No connection string is passed on this path; the command's own connection is used.
            dataRead = dataLayer.ExecuteOLEReader(dataCommand);
            if (dataRead != null)
            {
                if (dataRead.IsClosed == false)
                    dataRead.Close();
            }
            return -1;
        }

        /// <summary>
        /// selects narratives
        /// </summary>
        /// <param name="connectString">connection string</param>
        /// <param name="InvoiceID">invoice id</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectNarratives(string connectString, int InvoiceID)
        {
            // Null connection and transaction route this through connectString.
            return SelectNarratives(connectString, null, null, InvoiceID);
        }

        /// <summary>
        /// Any exception is written to the console and turned into null, so a failed query and an
        /// empty result look the same to the caller.
        /// </summary>
        static public OleDbDataReader SelectNarratives(string connectString, OleDbConnection oleConnection, OleDbTransaction oleTransaction, int InvoiceID)
        {
            try
            {
                OleDbDataReader dataRead;
                OleDbCommand dataCommand = new OleDbCommand();
                dataCommand.CommandType = CommandType.StoredProcedure;
                // The query and parameter names here are literals, not resource entries.
                dataCommand.CommandText = "qrySelectInvoiceNarrative";
                // The invoice id is sent as text.
                dataCommand.Parameters.Add("pnInvoiceID", InvoiceID.ToString());
                dataCommand.Connection = oleConnection;
                dataCommand.Transaction = oleTransaction;
                // The argument, not the command property, decides the branch; both hold the same
                // value here.
                if (oleConnection != null)
                    dataRead = dataLayer.ExecuteOLEReader(dataCommand);
                else
                    dataRead = dataLayer.ExecuteOLEReader(connectString, dataCommand);

                if (dataRead != null)
                {
                    // Column test only, so an invoice with no narrative still returns an open
                    // reader.
                    if (dataRead.FieldCount > 0)
                        return dataRead;
                    else
                    {
                        if (dataRead != null && dataRead.IsClosed == false)
                            dataRead.Close();

                        return null;
                    }
                }
                else
                    return null;
            }
            catch (Exception ex)
            {
                // Exceptions from building the command or from the data layer end here and become
                // null after the message is written.
                Console.WriteLine(ex.Message);
                return null;
            }
        }

        /// <summary>
        /// selects information on receipt narrative
        /// </summary>
        /// <param name="connectString">connection string</param>
        /// <param name="ReceiptID">receipt id</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectReceiptNarratives(string connectString, int ReceiptID)
        {
            try
            {
                OleDbDataReader dataRead;
                OleDbCommand dataCommand = new OleDbCommand();
                dataCommand.CommandType = CommandType.StoredProcedure;
                // Literal query and parameter names, as in SelectNarratives; this method has no
                // connection or transaction form.
                dataCommand.CommandText = "qrySelectReceiptNarrative";
                dataCommand.Parameters.Add("pnReceiptID", ReceiptID.ToString());
                dataRead = dataLayer.ExecuteOLEReader(connectString, dataCommand);

                if (dataRead != null)
                {
                    if (dataRead.FieldCount > 0)
                        return dataRead;
                    else
                    {
                        if (dataRead != null && dataRead.IsClosed == false)
                            dataRead.Close();

                        return null;
                    }
                }
                else
                    return null;
            }
            catch (Exception ex)
            {
                // A thrown exception and a missing reader both come back as null; an empty result
                // still comes back as a reader.
                Console.WriteLine(ex.Message);
                return null;
            }
        }

        /// <summary>
        /// selects information on remittance narrative
        /// </summary>
        /// <param name="connectString">connection string</param>
        /// <param name="RemittanceID">remittance id</param>
        /// <returns>reader object</returns>
        static public OleDbDataReader SelectRemittanceNarratives(string connectString, int RemittanceID)
        {
            try
            {
                OleDbDataReader dataRead;
                OleDbCommand dataCommand = new OleDbCommand();
                dataCommand.CommandType = CommandType.StoredProcedure;
                // Same pattern keyed by remittance id, sent as text.
                dataCommand.CommandText = "qrySelectRemittanceNarrative";
                dataCommand.Parameters.Add("pnRemittanceID", RemittanceID.ToString());
                dataRead = dataLayer.ExecuteOLEReader(connectString, dataCommand);

                if (dataRead != null)
                {
                    if (dataRead.FieldCount > 0)
                        return dataRead;
                    else
                    {
                        if (dataRead != null && dataRead.IsClosed == false)
                            dataRead.Close();

                        return null;
                    }
                }
                else
                    return null;
            }
            catch (Exception ex)
            {
                // As in the receipt form, the message is written and null is returned.
                Console.WriteLine(ex.Message);
                return null;
            }
        }

        /// <summary>
        /// Converts a bool to the text "-1" for true and "0" for false, for the stored queries'
        /// flag parameters.
        /// </summary>
        static private string ParseBool(bool bValue)
        {
            // Callers are SaveInvoice, SaveQuote, SaveRemittance and SaveBankRec; every bool maps
            // to one of the two strings, so there is no third state.
            if (bValue == true)
                return "-1";
            else
                return "0";
        }

        /// <summary>
        /// enumerater for narrative type
        /// </summary>
        public enum NarrativeType : int
        {
            /// <summary>
            /// These values start at 1, so the enum's default value of 0 matches none of SaveNote's
            /// branches.
            /// </summary>
            NarrativeInvoice = 1,
            /// <summary>
            /// Selects SaveReceiptNarrative and the pnReceiptID parameter in SaveNote.
            /// </summary>
            NarrativeReceipt = 2,
            /// <summary>
            /// Selects SaveRemittanceNarrative and the pnRemittanceID parameter in SaveNote.
            /// </summary>
            NarrativeRemittance = 3,
        }

        /// <summary>
        /// invoice sub types, numbered as InvoiceSubType: on-going (1), recurring (Sale_Credit, 2) and
        /// quote (3), the unposted invoices whose saves replace their stored lines
        /// </summary>
        public enum SubType : int
        {
            /// <summary>
            /// Starts at 1, so default(SubType), which is 0, names no member.
            /// </summary>
            SalesInvoice = 1,
            /// <summary>
            /// The members are plain ints, so casting any other int to SubType also compiles and
            /// yields an unnamed value.
            /// </summary>
            SalesCreditNote = 2,
            /// <summary>
            /// 3 is the last member; the trailing comma after it is allowed by C# and adds no
            /// member.
            /// </summary>
            SalesQuote = 3,
        }
    }
}
