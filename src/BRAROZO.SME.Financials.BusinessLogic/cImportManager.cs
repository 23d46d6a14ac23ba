/*
 * Collects records from an import or a client synchronisation into in-memory lists and then posts
 * them into the books through the parent appEngine. The onImport handlers receive one item at a
 * time. Each one resolves the item's codes against the parent's master lists and lookup tables,
 * then appends it to the matching pending list. ItemSelected and ItemSelectedClientSync add or
 * remove items as the user ticks them, and the client-sync version also keeps text lines for
 * unticked items. onDoImport builds a count report and, unless noAmendments is set, saves and
 * posts the pending lists. It then posts journal, bank and transfer entries and raises
 * _onImportCompleted. The lists persist between calls until onResetLists replaces them, and
 * ConnectString must be set first because every Save and Populate uses it.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Collections.Specialized;
using System.Data.SqlClient;
using BRAROZO.SME;
using BRAROZO.SME.Ledger;
using BRAROZO.SME.Invoice;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Codes;
using BRAROZO.SME.Licensing;
using BRAROZO.SME.Stock;
using BRAROZO.SME.Period;
using BRAROZO.SME.Financials.Win.Events;


namespace BRAROZO.SME.Financials.BusinessLogic
{
	/// <summary>
	/// Summary description for ImportManager.
	/// </summary>
    public class cImportManager
	{
		/// <summary>
		/// Engine that owns the master lists, lookup methods, numbering counters and posting
		/// routines. It is assigned only when the constructor gets a non-null caller, and every
		/// handler and onDoImport dereferences it.
		/// </summary>
		private appEngine _parent;		
		/// <summary>
		/// Source of the refresh events fired after posting: receipt and payment posted, nominal
		/// list, nominal transaction grid, balances and contact lists.
		/// </summary>
		private Events m_Events = new Events();
				
		/// <summary>
		/// Starts empty and is handed to every Save, Populate and new business object, so
		/// ConnectString must be assigned before onDoImport.
		/// </summary>
		private string _connectString = "";
		/// <summary>
		/// Copied from onDoImport's argument at the start of each run. SaveJournalEntry reads it
		/// later in the same run to decide whether journal VAT codes are forced.
		/// </summary>
		private int m_SourceAppID = 0;
		
		/// <summary>
		/// Raised once at the very end of onDoImport. The sender is the report text, not this
		/// manager, so handlers must cast sender to string to read it.
		/// </summary>
		public event EventHandler _onImportCompleted;
		/// <summary>
		/// Raised by each onImport handler right after it appends an item, with that item as the
		/// sender.
		/// </summary>
		private event EventHandler onItemAdded;

        /// <summary>
        /// Text lines written by UpdateCustomerExlcusions for items the client unticked.
        /// ClientSelectedExclusions returns this same collection.
        /// </summary>
        private StringCollection customerExceptions = new StringCollection();
        /// <summary>
        /// Messages for items that could not be posted, such as a missing customer or supplier, an
        /// unbalanced ledger or a failed bank transfer. onResetLists does not clear it, so messages
        /// from successive runs accumulate.
        /// </summary>
        private StringCollection importExceptions = new StringCollection();

        /// <summary>
        /// The pending lists from here down to _mvmtList are filled by the handlers and the
        /// selection methods, read by onDoImport, and replaced with empty lists by onResetLists.
        /// </summary>
        private cCustomerList _custList = new cCustomerList();
        private cSupplierList _suppList = new cSupplierList();
        private cBankList _bankList = new cBankList();
        private cBankAccountList _acctList = new cBankAccountList();
        private cLedger _ledger = new cLedger();
        private cPurchaseInvoiceList _invList = new cPurchaseInvoiceList();
        private cSalesInvoiceList _salesList = new cSalesInvoiceList();
        private cReceiptList _receiptList = new cReceiptList();
        private cRemittanceList _remittanceList = new cRemittanceList();
        private cQuoteList _quoteList = new cQuoteList();
        private cNominalList _nomList = new cNominalList();
        private StockTransList _mvmtList = new StockTransList();
        /// <summary>
        /// Scratch objects reused for each stock movement in onDoImport. _stock is rebuilt per
        /// movement, while _bin only has its BinID overwritten.
        /// </summary>
        private cStock _stock = new cStock();
        private cBin _bin = new cBin();
        
        /// <summary>
        /// Journal items built from ledger entries during onDoImport and posted in its later
        /// stages. onResetLists does not replace it, and onDoImport only adds to it.
        /// </summary>
        private cJournalList jList = new cJournalList();

		/// <summary>
		/// With a null caller, _parent stays null, and any handler or onDoImport call then fails on
		/// its first use of the parent.
		/// </summary>
		public cImportManager(appEngine caller)
		{
            if (caller != null) { _parent = caller; }
		}
					
		/// <summary>
		/// Must be assigned before any import work, because the value is copied onto every object
		/// saved or posted.
		/// </summary>
		public string ConnectString
		{
			get { return this._connectString; }
			set { this._connectString = value; }
		}

		/// <summary>
		/// Runs the whole posting pass. The report counts come from the pending lists as they
		/// stand, so items later rejected still appear in the totals. With noAmendments true, the
		/// save and post block is skipped. The journal, bank receipt and payment, and transfer
		/// stages after it still run over jList and _ledger.
		/// </summary>
		public void onDoImport(object sender, System.EventArgs e, Boolean noAmendments, int SourceAppID)
		{
			int n = 0;
			int cnt = 0;
            string endReport = "";
			
			int ledgerNumber = 0;
            string errorText = "";
            
            int lastCheck = 0;

            BRAROZO.SME.Invoice.cTransactionLine tranLine = null;


			int ctB = 0;
			int c = 0;
			int stockBatchRef = 0;

			m_SourceAppID = SourceAppID;
			cLedger newLedger = new cLedger();
			
			cPeriod period = new cPeriod(_connectString);

            ArrayList addedCount = new ArrayList();

            // Counts bank accounts for the report. It starts at the list size and subtracts one
            // for each repeated nominal AccountID and one for each cash-in-hand nominal. For
            // example, three accounts on nominal IDs 5, 5 and 7, where 7 is group F and subgroup
            // E, give 3 - 1 - 1 = 1. Accounts with no nominal are still counted.
            ctB = _acctList.Count; 

			for (c = 0; c<_acctList.Count; c++)
			{
				if(_acctList[c].NominalAccount!=null)
				{
                    // Contains is checked before Add, so the first account on a nominal ID is
                    // counted and every later one on the same ID subtracts one.
                    if (addedCount.Contains(_acctList[c].NominalAccount.AccountID)) { ctB -= 1; }
                    addedCount.Add(_acctList[c].NominalAccount.AccountID);
					if(IsCashInHand(_acctList[c].NominalAccount.Group, _acctList[c].NominalAccount.SubGroup))
					{
						ctB-=1;
					}
				}
			}
			// Only the heading of the report depends on SourceAppID. The counts that follow are
			// the same in both cases.
			if(SourceAppID==2)
			{
                endReport = string.Format("PAYE-Master Import changes:\n\n{0} customers\n{1} suppliers\n{2} banks\n", _custList.Count, _suppList.Count, _bankList.Count);
			}
			else
                endReport = string.Format("Client synchronisation recorded changes:\n\n{0} customers\n{1} suppliers\n{2} banks\n", _custList.Count, _suppList.Count, _bankList.Count);

            // ToLongDateString gives the date only, so "Finished at" shows no time of day.
            endReport += string.Format("{0} ledger entries\n{1} bank accounts\n{2} sales invoices\n", _ledger.Count, ctB, _salesList.Count);
            endReport += string.Format("{0} purchase invoices\n{1} quotes\n{2} receipts\n", _invList.Count, _quoteList.Count, _receiptList.Count);
            endReport += string.Format("{0} nominal accounts\n{1} stock movement records\n", _nomList.Count, _mvmtList.Count);
            endReport += string.Format("{0} remittances\n\nFinished at {1}", _remittanceList.Count, DateTime.Now.ToLongDateString());
			if(!noAmendments)
			{
                // For that sender key, the pending nominal accounts are not saved, although they
                // can still be referenced by the entries posted below.
                if (_parent.senderKey != "ToolsMenuPMWIntegration")
                {
                    for (n = 0; n < _nomList.Count; n++)
                    {
                        ((cNominalAccount)_nomList[n]).ConnectionBroker = _connectString;
                        ((cNominalAccount)_nomList[n]).Save();
                    }
                }
                
                // Snapshot of existing stock transactions, loaded before this loop saves anything.
                // The TransID comparison below therefore only sees records that existed before
                // this import.
                StockTransList TransList = new StockTransList();
                TransList.Populate(_connectString);
                ArrayList uniqueKeyArray = new ArrayList();
                int uniqueKey = 0;
                bool found = false;                
    

				for (n=0; n < _mvmtList.Count; n++)
				{
                    ((stockTrans)_mvmtList[n]).ConnectionBroker = _connectString;
                    ((stockTrans)_mvmtList[n]).Save();
                    
                    found = false;
                    uniqueKey = 0;
                    // uniqueKey is reset for each movement, so the search through TransList
                    // starts from the beginning every time. TransList was
                    // populated before this loop saved anything. A TransID match marks the
                    // movement as already known, and no goods are received or shipped for it.
                    while ((uniqueKey < TransList.Count) && (found == false)) { if (((stockTrans)TransList[uniqueKey]).TransID == ((stockTrans)_mvmtList[n]).TransID) { found = true; } uniqueKey += 1; }
                    // The stock item is re-read from the database for every movement, so SalePrice
                    // reflects the stored item and not the imported one.
                    _stock = new cStock(_connectString); _stock.StockID = ((stockTrans)_mvmtList[n]).StockID; _stock.Refresh(); _bin.BinID = ((stockTrans)_mvmtList[n]).BinID;
                    // A batch number is drawn from StockCount and the counter advanced for every
                    // movement, matched or not. The counter is not saved in this loop.
                    stockBatchRef = _parent.LookupCodes.Counters.StockCount;
                    _parent.LookupCodes.Counters.StockCount += 1;
                    // Types are compared after ToUpper, so "in" and "IN" both match. A movement of
                    // any other type is saved, but no goods are received or shipped for it.
                    if (((stockTrans)_mvmtList[n]).TransactionType.ToString().ToUpper() == "IN" && found == false) { _parent.ReceiveGoods(_stock, _bin, ((stockTrans)_mvmtList[n]).Quantity, ((stockTrans)_mvmtList[n]).TransDate, ((stockTrans)_mvmtList[n]).Reference, ((stockTrans)_mvmtList[n]).TransactionType, ((stockTrans)_mvmtList[n]).PeriodID, stockBatchRef); }
                    // Outgoing stock is valued at the stock item's SalePrice times the quantity,
                    // as read for this movement's item just above.
                    if (((stockTrans)_mvmtList[n]).TransactionType.ToString().ToUpper() == "OUT" && found == false) { _parent.ShipGoods(_stock, _bin, ((stockTrans)_mvmtList[n]).Quantity, ((stockTrans)_mvmtList[n]).TransDate, ((stockTrans)_mvmtList[n]).Reference, ((stockTrans)_mvmtList[n]).TransactionType, ((stockTrans)_mvmtList[n]).PeriodID, true, _stock.SalePrice * ((stockTrans)_mvmtList[n]).Quantity, stockBatchRef); }
                    
				}
			
				// Each customer is saved with isNotSaveBalances set, then the flag is cleared. The
				// customer is then put into the parent's master list so the invoice, quote and
				// receipt checks below can find it by ContactID.
				for(n=0; n < _custList.Count; n++)
				{
                    _custList[n].isNotSaveBalances = true;
                    for (c = 0; c < _salesList.Count; c++) { if (((cSalesInvoice)_salesList[c]).Contact.Code == _custList[n].Code) { _custList[n].isNotSaveBalances = true; } }
                    _custList[n].ConnectionBroker = _connectString;
					_custList[n].Save();
                    _custList[n].isNotSaveBalances = false;
 
                    // When a customer with the same code is already in the master list, Remove is
                    // called with the imported object before it is added.
                    if (CustomerExists(_custList[n].Code)) { _parent.CustomerMasterList.Remove(_custList[n]); }
                    _parent.CustomerMasterList.Add(_custList[n]);
				}
				
				for(n=0; n < _suppList.Count; n++)
				{
                    _suppList[n].isNotSaveBalances = true;
                    for (c = 0; c < _invList.Count; c++) { if (((cPurchaseInvoice)_invList[c]).Contact.Code == _suppList[n].Code) { _suppList[n].isNotSaveBalances = true; } }
                    _suppList[n].ConnectionBroker = _connectString;
					_suppList[n].Save();
                    _suppList[n].isNotSaveBalances = false;

                    if (SupplierExists(_suppList[n].Code)) { _parent.SupplierMasterList.Remove(_suppList[n]); }
                    _parent.SupplierMasterList.Add(_suppList[n]);
				}

                
                // Journal items are built only when the pending ledger balances. If it does not,
                // the error is recorded and posting still goes on with the invoices, quotes,
                // receipts and remittances below.
                if (LedgerBalances(_ledger, SourceAppID))
                {
                    for (n = 0; n < _ledger.Count; n++)
                    {
                        // For that sender key, the period is recalculated from each entry's
                        // TransDate instead of keeping the imported PeriodID.
                        if (_parent.senderKey == "ToolsMenuPMWIntegration")
                        {
                            period.GetPeriod(_ledger[n].TransDate);
                            _ledger[n].PeriodID = period.PeriodId;
                        }
                        // First pass: journal-type entries, or every entry when SourceAppID is 2.
                        if (_ledger[n].TransactionType == (int)TransactionType.JournalTransaction || SourceAppID == 2)
                        {
                            cJournalItem newJTransaction = new cJournalItem(_connectString);
                            newJTransaction = AddItemToJournals(_ledger[n]);

                            ledgerNumber = _ledger[n].TransactionNumber;

                            // For other sources, an entry that shares its TransactionNumber with
                            // the next one consumes that next entry. If the next entry is on a VAT
                            // nominal, its BaseAmount becomes the journal's BaseVATAmount. For
                            // example, entries numbered 10 for 100 and 10 for 20 on a VAT account
                            // become one journal item of 100 with VAT 20. A following entry on the
                            // same number that is not VAT is skipped all the same.
                            if (SourceAppID == 2) { } else { if ((n + 1 < _ledger.Count) && (_ledger[n + 1].TransactionNumber == ledgerNumber)) { n += 1; if (IsVatNominalAccount(_ledger[n].NominalAccount)) { newJTransaction.BaseVATAmount = _ledger[n].BaseAmount; ledgerNumber = 0; } } }

                            if (jList == null) jList = new cJournalList();
                            // For SourceAppID 2, entries of type 0 have their amount negated, for
                            // example 50 becomes -50. All entries are then retyped as journal
                            // transactions, so the journal stage below picks them up.
                            if (SourceAppID == 2)
                            {
                                if (newJTransaction.TransactionType == 0) newJTransaction.BaseAmount = -1 * newJTransaction.BaseAmount;
                                newJTransaction.TransactionType = (int)TransactionType.JournalTransaction;
                            }
                            jList.Add(newJTransaction);
                        }
                    }
                    // Second pass: bank receipts and payments. The next entry on the same number
                    // supplies the posting nominal, while BankNomID keeps the bank's nominal from
                    // the first entry. If a further entry shares the number, n moves on one more,
                    // or three more under cash accounting, and a VAT nominal there gives the
                    // negated VAT amount. For example, with bank, sales and VAT entries at 0, 1
                    // and 2 and no cash accounting, n goes 0, 1, 2 and the VAT at 2 is used.
                    for (n = 0; n < _ledger.Count; n++)
                    {
                        if (_ledger[n].TransactionType == (int)TransactionType.BankReceipt || _ledger[n].TransactionType == (int)TransactionType.BankPayment)
                        {
                            if (jList == null) { jList = new cJournalList(); }

                            cJournalItem newJTransaction = new cJournalItem(_connectString);
                            newJTransaction = AddItemToJournals(_ledger[n]);

                            if (n + 1 < _ledger.Count && _ledger[n].TransactionNumber == _ledger[n + 1].TransactionNumber)
                            {
                                n += 1; newJTransaction.NominalAccount = _ledger[n].NominalAccount;
                            }

                            if (n + 1 < _ledger.Count && _ledger[n].TransactionNumber == _ledger[n + 1].TransactionNumber)
                            {
                                if (_parent.CashAccounting) { n += 2; }
                                n += 1;
                                // The bound check is needed because the cash-accounting jump of
                                // three can pass the end of the ledger.
                                if (n < _ledger.Count && IsVatNominalAccount(_ledger[n].NominalAccount)) { newJTransaction.BaseVATAmount = -_ledger[n].BaseAmount; }
                            }
                            jList.Add(newJTransaction);
                        }
                    }
                }
                else { errorText = "Ledger does not balance"; _parent.ApplicationErrors.Add(new Exception(errorText)); importExceptions.Add(errorText); }



				// Invoices post only when the customer's ContactID is in the master list, which
				// now holds the customers saved above. SalesCount is taken and saved before
				// posting, so a number is used even if posting fails.
				for(n=0; n < _salesList.Count; n++)
				{
                    cnt = 0;
                    ((cSalesInvoice)_salesList[n]).ConnectionBroker = _connectString;
                    if (_parent.CustomerMasterList.Items(((cSalesInvoice)_salesList[n]).Contact.ContactID) != null)
                    {
                        cnt = _parent.LookupCodes.Counters.SalesCount;
                        _parent.LookupCodes.Counters.SalesCount += 1;
                        _parent.LookupCodes.Counters.Save();
                        // Credit notes have their totals negated, and so does every line with a
                        // non-zero gross. For example, a credit note of net 100 and VAT 20 posts
                        // as -100 and -20. Lines with a gross of 0 keep their values.
                        if (((cSalesInvoice)_salesList[n]).SubType == (int)InvoiceSubType.CreditNote)
                        {
                            ((cSalesInvoice)_salesList[n]).BaseVatTotal = -1 * ((cSalesInvoice)_salesList[n]).BaseVatTotal;
                            ((cSalesInvoice)_salesList[n]).BaseInvoiceNet = -1 * ((cSalesInvoice)_salesList[n]).BaseInvoiceNet;
                            ((cSalesInvoice)_salesList[n]).BaseInvoiceTotal = -1 * ((cSalesInvoice)_salesList[n]).BaseInvoiceTotal;
                            for (ctB = 0; ctB < ((cSalesInvoice)_salesList[n]).Lines.Count; ctB++)
                            {
                                tranLine = (cTransactionLine)((cSalesInvoice)_salesList[n]).Lines[ctB];
                                if (tranLine.BaseGross != 0 && ((cSalesInvoice)_salesList[n]).SubType == (int)InvoiceSubType.CreditNote)
                                {
                                    ((cTransactionLine)((cSalesInvoice)_salesList[n]).Lines[ctB]).BaseNet = -1 * tranLine.BaseNet;
                                    ((cTransactionLine)((cSalesInvoice)_salesList[n]).Lines[ctB]).BaseVat = -1 * tranLine.BaseVat;
                                    ((cTransactionLine)((cSalesInvoice)_salesList[n]).Lines[ctB]).BaseGross = -1 * tranLine.BaseGross;
                                }
                            }
                        }
                        _parent.PostManualSalesInvoice(((cSalesInvoice)_salesList[n]), cnt, false);
                    }
                    else { errorText = "Customer not found for invoice: "; _parent.ApplicationErrors.Add(new Exception(errorText)); importExceptions.Add(errorText + ((cSalesInvoice)_salesList[n]).Reference); }
				}

				// Purchase invoices follow the same steps as sales invoices, drawing PurchCount
				// and checking the supplier master list. The line loop runs for every invoice, but
				// its condition only negates lines on credit notes.
				for(n=0; n < _invList.Count; n++)
				{
                    cnt = 0;
                    ((cPurchaseInvoice)_invList[n]).ConnectionBroker = _connectString;
                    if (_parent.SupplierMasterList.Items(((cPurchaseInvoice)_invList[n]).Contact.ContactID) != null)
                    {
                        cnt = _parent.LookupCodes.Counters.PurchCount;
                        _parent.LookupCodes.Counters.PurchCount += 1;
                        _parent.LookupCodes.Counters.Save();
                        if (((cPurchaseInvoice)_invList[n]).SubType == (int)InvoiceSubType.CreditNote)
                        {
                            ((cPurchaseInvoice)_invList[n]).BaseVatTotal = -1 * ((cPurchaseInvoice)_invList[n]).BaseVatTotal;
                            ((cPurchaseInvoice)_invList[n]).BaseInvoiceNet = -1 * ((cPurchaseInvoice)_invList[n]).BaseInvoiceNet;
                            ((cPurchaseInvoice)_invList[n]).BaseInvoiceTotal = -1 * ((cPurchaseInvoice)_invList[n]).BaseInvoiceTotal;
                        }
                        for (ctB = 0; ctB < ((cPurchaseInvoice)_invList[n]).Lines.Count; ctB++)
                        {
                            tranLine = (cTransactionLine)((cPurchaseInvoice)_invList[n]).Lines[ctB];
                            if (tranLine.BaseGross != 0 && ((cPurchaseInvoice)_invList[n]).SubType == (int)InvoiceSubType.CreditNote)
                            {
                                ((cTransactionLine)((cPurchaseInvoice)_invList[n]).Lines[ctB]).BaseNet = -1 * tranLine.BaseNet;
                                ((cTransactionLine)((cPurchaseInvoice)_invList[n]).Lines[ctB]).BaseVat = -1 * tranLine.BaseVat;
                                ((cTransactionLine)((cPurchaseInvoice)_invList[n]).Lines[ctB]).BaseGross = -1 * tranLine.BaseGross;
                            }
                        }
                        _parent.PostPurchaseInvoice(((cPurchaseInvoice)_invList[n]), cnt, false);
                    }
                    else { errorText = "Supplier not found for invoice: "; _parent.ApplicationErrors.Add(new Exception(errorText)); importExceptions.Add(errorText + ((cPurchaseInvoice)_invList[n]).Reference); }
				}

                // Quotes are only saved, with no counter and no posting, and only when their
                // customer is in the master list.
                for (n = 0; n < _quoteList.Count; n++)
                {
                    ((cQuote)_quoteList[n]).ConnectionBroker = _connectString;
                    if (_parent.CustomerMasterList.Items(((cQuote)_quoteList[n]).Contact.ContactID) != null)
                        ((cQuote)_quoteList[n]).Save();
                    else { errorText = "Customer not found for quote: "; _parent.ApplicationErrors.Add(new Exception(errorText)); importExceptions.Add(errorText + ((cQuote)_quoteList[n]).Reference); }
                }

                lastCheck = 0;
				double newValue=0;
                cVATCode newVAT = null;
                bool saved = false;
                bool receiptsSaved = false;
                bool remittancesSaved = false;
           
				// Every receipt takes the current BankCount as its bank number, so all receipts in
				// one run share a number, and the counter is advanced once after the loop. Under
				// cash accounting, newValue is the receipt's BaseValue and the VAT code comes from
				// its VatCodeID, with 9 used when that is 0. Otherwise code 9 is used and newValue
				// stays 0.
				for(n=0; n < _receiptList.Count; n++)
				{
					saved = true;
					receiptsSaved = true;
                    lastCheck = 0;
					newValue=0;
                    lastCheck = _parent.LookupCodes.Counters.BankCount;
                    if (_parent.CashAccounting)
                    {
                        newValue = ((cReceipt)_receiptList[n]).BaseValue;
                        c = 0;
                        c = ((cReceipt)_receiptList[n]).VatCodeID;
                        if (c != 0)
                            newVAT = _parent.GetVatCode(c);
                        else
                            newVAT = _parent.GetVatCode(9);
                    }
                    else newVAT = _parent.GetVatCode(9);
                    ((cReceipt)_receiptList[n]).ConnectionBroker = _connectString;
                    // A receipt whose customer is missing is not posted, but its bank account
                    // below is still flagged as having transactions.
                    if (_parent.CustomerMasterList.Items(((cReceipt)_receiptList[n]).Customer.ContactID) != null)
                    _parent.PostUnallocatedCashReceipt(((cReceipt)_receiptList[n]),
                        ((cReceipt)_receiptList[n]).BaseValue, ((cReceipt)_receiptList[n]).BaseDiscount, lastCheck, newVAT,newValue, false, _parent.LookupCodes.Counters.PinSlipNo);
                    else { errorText = "Customer not found for receipt: "; _parent.ApplicationErrors.Add(new Exception(errorText)); importExceptions.Add(errorText + ((cReceipt)_receiptList[n]).Reference); }
					if(((cReceipt)_receiptList[n]).BankAccount != null)
					{
						if(((cReceipt)_receiptList[n]).BankAccount.NominalAccount != null)
						{
							SetTransactionsFlag(((cReceipt)_receiptList[n]).BankAccount.NominalAccount.AccountID);
						}
					}
				}
				// The counter is advanced once for all receipts, so the remittances below get the
				// next bank number.
				if (receiptsSaved)
				{
					_parent.LookupCodes.Counters.BankCount+=1;
					_parent.LookupCodes.Counters.Save();
				}
				// RemittanceCount is advanced before use, so the first remittance gets the old
				// value plus one. That counter is saved together with BankCount after the loop.
				// Under cash accounting, newValue is value plus discount, for example 95 + 5 =
				// 100.
				for(n=0; n < _remittanceList.Count; n++)
				{
					saved = true;
					remittancesSaved = true;
                    lastCheck = 0;
					newValue=0;
					_parent.LookupCodes.Counters.RemittanceCount = _parent.LookupCodes.Counters.RemittanceCount + 1;
					((cRemittance)_remittanceList[n]).RemittanceNumber = _parent.LookupCodes.Counters.RemittanceCount;
					lastCheck = _parent.LookupCodes.Counters.BankCount;
                    if (_parent.CashAccounting)
                    {
                        newValue = ((cRemittance)_remittanceList[n]).BaseValue + ((cRemittance)_remittanceList[n]).BaseDiscount;
                        c = 0;
                        c = ((cRemittance)_remittanceList[n]).VatCodeID;
                        if (c != 0)
                            newVAT = _parent.GetVatCode(c);
                        else
                            newVAT = _parent.GetVatCode(9);
                    }
                    else
                        newVAT = _parent.GetVatCode(9);
                    ((cRemittance)_remittanceList[n]).ConnectionBroker = _connectString;
                    if (_parent.SupplierMasterList.Items(((cRemittance)_remittanceList[n]).Supplier.ContactID) != null)
                        _parent.PostUnallocatedCashPayment(((cRemittance)_remittanceList[n]),
                        ((cRemittance)_remittanceList[n]).BaseValue, ((cRemittance)_remittanceList[n]).BaseDiscount, lastCheck, newVAT, newValue);
                    else { errorText = "Supplier not found for remittance: "; importExceptions.Add(errorText + ((cRemittance)_remittanceList[n]).Reference); _parent.ApplicationErrors.Add(new Exception(errorText)); }
					if(((cRemittance)_remittanceList[n]).BankAccount != null)
					{
						if(((cRemittance)_remittanceList[n]).BankAccount.NominalAccount != null)
						{
							SetTransactionsFlag(((cRemittance)_remittanceList[n]).BankAccount.NominalAccount.AccountID);
						}
					}
				}
				if (remittancesSaved)
				{
					_parent.LookupCodes.Counters.BankCount+=1;
					_parent.LookupCodes.Counters.Save();
				}
				// Set only when at least one receipt or remittance was processed, so a run that
				// only has invoices does not fire these refreshes or reload the master lists here.
				if(saved)
				{
					cCustomer cust = new cCustomer(_connectString);
					cSupplier supp = new cSupplier(_connectString);
					cBank bank = new cBank(_connectString);

					if (receiptsSaved) { m_Events.FireReceiptPostedEvent(); }
                    if (remittancesSaved) { m_Events.FirePaymentPostedEvent(); }
					m_Events.FireNominalListViewRefresh();
					m_Events.FireNomTransGridUpdateEvent();
					m_Events.FireUpdateBalanceNow();
					ExplorerGroups explore = new ExplorerGroups();

					// The master lists are reloaded from the database, which replaces the imported
					// objects added to them above.
					_parent.CustomerMasterList.Populate(_connectString);					
					m_Events.FireRefreshContactsListView(cust);
					_parent.SupplierMasterList.Populate(_connectString);
					m_Events.FireRefreshContactsListView(supp);
					m_Events.FireRefreshContactsListView(bank);
				}
			}
				
			// Runs whether or not noAmendments is set. Only journal-type items not on a VAT
			// nominal are collected, and a VAT-nominal item also skips the item after it.
			// SaveJournalEntry is then called once for the whole collected list, even when that
			// list is empty.
			int n1 = 0;
			cJournalItem aJTran = null;
			cJournalList normalJournalsList = new cJournalList();
			if(jList != null)
			{
				for(;n1 < jList.Count; n1++)
				{
					aJTran = (cJournalItem)jList[n1];
					if(aJTran.TransactionType == (int)TransactionType.JournalTransaction)
					{
						if(!IsVatNominalAccount(aJTran.NominalAccount)) { normalJournalsList.Add(aJTran); }
						else { n1 += 1; }
					}
				}
				SaveJournalEntry(normalJournalsList);
			}
			
			int n4 = 0;
			cJournalItem linkedJTran;
			cJournalList receiptsList = new cJournalList();
			cJournalList paymentsList = new cJournalList();
			
			// Sorts jList into three receipt types and three payment types. Journal items and
			// other types go into neither list.
			for(n4=0; n4 < jList.Count; n4++)
			{
				linkedJTran = (cJournalItem)jList[n4];
				if(linkedJTran.TransactionType == (int)TransactionType.BankReceipt || linkedJTran.TransactionType == (int)TransactionType.CashReceipt || linkedJTran.TransactionType == (int)TransactionType.ManualAccountsReceipt) 
				{					
					receiptsList.Add(linkedJTran); 
				}
				if(linkedJTran.TransactionType == (int)TransactionType.BankPayment || linkedJTran.TransactionType == (int)TransactionType.CashPayment || linkedJTran.TransactionType == (int)TransactionType.ManualAccountsPayment ) 
				{
					paymentsList.Add(linkedJTran); 
				}
			}		
			
			// Receipts are posted before payments. Each call advances BankCount only when its list
			// is non-empty, so the two lists get different bank numbers.
			SaveBankReceiptsAndPayments(receiptsList, true);
			SaveBankReceiptsAndPayments(paymentsList, false);

			cJournalItem bankTransfer = null;
			cJournalList bankTransferList = new cJournalList();
			
			// Every ledger entry is converted again through AddItemToJournals, giving new objects
			// separate from those in jList, and only those of type 10 are used. Consecutive
			// type-10 items with the same BatchRef form a pair. For example, BatchRefs T1 and T1
			// post one transfer, while T1, T2, T2 drops the lone T1 and posts the T2 pair. Entries
			// of other types in between do not break a pair.
			string id = "";
            for (n4 = 0; n4 < _ledger.Count; n4++)
            {
				bankTransfer = AddItemToJournals(_ledger[n4]);
				if(bankTransfer.TransactionType == 10)
				{
					if(bankTransfer.BatchRef != id) { bankTransferList = new cJournalList(); }
					bankTransferList.Add(bankTransfer);
					if(bankTransfer.BatchRef == id)
					{
						if(bankTransferList.Count == 2)
							DoBankTransfer((cJournalItem)bankTransferList[0], (cJournalItem)bankTransferList[1]);

						bankTransferList = null;
						bankTransferList = new cJournalList();
					}
					id = bankTransfer.BatchRef;
				}				
            }
            // The report string is passed as the sender.
            if (_onImportCompleted != null) { _onImportCompleted(endReport, new EventArgs()); }
        }

        /// <summary>
        /// A system function for external applications to report import/synchronisation excveptions
        /// </summary>
        public StringCollection ExceptionReport() { return importExceptions; }

        /// <summary>
        /// Returns the live collection, not a copy, so later selections change what a caller holds.
        /// </summary>
        public StringCollection ClientSelectedExclusions() { return customerExceptions; }

        /// <summary>
        /// Loads the bank accounts on the given nominal ID and uses only the first. If
        /// OldNominalAccount is null or has AccountID 0, it is set to the current nominal, then
        /// TransactionsPosted is set and the account saved. When no account matches, nothing
        /// happens.
        /// </summary>
        private void SetTransactionsFlag(int iBankNominalID)
        {
            cBankAccount account = null;
            cBankAccountList accounts = new cBankAccountList();
            cNominalAccount aNom = new cNominalAccount(_connectString);
            accounts.Populate(_connectString, iBankNominalID, true);
            if (accounts.Count > 0) { account = accounts[0]; }
            if (account != null)
            {
                if (account.OldNominalAccount == null)
                    account.OldNominalAccount = account.NominalAccount;
                else if (account.OldNominalAccount.AccountID == 0)
                    account.OldNominalAccount = account.NominalAccount;

                account.TransactionsPosted = true;
                account.Save();
            }
        }

        /// <summary>
        /// Both legs are matched to current nominal accounts and their VAT code Code is parsed as
        /// the VAT code id before posting. int.Parse throws on a non-numeric code, and any
        /// exception ends the transfer and is recorded in the application and import errors. A PostBankTransfer result
        /// of 1 returns without refreshing the views.
        /// </summary>
        public void DoBankTransfer(cJournalItem transferItem1, cJournalItem transferItem2)
        {
            // Both SetTransactionsFlag calls run before PostBankTransfer, so the accounts are
            // flagged and saved even when posting returns 1 or throws.
            cJournalList aList = new cJournalList();
            
            try
                {
                    transferItem1.NominalAccount = _parent.GetNominalAccount(transferItem1.NominalAccount.AccountID);
                    if (transferItem1.VATCode != null)
                        if (transferItem1.VATCode.Code != "") { transferItem1.VatCodeID = int.Parse(transferItem1.VATCode.Code); }
                    aList.Add(transferItem1);
                    transferItem2.NominalAccount = _parent.GetNominalAccount(transferItem2.NominalAccount.AccountID);
                    if (transferItem2.VATCode != null)
                        if (transferItem2.VATCode.Code != "") { transferItem2.VatCodeID = int.Parse(transferItem2.VATCode.Code); }
                    aList.Add(transferItem2);
                    SetTransactionsFlag(transferItem1.NominalAccount.AccountID);
                    SetTransactionsFlag(transferItem2.NominalAccount.AccountID);

                    if (_parent.PostBankTransfer(aList) == 1)
                    {
                        return;
                    }
                    else
                    {
                        m_Events.FireNomTransGridUpdateEvent();
                        m_Events.FireUpdateBalanceNow();
                    }
                
            }
            catch (Exception x) { _parent.ApplicationErrors.Add(x); importExceptions.Add("Bank transfer not posted: " + x.Message); }
        }
		
		/// <summary>
		/// Copies a ledger entry field by field into a new journal item marked IsNew. BankNomID is
		/// taken from the ledger nominal's AccountID, so a null NominalAccount throws here. A
		/// VATCode with a non-empty Code is replaced by the parent's VAT code whose id is that Code
		/// parsed as an int, and int.Parse throws on non-numeric text with no catch in this method.
		/// </summary>
		private cJournalItem AddItemToJournals(cLedgerItem ledgerItem)
		{				
			cJournalItem journalItem = new cJournalItem(_connectString);
			if(journalItem!=null)
			{
				journalItem.BaseAmount = ledgerItem.BaseAmount;
				journalItem.BatchRef = ledgerItem.BatchRef;
				journalItem.ConnectionBroker = ledgerItem.ConnectionBroker;
				journalItem.ConversionRate = ledgerItem.ConversionRate;
				journalItem.CountTrans = ledgerItem.CountTrans;
				journalItem.Created = ledgerItem.Created;
				journalItem.CurrencyCode = ledgerItem.CurrencyCode;				
				journalItem.IsNew = true;
				journalItem.LedgerID = ledgerItem.LedgerID;
				journalItem.LedgerRef = ledgerItem.LedgerRef;
				journalItem.Narrative = ledgerItem.Narrative;
				journalItem.NominalAccount = ledgerItem.NominalAccount;
				journalItem.Period = ledgerItem.Period;
				journalItem.PeriodID = ledgerItem.PeriodID;
				journalItem.TransactionNumber = ledgerItem.TransactionNumber;
				journalItem.TransactionType = ledgerItem.TransactionType;
				journalItem.TransAP = ledgerItem.TransAP;
				journalItem.TransDate = ledgerItem.TransDate;
				journalItem.UseDraftTable = ledgerItem.UseDraftTable;
				journalItem.UserReference = ledgerItem.UserReference;
				journalItem.VatType = ledgerItem.VatType;
				journalItem.VATCode = ledgerItem.VATCode;
				journalItem.BankNomID = ledgerItem.NominalAccount.AccountID;
				if (journalItem.VATCode != null)
					if (journalItem.VATCode.Code != "") { journalItem.VATCode = _parent.GetVatCode(int.Parse(journalItem.VATCode.Code)); }
                    else if (journalItem.VatCodeID != 0) { journalItem.VatCodeID = ledgerItem.VatCodeID; journalItem.VATCode = _parent.GetVatCode(journalItem.VatCodeID); }
			}
			return journalItem;
		}
		
		/// <summary>
		/// Every item in the list gets the same batch reference, "J" followed by the current
		/// NominalCount, for example "J42" for 42. For SourceAppID 2, each item's VAT code id is
		/// set to 9 and that text is written into its VATCode.Code. The counter advances only when
		/// posting succeeds, but the counters are saved and true is returned either way.
		/// </summary>
		private bool SaveJournalEntry(cJournalList JournalList)
		{
			bool posted = false;
			int NextNumber = 0;
			NextNumber = _parent.LookupCodes.Counters.NominalCount;
			
			foreach (cJournalItem item in JournalList)
			{
                item.BatchRef = "J" + NextNumber;
                if (m_SourceAppID == 2) { item.VatCodeID = 9; item.VATCode.Code = item.VatCodeID.ToString(); }   
            }
			posted = SaveJournalEntries(JournalList);
			
			if (posted)
				_parent.LookupCodes.Counters.NominalCount+=1;
			_parent.LookupCodes.Counters.Save();
			m_Events.FireNomTransGridUpdateEvent();
			m_Events.FireUpdateBalanceNow();
			return true;
		}
		
		/// <summary>
		/// A PostJournalEntries result of 0 or 1 counts as failure, and any other value as success.
		/// The refresh events fire in both cases.
		/// </summary>
		private bool SaveJournalEntries(cJournalList JournalList)
		{
			bool result = true;
            Int32 ret = 0;

			ret = _parent.PostJournalEntries(JournalList);
			
            if (ret == 1 || ret == 0)
			{ result = false; }
			else { result = true; }
						
			m_Events.FireNominalListViewRefresh();
			
				cBank bank = new cBank(_connectString);
				m_Events.FireRefreshContactsListView(bank);
			
			return result;
		}
		
		/// <summary>
		/// All items in one call share a single BankCount value. Each item is posted alone through
		/// a one-item list that is cleared afterwards. Receipt-type items have amount and VAT
		/// negated in place before posting, for example 100 and 20 become -100 and -20, which also
		/// changes the objects held in jList. Items whose type does not match the areReceipts flag
		/// are not posted. The counter is advanced and saved once for each non-empty list.
		/// </summary>
		private void SaveBankReceiptsAndPayments(cJournalList receipts, bool areReceipts)
		{
			int bankID = 0;
			int result = 0;
			int bankNomID = 0;			
			cJournalList aReceipt = new cJournalList();
			TransactionType transactionType = default(TransactionType);
			if(receipts.Count > 0)
			{
				bankID = _parent.LookupCodes.Counters.BankCount;
				foreach(cJournalItem item in receipts)
				{
					bankNomID = item.BankNomID;

					transactionType = (TransactionType)item.TransactionType;
					
					switch(transactionType)
					{
						case TransactionType.ManualAccountsReceipt:						
                        case TransactionType.CashReceipt:
                        case TransactionType.BankReceipt:
							item.BaseAmount = -item.BaseAmount;
							item.BaseVATAmount = -item.BaseVATAmount;
							break;
					}

					aReceipt.Add(item);
					
					if(areReceipts)						
					{
						switch(transactionType)
						{
							case TransactionType.ManualAccountsReceipt:						
							case TransactionType.CashReceipt:
							case TransactionType.BankReceipt:
								result = _parent.PostBankTransaction(aReceipt, bankNomID, bankID, true); //true =receipts
								break;
						}
					}
					else
					{
						switch(transactionType)
						{
							case TransactionType.ManualAccountsPayment:						
							case TransactionType.CashPayment:
							case TransactionType.BankPayment:
								result = _parent.PostBankTransaction(aReceipt, bankNomID, bankID, false); //false = payments
								break;
						}
					}
					aReceipt.Clear();
				}
				_parent.LookupCodes.Counters.BankCount+=1;
				_parent.LookupCodes.Counters.Save();
			}
		}
				
		/// <summary>
		/// True only for a non-null account with group F and subgroup C, and it writes a console
		/// line each time it is true.
		/// </summary>
		private bool IsVatNominalAccount(cNominalAccount nomAcc)
		{
			bool readyForVat = false;
			if (nomAcc != null) { if ((nomAcc.Group == "F") & (nomAcc.SubGroup == "C")) { Console.WriteLine("This is a vat entry"); readyForVat = true;}}
			return readyForVat;
		}
				
		/// <summary>
		/// Skipped when the code is already pending as a customer or a supplier. An existing
		/// customer's ContactID is reused, or failing that a supplier's with the same code.
		/// Category, currency, nominal (by AnalysisCode) and discount codes are replaced by the
		/// parent's objects, and any of those sub-objects being null throws.
		/// </summary>
		public void onImportCustomer(object sender, System.EventArgs e)
        {
            if (sender is cCustomer)
            {
                cCustomer c = (cCustomer)sender;
                if ((CustomerImportExists(c.Code) == false) &&
                    (SupplierImportExists(c.Code) == false))
                {
                    if (CustomerExists(c.Code)) { c.ContactID = _parent.CustomerMasterList[c.Code].ContactID; }
                    else if (SupplierExists(c.Code)) { c.ContactID = _parent.SupplierMasterList[c.Code].ContactID; }
                    c.Cat1 = _parent.GetCategoryCode(c.Cat1.Code);
                    c.Cat2 = _parent.GetCategoryCode(c.Cat2.Code);
                    c.CurrCode = _parent.GetCurrencyCode(c.CurrCode.CurrencyCode);
                    c.NominalAccount = _parent.GetNominalAccount(c.NominalAccount.AnalysisCode);
                    c.PSDisc = _parent.GetDiscountCode(c.PSDisc.Code);
                    c.ReportingCurrencyCode = _parent.GetCurrencyCode(c.ReportingCurrencyCode.CurrencyCode);
                    _custList.Add(c);
                    if (onItemAdded != null) { onItemAdded(c, new EventArgs()); }
                }
            }
        }

        /// <summary>
        /// Only pending suppliers are checked for duplicates, not pending customers.
        /// </summary>
        public void onImportSupplier(object sender, System.EventArgs e)
        {
            if (sender is cSupplier)
            {
                cSupplier s = (cSupplier)sender;
                if (SupplierImportExists(s.Code) == false)
                {
                    if (SupplierExists(s.Code)) { s.ContactID = _parent.SupplierMasterList[s.Code].ContactID; }
                    s.Cat1 = _parent.GetCategoryCode(s.Cat1.Code);
                    s.Cat2 = _parent.GetCategoryCode(s.Cat2.Code);
                    s.CurrCode = _parent.GetCurrencyCode(s.CurrCode.CurrencyCode);
                    s.NominalAccount = _parent.GetNominalAccount(s.NominalAccount.AnalysisCode);
                    s.PSDisc = _parent.GetDiscountCode(s.PSDisc.Code);
                    s.ReportingCurrencyCode = _parent.GetCurrencyCode(s.ReportingCurrencyCode.CurrencyCode);
                    _suppList.Add(s);
                    if (onItemAdded != null) { onItemAdded(s, new EventArgs()); }
                }
            }
        }

        /// <summary>
        /// There is no duplicate check, so the same bank sent twice is appended twice.
        /// </summary>
        public void onImportBank(object sender, System.EventArgs e)
        {
            if (sender is cBank)
            {
                cBank b = (cBank)sender;
                if (BankExists(b.Code)) { b.ContactID = _parent.BankMasterList[b.Code].ContactID; }
                b.Cat1 = _parent.GetCategoryCode(b.Cat1.Code);
                b.Cat2 = _parent.GetCategoryCode(b.Cat2.Code);
                b.CurrCode = _parent.GetCurrencyCode(b.CurrCode.CurrencyCode);
                b.NominalAccount = _parent.GetNominalAccount(b.NominalAccount.AnalysisCode);
                b.PSDisc = _parent.GetDiscountCode(b.PSDisc.Code);
                b.ReportingCurrencyCode = _parent.GetCurrencyCode(b.ReportingCurrencyCode.CurrencyCode);
                _bankList.Add(b);
                if (onItemAdded != null) { onItemAdded(b, new EventArgs()); }
            }
        }

        /// <summary>
        /// sender is cast without a type check, so any other type throws. When the master list has
        /// an account on the same nominal analysis code, its nominal becomes both the current and
        /// the old nominal. Otherwise both are resolved through GetNominalAccount.
        /// </summary>
        public void onImportBankAccount(object sender, System.EventArgs e)
        {
            cBankAccount c = (cBankAccount)sender;
            if (AccountExists(c.NominalAccount.AnalysisCode))
            {
                c.NominalAccount = _parent.BankAccountMasterList[c.NominalAccount.AnalysisCode].NominalAccount;
                c.OldNominalAccount = _parent.BankAccountMasterList[c.NominalAccount.AnalysisCode].NominalAccount;
            }
            else
            {
                c.NominalAccount = _parent.GetNominalAccount(c.NominalAccount.AnalysisCode);
                c.OldNominalAccount = _parent.GetNominalAccount(c.NominalAccount.AnalysisCode);
            }
            _acctList.Add(c);
            if (onItemAdded != null) { onItemAdded(c, new EventArgs()); }
        }

        /// <summary>
        /// Skipped when a pending nominal has the same AnalysisCode, and an empty code returns
        /// without adding. When the parent already knows the code, the parent's account object is
        /// stored in place of the imported one.
        /// </summary>
        public void onImportNominalAccount(object sender, System.EventArgs e)
        {
            if (sender is cNominalAccount)
            {
                cNominalAccount n = (cNominalAccount)sender;
                if (NominalAccountImportExists(n.AnalysisCode) == false)
                {
                    if (n.AnalysisCode == "6680") { Console.WriteLine("Cash in hand"); }
                    if (n.AnalysisCode == "") { return; }
                    else
                    {
                        cNominalAccount anAccount = _parent.GetNominalAccount(n.AnalysisCode);
                        if (anAccount != null) { n = anAccount; n.AccountID = anAccount.AccountID; }
                        _nomList.Add(n);
                        if (onItemAdded != null) { onItemAdded(n, new EventArgs()); }
                    }
                }
            }
        }

        /// <summary>
        /// The nominal is resolved from the parent by AnalysisCode and, failing that, from the
        /// pending _nomList. Nominal accounts that exist only in the import must therefore arrive
        /// before the ledger entries that use them.
        /// </summary>
        public void onImportLedgerEntry(object sender, System.EventArgs e)
        {
            cLedgerItem l = (cLedgerItem)sender;
            cNominalAccount temp = new cNominalAccount();
            l.CurrencyCode = _parent.GetCurrencyCode(l.CurrencyCode.CurrencyCode);
            temp = _parent.GetNominalAccount(l.NominalAccount.AnalysisCode);
            if (temp == null) { l.NominalAccount = _nomList[l.NominalAccount.AnalysisCode]; } else { l.NominalAccount = temp; }
            _ledger.Add(l);
            if (onItemAdded != null) { onItemAdded(l, new EventArgs()); }
        }

        /// <summary>
        /// True only for group F with subgroup E. It is used to leave cash-in-hand nominals out of
        /// the bank-account count and out of master bank-account substitution.
        /// </summary>
        private bool IsCashInHand(string Group, string SubGroup)
        {
            bool isCashInHand = false;
            if ((Group == "F") && (SubGroup == "E")) { isCashInHand = true; }
            return isCashInHand;
        }

        /// <summary>
        /// Unless the bank nominal is cash in hand, the bank account is swapped for the master
        /// entry on the same analysis code. The customer comes from the master list, or else from
        /// pending customers, so customers must be imported first. The nominal is then re-read by
        /// AccountID and used as both current and old nominal.
        /// </summary>
        public void onImportReceipt(object sender, System.EventArgs e)
        {
            cReceipt r = (cReceipt)sender;
            r.CurrencyCode = _parent.GetCurrencyCode(r.CurrencyCode.CurrencyCode);
            bool useMasterBankAccount = false;
            if(r.BankAccount!=null)
            {
                if((r.BankAccount.NominalAccount!=null))
                {
                    // useMasterBankAccount is set when the bank nominal is NOT cash in hand. Only then is
                    // the bank account replaced by the master entry with the same analysis code.
                    if(!(IsCashInHand(r.BankAccount.NominalAccount.Group, r.BankAccount.NominalAccount.SubGroup)))
                        useMasterBankAccount = true;
                }
            }
            if (useMasterBankAccount) { r.BankAccount = _parent.BankAccountMasterList[r.BankAccount.NominalAccount.AnalysisCode]; }
            if (_parent.CustomerMasterList[r.Customer.Code] != null) { r.Customer = _parent.CustomerMasterList[r.Customer.Code]; }
            else { r.Customer = _custList[r.Customer.Code]; }
            if (r.BankAccount != null && r.BankAccount.NominalAccount != null)
            {
                cNominalAccount temp = _parent.GetNominalAccount(r.BankAccount.NominalAccount.AccountID);
                if (temp != null) { r.BankAccount.NominalAccount = temp; r.BankAccount.OldNominalAccount = temp; }
            }
            _receiptList.Add(r);
            if (onItemAdded != null) { onItemAdded(r, new EventArgs()); }
        }

        /// <summary>
        /// Mirrors onImportReceipt with suppliers. Only the bank's current nominal is refreshed
        /// here, not OldNominalAccount.
        /// </summary>
        public void onImportRemittance(object sender, System.EventArgs e)
        {
            cRemittance r = (cRemittance)sender;
            r.CurrencyCode = _parent.GetCurrencyCode(r.CurrencyCode.CurrencyCode);
            bool useMasterBankAccount = false;
            if (r.BankAccount != null)
            {
                if ((r.BankAccount.NominalAccount != null))
                {
                    if (!(IsCashInHand(r.BankAccount.NominalAccount.Group, r.BankAccount.NominalAccount.SubGroup)))
                        useMasterBankAccount = true;
                }
            }
            if (useMasterBankAccount) { r.BankAccount = _parent.BankAccountMasterList[r.BankAccount.NominalAccount.AnalysisCode]; }
            if (_parent.SupplierMasterList[r.Supplier.Code] != null) { r.Supplier = _parent.SupplierMasterList[r.Supplier.Code]; }
            else { r.Supplier = _suppList[r.Supplier.Code]; }
            if (r.BankAccount != null && r.BankAccount.NominalAccount != null && _parent.GetNominalAccount(r.BankAccount.NominalAccount.AccountID) != null) { r.BankAccount.NominalAccount = _parent.GetNominalAccount(r.BankAccount.NominalAccount.AccountID); }
            _remittanceList.Add(r);
            if (onItemAdded != null) { onItemAdded(r, new EventArgs()); }
        }

        /// <summary>
        /// InvoiceID is reset and then taken from an existing invoice matched on contact ID, net
        /// amount and date, using the incoming contact's ID before the contact is swapped below.
        /// Line nominals (by AccountID) and VAT codes (by Code) are replaced only when the parent
        /// finds them. The contact comes from the master list, or else from pending customers.
        /// </summary>
        public void onImportSalesInvoice(object sender, System.EventArgs e)
        {
            if (sender is cSalesInvoice)
            {
                cSalesInvoice s = (cSalesInvoice)sender;
                s.InvoiceID = 0;
                if (_parent.GetInvoice(s.Contact.ContactID, s.BaseInvoiceNet, s.TransDate) != null)
                    s.InvoiceID = _parent.GetInvoice(s.Contact.ContactID, s.BaseInvoiceNet, s.TransDate).InvoiceID;
                s.CurrCode = _parent.GetCurrencyCode(s.CurrCode.CurrencyCode);
                for (int n = 0; n < s.Lines.Count; n++)
                {
                    if (_parent.GetNominalAccount(((cTransactionLine)s.Lines[n]).NominalAccount.AccountID) != null)
                        ((cTransactionLine)s.Lines[n]).NominalAccount = _parent.GetNominalAccount(((cTransactionLine)s.Lines[n]).NominalAccount.AccountID);
                    if (_parent.GetVatCode(((cTransactionLine)s.Lines[n]).VATCode.Code) != null)
                        ((cTransactionLine)s.Lines[n]).VATCode = _parent.GetVatCode(((cTransactionLine)s.Lines[n]).VATCode.Code);                    
                }
                if (_parent.CustomerMasterList[s.Contact.Code] != null) { s.Contact = _parent.CustomerMasterList[s.Contact.Code]; }
                else { s.Contact = _custList[s.Contact.Code]; }
                _salesList.Add(s);
                if (onItemAdded != null) { onItemAdded(s, new EventArgs()); }
            }
        }

        /// <summary>
        /// Same steps as onImportSalesInvoice, with the contact resolved from the supplier master
        /// list or else from pending suppliers.
        /// </summary>
        public void onImportPurchaseInvoice(object sender, System.EventArgs e)
        {
            if (sender is cPurchaseInvoice)
            {
                cPurchaseInvoice p = (cPurchaseInvoice)sender;
                p.InvoiceID = 0;
                if (_parent.GetInvoice(p.Contact.ContactID, p.BaseInvoiceNet, p.TransDate) != null)
                    p.InvoiceID = _parent.GetInvoice(p.Contact.ContactID, p.BaseInvoiceNet, p.TransDate).InvoiceID;
                p.CurrCode = _parent.GetCurrencyCode(p.CurrCode.CurrencyCode);
                for (int n = 0; n < p.Lines.Count; n++)
                {
                    if (_parent.GetNominalAccount(((cTransactionLine)p.Lines[n]).NominalAccount.AccountID) != null)    
                        ((cTransactionLine)p.Lines[n]).NominalAccount = _parent.GetNominalAccount(((cTransactionLine)p.Lines[n]).NominalAccount.AccountID);
                    if (_parent.GetVatCode(((cTransactionLine)p.Lines[n]).VATCode.Code) != null)
                        ((cTransactionLine)p.Lines[n]).VATCode = _parent.GetVatCode(((cTransactionLine)p.Lines[n]).VATCode.Code);                    
                }
                if (_parent.SupplierMasterList[p.Contact.Code] != null) { p.Contact = _parent.SupplierMasterList[p.Contact.Code]; }
                else { p.Contact = _suppList[p.Contact.Code]; }
                _invList.Add(p);
                if (onItemAdded != null) { onItemAdded(p, new EventArgs()); }
            }
        }

        /// <summary>
        /// Only currency and contact are resolved, with the contact taken from the master list or
        /// else from pending customers.
        /// </summary>
        public void onImportQuote(object sender, System.EventArgs e)
        {
            if (sender is cQuote)
            {
                cQuote q = (cQuote)sender;
                q.CurrCode = _parent.GetCurrencyCode(q.CurrCode.CurrencyCode);
                if (_parent.CustomerMasterList[q.Contact.Code] != null) { q.Contact = _parent.CustomerMasterList[q.Contact.Code]; }
                else { q.Contact = _custList[q.Contact.Code]; }
                _quoteList.Add(q);
                if (onItemAdded != null) { onItemAdded(q, new EventArgs()); }
            }
        }

        /// <summary>
        /// Movements are stored as received, with no code resolution. onDoImport resolves stock and
        /// bin when it posts them.
        /// </summary>
        public void onImportStockTrans(object sender, System.EventArgs e)
        {
            if (sender is stockTrans)
            {
                stockTrans m = (stockTrans)sender;
                _mvmtList.Add(m);
                if (onItemAdded != null) { onItemAdded(m, new EventArgs()); }
            }
        }

        /// <summary>
        /// Replaces every pending list, including quotes, with a new empty one. jList, both
        /// exception collections and the _stock and _bin scratch objects keep their contents.
        /// </summary>
        public void onResetLists(object sender, System.EventArgs e)
        {
            _acctList = null;
            _custList = null;
            _suppList = null;
            _bankList = null;
            _ledger = null;
            _invList = null;
            _salesList = null;
            _receiptList = null;
            _remittanceList = null;
            _nomList = null;
            _mvmtList = null;

            _acctList = new cBankAccountList();
            _custList = new cCustomerList();
            _suppList = new cSupplierList();
            _bankList = new cBankList();
            _ledger = new cLedger();
            _invList = new cPurchaseInvoiceList();
            _salesList = new cSalesInvoiceList();
            _receiptList = new cReceiptList();
            _remittanceList = new cRemittanceList();
            _quoteList = new cQuoteList();
            _nomList = new cNominalList();
            _mvmtList = new StockTransList();
        }

        /// <summary>
        /// These lookups return true when the indexer yields an entry for the code. The ones ending
        /// in Exists check the parent's master lists, while the ones ending in ImportExists check
        /// this manager's pending lists.
        /// </summary>
        private bool CustomerExists(string code)
        {
            if (_parent.CustomerMasterList[code] != null)
                return true;
            else
                return false;
        }
        
        private bool CustomerImportExists(string code)
        {
            if (_custList[code] != null)
                return true;
            else
                return false;
        }
        
        private bool SupplierExists(string code)
        {
            if (_parent.SupplierMasterList[code] != null)
                return true;
            else
                return false;
        }
                
        private bool SupplierImportExists(string code)
        {
            if (_suppList[code] != null)
                return true;
            else
                return false;
        }
        
        private bool NominalAccountImportExists(string code)
        {
            if (_nomList[code] != null) { return true; }
            else { return false; }    
        }
        
        private bool BankExists(string code)
        {
            if (_parent.BankMasterList[code] != null)
                return true;
            else
                return false;
        }
        
        private bool AccountExists(string nominalCode)
        {
            if (_parent.BankAccountMasterList[nominalCode] != null)
                return true;
            else
                return false;
        }

        /// <summary>
        /// For SourceAppID 2, entries of type 0 are debits and all others credits, and the ledger
        /// balances when both sides agree. For example, type 0 for 100 and type 1 for 100 at rate 1
        /// give 100 = 100. Otherwise the sign decides, and debits must equal minus credits: 120
        /// against -100 and -20 gives 120 = 120. Amounts are multiplied by ConversionRate and
        /// rounded to two places, and an empty list balances.
        /// </summary>
        private bool LedgerBalances(cLedger balanceList, int SourceAppID)
        {
            double debits = 0;
            double credits = 0;

            for (int n = 0; n < balanceList.Count; n++)
                if (SourceAppID == 2)
                    if (balanceList[n].TransactionType == 0)
                        debits = debits + (balanceList[n].BaseAmount * balanceList[n].ConversionRate);
                    else
                        credits = credits + (balanceList[n].BaseAmount * balanceList[n].ConversionRate);
                else
                    if (balanceList[n].BaseAmount > 0)
                        debits = debits + (balanceList[n].BaseAmount * balanceList[n].ConversionRate);
                    else
                        credits = credits + (balanceList[n].BaseAmount * balanceList[n].ConversionRate);

            if (SourceAppID == 2)
                if ((Math.Round(debits, 2) == Math.Round(credits, 2)))
                    return true;
                else
                    return false;
            else
                if ((Math.Round(debits, 2) == Math.Round((-1 * credits), 2)))
                    return true;
                else
                    return false;
        }
        
        public enum enumLedgerType : int
		{
			Sales = 0,
			Purchase = 1,
		}

        /// <summary>
        /// A system function call to save the itens the client selected to be synchronised.            
        /// Used to create a properly indexed list for saving in SQL
        /// </summary>
        /// <param name="listName"> the name of the item list in the Import Form (tableName)</param>
        /// <param name="e">the event info broadcast from the checked item event</param>        
        public void ItemSelected(object listName, BRAROZO.SME.ClientSynch.ImportEventArgs e)
        {            
            // Any exception, such as a bad cast or a null property, is swallowed, so the item is
            // simply not added or removed.
            try
            {
                // Unknown list names fall through with no change. This method has no "customers"
                // case.
                switch (listName.ToString())
                {
                    case "nominal accounts":
                        if (e.CurrentValue == true)
                        {
                            // Ticking a nominal is ignored when one with the same AccountID is
                            // already pending. Unticking calls Remove with the sender for each
                            // matching entry.
                            for (int n = 0; n < _nomList.Count; n++) { if (((cNominalAccount)_nomList[n]).AccountID == ((cNominalAccount)e.sender).AccountID) { return; } }
                            _nomList.Add((cNominalAccount)e.sender);
                        }
                        else { for (int n = 0; n < _nomList.Count; n++) { if (((cNominalAccount)_nomList[n]).AccountID == ((cNominalAccount)e.sender).AccountID) { _nomList.Remove((cNominalAccount)e.sender); } } }
                        break;
                    case "stock trans":
                        if (e.CurrentValue == true)
                        {
                            // Stock movements are matched with Equals, not by a key field.
                            for (int n = 0; n < _mvmtList.Count; n++) { if (((stockTrans)_mvmtList[n]).Equals((stockTrans)e.sender)) { return; } }
                            _mvmtList.Add((stockTrans)e.sender);
                        }
                        else { for (int n = 0; n < _mvmtList.Count; n++) { if (((stockTrans)_mvmtList[n]).Equals((stockTrans)e.sender)) { _mvmtList.Remove((stockTrans)e.sender); } } }
                        break;
                    case "suppliers":
                        // Suppliers and banks are matched by Code when added, but removed by
                        // passing the object itself.
                        if (e.CurrentValue == true) { if (_suppList[((cSupplier)e.sender).Code] == null) { _suppList.Add((cSupplier)e.sender); } }
                        else { _suppList.Remove((cSupplier)e.sender); }
                        break;
                    case "banks":
                        if (e.CurrentValue == true) { if (_bankList[((cBank)e.sender).Code] == null) { _bankList.Add((cBank)e.sender); } }
                        else { _bankList.Remove((cBank)e.sender); }
                        break;
                    case "sales invoices":
                        // Invoices are keyed by contact code, net amount and date. A second
                        // invoice for the same customer with the same net on the same day is
                        // therefore treated as already selected.
                        if (e.CurrentValue == true) { if (_salesList[((cSalesInvoice)e.sender).Contact.Code, ((cSalesInvoice)e.sender).BaseInvoiceNet, ((cSalesInvoice)e.sender).TransDate] == null) { _salesList.Add((cSalesInvoice)e.sender); } }
                        else { _salesList.Remove((cSalesInvoice)e.sender); }
                        break;
                    case "purchase invoices":
                        if (e.CurrentValue == true) { if (_invList[((cPurchaseInvoice)e.sender).Contact.Code, ((cPurchaseInvoice)e.sender).BaseInvoiceNet, ((cPurchaseInvoice)e.sender).TransDate] == null) { _invList.Add((cPurchaseInvoice)e.sender); } }
                        else { _invList.Remove((cPurchaseInvoice)e.sender); }
                        break;
                    case "quotes":
                        if (e.CurrentValue == true) { if (_quoteList[((cQuote)e.sender).Contact.Code, ((cQuote)e.sender).BaseQuoteNet, ((cQuote)e.sender).TransDate] == null) { _quoteList.Add((cQuote)e.sender); } }
                        else { _quoteList.Remove((cQuote)e.sender); }
                        break;
                    case "ledger entries":
                        // Ledger entries are keyed by nominal analysis code, date and amount, so
                        // two identical postings on one day collapse to one.
                        if (e.CurrentValue == true) { if (_ledger[((cLedgerItem)e.sender).NominalAccount.AnalysisCode, ((cLedgerItem)e.sender).TransDate, ((cLedgerItem)e.sender).BaseAmount] == null) { _ledger.Add((cLedgerItem)e.sender); } }
                        else { _ledger.Remove((cLedgerItem)e.sender); }
                        break;
                    case "receipts":
                        // Receipts and remittances are keyed by contact code, linked invoice ID
                        // and value, and a null Invoice throws into the empty catch.
                        if (e.CurrentValue == true) { if (_receiptList[((cReceipt)e.sender).Customer.Code, ((cReceipt)e.sender).Invoice.InvoiceID, ((cReceipt)e.sender).BaseValue] == null) { _receiptList.Add((cReceipt)e.sender); } }
                        else { _receiptList.Remove((cReceipt)e.sender); }
                        break;
                    case "remittances":
                        if (e.CurrentValue == true) { if (_remittanceList[((cRemittance)e.sender).Supplier.Code, ((cRemittance)e.sender).Invoice.InvoiceID, ((cRemittance)e.sender).BaseValue] == null) { _remittanceList.Add((cRemittance)e.sender); } }
                        else { _remittanceList.Remove((cRemittance)e.sender); }
                        break;
                    case "bank accounts":
                        // Bank accounts are keyed by their nominal's analysis code.
                        if (e.CurrentValue == true) { if (_acctList[((cBankAccount)e.sender).NominalAccount.AnalysisCode] == null) { _acctList.Add((cBankAccount)e.sender); } }
                        else { _acctList.Remove((cBankAccount)e.sender); }
                        break;
                }
            }
            catch { }

        }

        /// <summary>
        /// A system function call to save the itens the client selected to be synchronised, also inputs the
        /// exceptions of items the client chose NOT to export.
        /// Used to create a properly indexed list for saving in SQL and an collection to be 
        /// sent back to the client of what was NOT synched
        /// </summary>
        /// <param name="listName">the name of the item list in the Import Form (tableName)</param>
        /// <param name="sender">for instance ledger entries</param>
        /// <param name="e">the event passed in the args contains the new value i.e. true or false as well
        /// as the item involvedt and the event type (AfterChecked).</param>
        public void ItemSelectedClientSync(object listName, object sender, BRAROZO.SME.ClientSynch.ImportEventArgs e)
        {           
    
            // Exceptions here are written to the console only. Ticking removes the item's
            // exclusion text and unticking adds it, so customerExceptions ends up listing the
            // unticked items.
            try
            {
                switch (listName.ToString())
                {
                    case "nominal accounts":
                        if (e.CurrentValue == true)
                        {
                            // Unlike ItemSelected, nominal accounts are matched by AnalysisCode,
                            // and the entry found in the list is the one removed.
                            for (int n = 0; n < _nomList.Count; n++) { if (((cNominalAccount)_nomList[n]).AnalysisCode == ((cNominalAccount)sender).AnalysisCode) { return; } }
                            _nomList.Add((cNominalAccount)sender);
                            UpdateCustomerExlcusions(((cNominalAccount)sender).AccountID.ToString(), listName.ToString(), ((cNominalAccount)sender).Description, "", "", false);
                        }
                        else { for (int n = 0; n < _nomList.Count; n++) { if (((cNominalAccount)_nomList[n]).AnalysisCode == ((cNominalAccount)sender).AnalysisCode) { _nomList.Remove((cNominalAccount)_nomList[n]); UpdateCustomerExlcusions(((cNominalAccount)sender).AccountID.ToString(), listName.ToString(), ((cNominalAccount)sender).Description, "", "", true); } } }
                        break;
                    case "stock trans":
                        if (e.CurrentValue == true)
                        {
                            for (int n = 0; n < _mvmtList.Count; n++) { if (((stockTrans)_mvmtList[n]).Equals(sender)) { return; } }
                            _mvmtList.Add((stockTrans)sender);
                            UpdateCustomerExlcusions(((stockTrans)sender).Code.ToString(), listName.ToString(), ((stockTrans)sender).Reference, "", "", false);
                        }
                        else { for (int n = 0; n < _mvmtList.Count; n++) { if (((stockTrans)_mvmtList[n]).Equals(sender)) { _mvmtList.Remove(sender); UpdateCustomerExlcusions(((stockTrans)sender).Code.ToString(), listName.ToString(), ((stockTrans)sender).Reference, "", "", true); } } }
                        break;
                    case "suppliers":
                        if (e.CurrentValue == true) { if (_suppList[((cSupplier)sender).Code] == null) { _suppList.Add((cSupplier)sender); UpdateCustomerExlcusions(((cSupplier)sender).Code.ToString(), listName.ToString(), "n/a", "", "", false); } }
                        else { _suppList.Remove((cSupplier)sender); UpdateCustomerExlcusions(((cSupplier)sender).Code.ToString(), listName.ToString(), "n/a", "", "", true); }
                        break;
                    // Customers can be selected only through this method.
                    case "customers":
                        if (e.CurrentValue == true) { if (_custList[((cCustomer)sender).Code] == null) { _custList.Add((cCustomer)sender); UpdateCustomerExlcusions(((cCustomer)sender).Code.ToString(), listName.ToString(), "n/a", "", "", false); } }
                        else { _custList.Remove((cCustomer)sender); UpdateCustomerExlcusions(((cCustomer)sender).Code.ToString(), listName.ToString(), "n/a", "", "", true); }
                        break;
                    case "banks":
                        if (e.CurrentValue == true) { if (_bankList[((cBank)sender).Code] == null) { _bankList.Add((cBank)sender); UpdateCustomerExlcusions(((cBank)sender).Code.ToString(), listName.ToString(), "n/a", "", "", false); } }
                        else { _bankList.Remove((cBank)sender); UpdateCustomerExlcusions(((cBank)sender).Code.ToString(), listName.ToString(), "n/a", "", "", true); }
                        break;
                    case "sales invoices":
                        // The exclusion text includes reference, net and VAT, so removing it needs
                        // those values unchanged since the text was added.
                        if (e.CurrentValue == true) { if (_salesList[((cSalesInvoice)sender).Contact.Code, ((cSalesInvoice)sender).BaseInvoiceNet, ((cSalesInvoice)sender).TransDate] == null) { _salesList.Add((cSalesInvoice)sender); UpdateCustomerExlcusions(((cSalesInvoice)sender).Contact.Code.ToString(), listName.ToString(), ((cSalesInvoice)sender).Reference, ((cSalesInvoice)sender).BaseInvoiceNet.ToString(), ((cSalesInvoice)sender).BaseVatTotal.ToString(), false); } }
                        else { _salesList.Remove((cSalesInvoice)sender); UpdateCustomerExlcusions(((cSalesInvoice)sender).Contact.Code.ToString(), listName.ToString(), ((cSalesInvoice)sender).Reference, ((cSalesInvoice)sender).BaseInvoiceNet.ToString(), ((cSalesInvoice)sender).BaseVatTotal.ToString(), true); }
                        break;
                    case "purchase invoices":
                        if (e.CurrentValue == true) { if (_invList[((cPurchaseInvoice)sender).Contact.Code, ((cPurchaseInvoice)sender).BaseInvoiceNet, ((cPurchaseInvoice)sender).TransDate] == null) { _invList.Add((cPurchaseInvoice)sender); UpdateCustomerExlcusions(((cPurchaseInvoice)sender).Contact.Code.ToString(), listName.ToString(), ((cPurchaseInvoice)sender).Reference, ((cPurchaseInvoice)sender).BaseInvoiceNet.ToString(), ((cPurchaseInvoice)sender).BaseVatTotal.ToString(), false); } }
                        else { _invList.Remove((cPurchaseInvoice)sender); UpdateCustomerExlcusions(((cPurchaseInvoice)sender).Contact.Code.ToString(), listName.ToString(), ((cPurchaseInvoice)sender).Reference, ((cPurchaseInvoice)sender).BaseInvoiceNet.ToString(), ((cPurchaseInvoice)sender).BaseVatTotal.ToString(), true); }
                        break;
                    case "quotes":
                        if (e.CurrentValue == true) { if (_quoteList[((cQuote)sender).Contact.Code, ((cQuote)sender).BaseQuoteNet, ((cQuote)sender).TransDate] == null) { _quoteList.Add((cQuote)sender); UpdateCustomerExlcusions(((cQuote)sender).Contact.Code.ToString(), listName.ToString(), ((cQuote)sender).Reference, ((cQuote)sender).BaseQuoteNet.ToString(), ((cQuote)sender).BaseVatTotal.ToString(), false); } }
                        else { _quoteList.Remove((cQuote)sender); UpdateCustomerExlcusions(((cQuote)sender).Contact.Code.ToString(), listName.ToString(), ((cQuote)sender).Reference, ((cQuote)sender).BaseQuoteNet.ToString(), ((cQuote)sender).BaseVatTotal.ToString(), true); }
                        break;
                    case "ledger entries":
                        if (e.CurrentValue == true) { if (_ledger[((cLedgerItem)sender).NominalAccount.AnalysisCode, ((cLedgerItem)sender).TransDate, ((cLedgerItem)sender).BaseAmount] == null) { _ledger.Add((cLedgerItem)sender); UpdateCustomerExlcusions(((cLedgerItem)sender).NominalAccount.AnalysisCode.ToString(), listName.ToString(), "n/a", ((cLedgerItem)sender).BaseAmount.ToString(), "", false); } }
                        else { _ledger.Remove((cLedgerItem)sender); UpdateCustomerExlcusions(((cLedgerItem)sender).NominalAccount.AnalysisCode.ToString(), listName.ToString(), "n/a", ((cLedgerItem)sender).BaseAmount.ToString(), "", true); }
                        break;
                    case "receipts":
                        if (e.CurrentValue == true) { if (_receiptList[((cReceipt)sender).Customer.Code, ((cReceipt)sender).Invoice.InvoiceID, ((cReceipt)sender).BaseValue] == null) { _receiptList.Add((cReceipt)sender); UpdateCustomerExlcusions(((cReceipt)sender).Customer.Code.ToString(), listName.ToString(), ((cReceipt)sender).Reference, "", "", false); } }
                        else { _receiptList.Remove((cReceipt)sender); UpdateCustomerExlcusions(((cReceipt)sender).Customer.Code.ToString(), listName.ToString(), ((cReceipt)sender).Reference, "", "", true); }
                        break;
                    case "remittances":
                        if (e.CurrentValue == true) { if (_remittanceList[((cRemittance)sender).Supplier.Code, ((cRemittance)sender).Invoice.InvoiceID, ((cRemittance)sender).BaseValue] == null) { _remittanceList.Add((cRemittance)sender); UpdateCustomerExlcusions(((cRemittance)sender).Supplier.Code.ToString(), listName.ToString(), ((cRemittance)sender).Reference, "", "", false); } }
                        else {  _remittanceList.Remove((cRemittance)sender); UpdateCustomerExlcusions(((cRemittance)sender).Supplier.Code.ToString(), listName.ToString(), ((cRemittance)sender).Reference, "", "", true); }
                        break;
                    case "bank accounts":
                        if (e.CurrentValue == true) { if (_acctList[((cBankAccount)sender).NominalAccount.AnalysisCode] == null) { _acctList.Add((cBankAccount)sender); UpdateCustomerExlcusions(((cBankAccount)sender).NominalAccount.AnalysisCode.ToString(), listName.ToString(), "n/a", "", "", false); } }
                        else { _acctList.Remove((cBankAccount)sender); UpdateCustomerExlcusions(((cBankAccount)sender).NominalAccount.AnalysisCode.ToString(), listName.ToString(), "n/a", "", "", true); }

                        break;
                }
            }
            catch (Exception x) { Console.WriteLine(x.Message); }
        }

        /// <summary>
        /// Builds one line from the arguments, for example "suppliers Code: A1 Ref: n/a" followed
        /// by two spaces when net and VAT are empty. With add set, the line is appended only if
        /// absent. Otherwise the first equal line is removed, and nothing happens when none
        /// matches.
        /// </summary>
        private void UpdateCustomerExlcusions(string code, string name, string reference, string netTotal, string vatTotal, bool add)
        {
            try
            {
                string temp = (name + " Code: " + code + " Ref: " + reference + " " + netTotal + " " + vatTotal);
                if (add) { if (customerExceptions.Contains(temp) == false) { customerExceptions.Add(temp); } }
                else { int delkey = customerExceptions.IndexOf(temp); customerExceptions.Remove(temp); }
            }
            catch (Exception x) { Console.WriteLine(x.Message); }
        }

        //end class
    }
	//end namespace
}
