/*
 * Represents one sales invoice and moves it between this object and the database through
 * QueryLibInvoice. Contact, Lines and Narrative load themselves on first read, so a caller can set
 * InvoiceID and read them, or call Refresh to load the header row followed by the customer, the
 * lines and the narratives. Save writes the header first and takes back the invoice ID, then saves
 * each non-zero line against that ID and, for a new invoice only, its first narrative note. Save
 * has one overload that works through ConnectionBroker and one that runs on a given
 * OleDbConnection and OleDbTransaction; the first logs errors through AddMessage and carries on,
 * the second also rethrows them.
 */
#region References

using System;
using System.Data.OleDb;
using BRAROZO.SME.Contact;

#endregion

namespace BRAROZO.SME.Invoice
{
    #region cSalesInvoice

    [TypedCollection(typeof (cTransaction))]
    public class cSalesInvoice : cTransaction
    {
        #region declarations

        private string sBatchRef = "";
        /// <summary>
        /// Backs TAFImport; on a posted invoice this decides whether Save asks each line to write
        /// its VAT transaction.
        /// </summary>
        private bool isTAFImport = false;
        /// <summary>
        /// Cache behind Contact; created empty on first read so callers can set ContactID on it
        /// straight away.
        /// </summary>
        private cCustomer customer = null;
        #endregion

        #region events

        /// <summary>
        /// Raised at the end of each Save overload, after the header, lines and note have been
        /// written.
        /// </summary>
        public override event AfterSaveEventHandler AfterSave;
        public override event BeforeDeleteEventHandler BeforeDelete;

        #endregion

        #region constructors

        public cSalesInvoice()
        {
        }


        public cSalesInvoice(string connectBroker) : base(connectBroker)
        {
        }

        public cSalesInvoice(string connectBroker, ExceptionEnqueued target)
            : base(connectBroker, target)
        {
        }

        /// <summary>
        /// Keeps the caller's connection and transaction so that the Lines getter and the
        /// parameterless Refresh work inside them.
        /// </summary>
        public cSalesInvoice(string connectBroker, OleDbConnection oleConnection, OleDbTransaction oleTransaction,
            ExceptionEnqueued target) : base(connectBroker, target)
        {
            this.ConnectionBroker = connectBroker;
            OleConnection = oleConnection;
            OleTransaction = oleTransaction;
        }

        /// <summary>
        /// The connection string of the given connection becomes the broker, so later calls that
        /// use ConnectionBroker reach the same database.
        /// </summary>
        public cSalesInvoice(OleDbConnection oleConnection, OleDbTransaction oleTransaction, ExceptionEnqueued target)
            : base(oleConnection.ConnectionString, target)
        {
            if (oleConnection != null)
                this.ConnectionBroker = oleConnection.ConnectionString;
            OleConnection = oleConnection;
            OleTransaction = oleTransaction;
        }
        #endregion

        #region properties

        [TypedCollection(typeof (cTransaction))]
        [DisplayPropertyCollection(false)]
        public bool TAFImport
        {
            get { return isTAFImport; }
            set { isTAFImport = value; }
        }

        [DisplayPropertyCollection(true)]
        [TypedCollection(typeof (cTransaction))]
        public override cContact Contact
        {
            get
            {
                // Lazily creates an empty customer bound to the current broker; Refresh and
                // PopulateDetails then only set its ContactID.
                if (customer == null)
                    customer = new cCustomer(this.ConnectionBroker);
                return customer;
            }
            set
            {
                // Only a cCustomer instance replaces the cached customer. A null value, or a
                // cContact that is not a cCustomer but reports IsCustomer, leaves the cached
                // customer as it was; any other contact throws.
                if (value is cCustomer)
                    customer = (cCustomer) value;
                else
                {
                    if (value != null && !value.IsCustomer)
                        throw new ArgumentException("The contact for a sales invoice MUST be a customer");
                }
            }
        }

        public override cTransactionLineList Lines
        {
            get
            {
                // Creates the list on first use and loads it from the sales ledger whenever it is
                // empty, so an invoice whose list stays empty queries again on each read.
                if (base.Lines == null)
                    base.Lines = new cTransactionLineList();
                if (base.Lines.Count == 0)
                    base.Lines.Populate(this.ConnectionBroker, this.OleConnection, this.OleTransaction, this.InvoiceID,
                        VatLedger.Sales);
                return base.Lines;
            }
            set { base.Lines = value; }
        }

        #endregion

        /// <summary>
        /// Deletes the stored lines and sales detail lines of this invoice, but only for the sales
        /// invoice, sales credit note and sales quote sub-types; for any other SubType nothing
        /// happens. Both deletes go through ConnectionBroker, not through the stored transaction.
        /// </summary>
        public void DeleteInvoiceLines()
        {
            if (this.SubType == (int) QueryLibInvoice.SubType.SalesInvoice ||
                this.SubType == (int) QueryLibInvoice.SubType.SalesCreditNote ||
                this.SubType == (int) QueryLibInvoice.SubType.SalesQuote)
            {
                QueryLibInvoice.DeleteInvoiceLines(this.ConnectionBroker, this.InvoiceID);
                QueryLibInvoice.DeleteSalesDetailLines(this.ConnectionBroker, this.InvoiceID);
            }
        }

        /// <summary>
        /// Gets or sets the Narrative for the invoice
        /// </summary>
        public override cNarrative Narrative
        {
            get
            {
                // base.Narrative is set before PopulateNarratives runs because that method adds
                // notes through this getter; with the list already present the getter returns it
                // instead of loading again.
                if (base.Narrative == null)
                {
                    base.Narrative = new cNarrative();
                    this.PopulateNarratives(this.ConnectionBroker);
                }
                return base.Narrative;
            }
            set { base.Narrative = value; }
        }

        /// <summary>
        /// Saves the header, then the lines, then for a new invoice the first narrative, all
        /// through ConnectionBroker. An error is only recorded with AddMessage, so AfterSave still
        /// fires, the flags are still cleared and the current InvoiceID is returned, which stays 0
        /// for a new invoice that failed before the header was written.
        /// </summary>
        public override int Save()
        {
            cTransactionLine objLine = new cTransactionLine(ConnectionBroker, VatLedger.Purchases);

            try
            {
                // Runs before LastChange is stamped and before anything is written.
                this.CheckForNewer();
                this.LastChange = DateTime.Now;


                // An InvoiceID of 0 marks an invoice never saved; this flag also goes to every
                // line and decides whether a note is saved.
                if (InvoiceID == 0)
                    IsNew = true;
                else
                    IsNew = false;

                // SaveInvoice returns the invoice's ID, which replaces the current one so that new
                // invoices have their key before the lines refer to it.
                this.InvoiceID = QueryLibInvoice.SaveInvoice(this.ConnectionBroker, this.InvoiceID, Contact.ContactID,
                    this.TransDate, UserRef, Reference, Type, this.SubType,
                    this.BasePaid, this.BaseInvoiceNet, this.BaseVatTotal, this.BaseInvoiceTotal,
                    this.ConvRate, this.CurrCode.CurrencyCode, this.Status, 0, this.TransactionNumber,
                    this.Recurring, this.Ongoing, this.PeriodID, this.Matched, this.LastChange);

                for (int i = 0; i < this.Lines.Count; i++)
                {
                    objLine = (cTransactionLine) this.Lines[i];
                    if (objLine.BaseGross != 0 || objLine.BaseNet != 0)
                    {
                        if (Type == (int) TransactionType.OpeningBalance)
                            objLine.OpeningBalance = true;

                        objLine.PostingLedger = VatLedger.Sales;
                        objLine.InvoiceID = this.InvoiceID;
                        objLine.InvoiceLine = i;
                        objLine.IsNew = this.IsNew;
                        objLine.TransactionDate = TransDate;
                        objLine.ConnectionBroker = ConnectionBroker;
                        // Posted invoices write VAT transactions only for TAF imports. Unposted
                        // invoices set the flag only on opening balance lines, following
                        // CashAccounting; other unposted lines keep whatever SaveVATTrans they
                        // already had.
                        if (Status == (int) TransactionStatus.Posted)
                        {
                            if (TAFImport)
                            {
                                objLine.SaveVATTrans = true;
                            }
                            else
                            {
                                objLine.SaveVATTrans = false;
                            }
                        }
                        else
                        {
                            if (objLine.OpeningBalance)
                            {
                                if (CashAccounting)
                                    objLine.SaveVATTrans = true;
                                else
                                    objLine.SaveVATTrans = false;
                            }
                        }

                        objLine.Save();
                    }
                }//for i

                // Notes are saved only when the invoice is new, so editing the narrative of an
                // existing invoice does not reach the database here.
                if (IsNew)
                {
                    var objNote = new cNote();
                    objNote = new cNote();
                    // only the first narrative of the transaction is saved with a new invoice
                    if (this.Narrative.Count > 0)
                    {
                        objNote = (cNote) this.Narrative[0];
                        QueryLibInvoice.SaveNote(this.ConnectionBroker, this.InvoiceID, objNote.Title, objNote.Narrative,
                            QueryLibInvoice.NarrativeType.NarrativeInvoice);
                    }
                }
            }
            catch (Exception err)
            {
                err.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() +
                             " : BRAROZO.SME.Invoice.cSalesInvoice.Save()";
                this.AddMessage(err);
            }

            // AfterSave and the flag reset run whether or not the try block failed.
            if (AfterSave != null)
            {
                AfterSave(this);
            }
            IsNew = false;
            HasChanged = false;

            return InvoiceID;
        }

        /// <summary>
        /// Same sequence as Save(), but every write uses the given connection and transaction, and
        /// errors are rethrown after AddMessage.
        /// </summary>
        public virtual int Save(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
        {
            cTransactionLine objLine = new cTransactionLine(ConnectionBroker, VatLedger.Purchases);

            try
            {
                this.CheckForNewer();
                this.LastChange = DateTime.Now;


                if (InvoiceID == 0)
                    IsNew = true;
                else
                    IsNew = false;

                this.InvoiceID = QueryLibInvoice.SaveInvoice(oleConnection, oleTransaction, this.InvoiceID,
                    Contact.ContactID,
                    this.TransDate, UserRef, Reference, Type, this.SubType,
                    this.BasePaid, this.BaseInvoiceNet, this.BaseVatTotal, this.BaseInvoiceTotal,
                    this.ConvRate, this.CurrCode.CurrencyCode, this.Status, 0, this.TransactionNumber,
                    this.Recurring, this.Ongoing, this.PeriodID, this.Matched, this.LastChange);

                for (int i = 0; i < this.Lines.Count; i++)
                {
                    objLine = (cTransactionLine) this.Lines[i];
                    if (objLine.BaseGross != 0 || objLine.BaseNet != 0)
                    {
                        if (Type == (int) TransactionType.OpeningBalance)
                            objLine.OpeningBalance = true;

                        objLine.PostingLedger = VatLedger.Sales;
                        objLine.InvoiceID = this.InvoiceID;
                        objLine.InvoiceLine = i;
                        objLine.IsNew = this.IsNew;
                        objLine.TransactionDate = TransDate;
                        objLine.ConnectionBroker = ConnectionBroker;
                        if (Status == (int) TransactionStatus.Posted)
                        {
                            if (TAFImport)
                            {
                                objLine.SaveVATTrans = true;
                            }
                            else
                            {
                                objLine.SaveVATTrans = false;
                            }
                        }
                        else
                        {
                            if (objLine.OpeningBalance)
                            {
                                if (CashAccounting)
                                    objLine.SaveVATTrans = true;
                                else
                                    objLine.SaveVATTrans = false;
                            }
                        }

                        objLine.Save(oleConnection, oleTransaction);
                    }
                }//for i

                if (IsNew)
                {
                    var objNote = new cNote();
                    objNote = new cNote();
                    // only the first narrative of the transaction is saved with a new invoice
                    if (this.Narrative.Count > 0)
                    {
                        objNote = (cNote) this.Narrative[0];
                        QueryLibInvoice.SaveNote(oleConnection, oleTransaction, this.InvoiceID, objNote.Title,
                            objNote.Narrative, QueryLibInvoice.NarrativeType.NarrativeInvoice);
                    }
                }
            }
            catch (Exception err)
            {
                err.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() +
                             " : BRAROZO.SME.Invoice.cSalesInvoice.Save()";
                this.AddMessage(err);
                // The error reaches the caller, so on failure AfterSave is not raised and IsNew
                // and HasChanged are left as they were.
                throw err;
            }

            if (AfterSave != null)
            {
                AfterSave(this);
            }
            IsNew = false;
            HasChanged = false;

            return InvoiceID;
        }

        public override int Refresh()
        {
            // Reloads within the connection and transaction stored by the constructor.
            return Refresh(OleConnection, OleTransaction);
        }

        /// <summary>
        /// Reads the header row for InvoiceID, then refreshes the customer, the lines and the
        /// narratives on the same connection and transaction. If no row comes back the header
        /// fields stay as they were but the later steps still run; any error is recorded with
        /// AddMessage and the current InvoiceID is returned.
        /// </summary>
        public override int Refresh(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
        {
            try
            {
                var objReader = QueryLibInvoice.SelectSalesInvoice(this.ConnectionBroker, oleConnection, oleTransaction,
                    this.InvoiceID);
                if (objReader.Read())
                {
                    Ongoing = bool.Parse(objReader[Resource.Ongoing].ToString());
                    Recurring = bool.Parse(objReader[Resource.Recurring].ToString());
                    InvoiceID = int.Parse(objReader[Resource.InvoiceID].ToString());
                    ConvRate = double.Parse(objReader[Resource.ConvRate].ToString());
                    BasePaid = double.Parse(objReader[Resource.BasePaid].ToString());
                    BaseInvoiceNet = double.Parse(objReader[Resource.BaseTotalNet].ToString());
                    BaseInvoiceTotal = double.Parse(objReader[Resource.BaseTotalGross].ToString());
                    BaseVatTotal = double.Parse(objReader[Resource.BaseTotalVAT].ToString());
                    TransDate = DateTime.Parse(objReader[Resource.TransDate].ToString());
                    Status = int.Parse(objReader[Resource.Status].ToString());
                    CurrCode.CurrencyCode = objReader[Resource.CurrCode].ToString();
                    Contact.ContactID = int.Parse(objReader[Resource.ContactID].ToString());
                    Reference = objReader[Resource.Reference].ToString();
                    Type = int.Parse(objReader[Resource.Type].ToString());
                    SubType = int.Parse(objReader[Resource.SubType].ToString());
                    // A non-zero PurchTrans value wins; otherwise the SalesTrans column gives the
                    // transaction number.
                    if (int.Parse(objReader[Resource.PurchTrans].ToString()) != 0)
                        TransactionNumber = int.Parse(objReader[Resource.PurchTrans].ToString());
                    else
                        TransactionNumber = int.Parse(objReader[Resource.SalesTrans].ToString());
                    UserRef = objReader[Resource.UserRef].ToString();
                    PeriodID = int.Parse(objReader[Resource.PeriodID].ToString());
                    Matched = bool.Parse(objReader[Resource.Matched].ToString());
                    try
                    {
                        // A null LastChange keeps the existing value; a value that fails to parse
                        // is only written to the console.
                        if (objReader[Resource.LastChange] != DBNull.Value)
                            LastChange = DateTime.Parse((objReader[Resource.LastChange].ToString()));
                    }
                    catch (Exception e)
                    {
                        Console.WriteLine(e.Message);
                    }
                }
                if (objReader != null)
                    if (!objReader.IsClosed) objReader.Close();

                // RefreshContact object
                ((cCustomer) Contact).Refresh(oleConnection, oleTransaction);

                // Get line details
                Lines.Populate(ConnectionBroker, oleConnection, oleTransaction, InvoiceID, VatLedger.Purchases);

                // Narratives
                this.PopulateNarratives(this.ConnectionBroker, oleConnection, oleTransaction);
                IsNew = false;
                HasChanged = false;
            }
            catch (Exception err)
            {
                err.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() +
                             " : BRAROZO.SME.Invoice.cSalesInvoice.Refresh()";
                this.AddMessage(err);
            }
            return this.InvoiceID;
        }

        /// <summary>
        /// Loads narratives with no connection or transaction, so the query uses the broker alone.
        /// </summary>
        private void PopulateNarratives(string connectBroker)
        {
            this.PopulateNarratives(connectBroker, null, null);
        }

        /// <summary>
        /// Appends one note per row, taking the Body and Title columns, to the existing Narrative
        /// list without clearing it; a null reader adds nothing.
        /// </summary>
        private void PopulateNarratives(string connectBroker, OleDbConnection oleConnection,
            OleDbTransaction oleTransaction)
        {
            OleDbDataReader objReader = QueryLibInvoice.SelectNarratives(connectBroker, oleConnection, oleTransaction, InvoiceID);
            if (objReader != null)
            {
                cNote oNote;
                while (objReader.Read())
                {
                    oNote = new cNote();
                    oNote.Narrative = objReader["Body"].ToString();
                    oNote.Title = objReader["Title"].ToString();
                    Narrative.Add(oNote);
                }
                objReader.Close();
            }
        }
    }

    #endregion
}
