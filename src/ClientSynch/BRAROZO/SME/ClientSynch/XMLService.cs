using System;
using System.IO;
using System.Xml.Serialization;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Codes;
using BRAROZO.SME.Invoice;
using BRAROZO.SME.Ledger;
using BRAROZO.SME.Stock;

using jay.utils;

namespace BRAROZO.SME.ClientSynch
{
	public partial class XMLService
	{
		// Declare standard letter
		private const string _letterBody = "\n\nTo Whom It May Concern\n\nPlease replace this text with your message\n\n\nRegards\n\n";
		private const string _exportErrMessage = "A problem occurred serializing the object: ";
		private Generator xmlGen;
		private cNominalList _nominalList;
		private string standardLetter = "";
		private string connectBroker = "";
		private string _exportPath = "";
		private string _guid="";

		public XMLService(string exportFile)
		{
            // The path must contain a backslash after its first character, so a bare file name or
            // a path starting with a backslash leaves xmlGen null and ExportPath empty. In that
            // case AddIObjectToExport cannot write anything until ExportAdjustments runs.
            if(exportFile.IndexOf('\\')>0)
			{
				_exportPath = exportFile;
				// Validate file directory exists
				if(!IOFunctions.ValidateFileDirectory(exportFile))
					throw new System.IO.DirectoryNotFoundException("Directory for file " + exportFile + " not found");

				// This Generator has no GUID. ExportAdjustments carries its objects into one built
				// from _exportPath and _guid.
				xmlGen = new Generator(exportFile);
			}
			standardLetter = _letterBody;
		}

		public XMLService(string exportFile, string guid)
		{
			if(exportFile.IndexOf('\\')>0)
			{
				_exportPath = exportFile;
				_guid = guid;
				// Validate file directory exists
				if(!IOFunctions.ValidateFileDirectory(exportFile))
					throw new System.IO.DirectoryNotFoundException("Directory for file " + exportFile + " not found");

				xmlGen = new Generator(_exportPath, _guid);
			}
			standardLetter = _letterBody;
		}

		public string LetterText
		{
			get{ return standardLetter;}
			set{ standardLetter = value;}
		}

		public string ExportPath
		{
			get{return _exportPath;}
			set{_exportPath = value;}
		}

		public string GUID
		{
			get{return _guid;}
			set{_guid = value;}
		}

		public cNominalList NominalList
		{
			get
			{
				// Created lazily on first use. Nothing shown populates it, so unless a caller sets
				// it, the account lookups in the Get methods find no matches and leave the
				// accounts as loaded.
				if(_nominalList == null)
					_nominalList = new cNominalList();
				return _nominalList;
			}
			set{_nominalList = value;}
		}

		public void AddIObjectToExport(IObject newObject)
		{
			// Due to the type being an "IObject"
			// the serialization may throw an exception.
			try
			{
				// A null object is ignored without error. Nothing is written until
				// ExportAdjustments calls Save.
				if(newObject!=null)
					xmlGen.Add(newObject);
			}
			catch(Exception e)
			{
				// Only the inner message is kept. The original exception type and stack trace are
				// lost.
				throw new Exception(_exportErrMessage + e.Message);
			}
		}

		public string ConnectBroker
		{
			get { return connectBroker; }
			set { connectBroker = value; }
		}

		public void ExportAdjustments(DateTime reviewStart)
		{
            // Objects queued earlier through AddIObjectToExport are carried into a fresh Generator
            // for the current path and GUID, so they are saved with this export. The order of the
            // Add calls below sets the order of records in the file.
            Generator queued = xmlGen;
            xmlGen = new Generator(_exportPath, _guid);
            if(queued != null)
                foreach(System.Xml.XmlNode n in queued.Document.DocumentElement.SelectNodes("*[name()!='CompanyID']"))
                    xmlGen.Document.DocumentElement.AppendChild(xmlGen.Document.ImportNode(n, true));

			// Suppliers
            cSupplierList supplierList = GetSuppliers(reviewStart);
			if(supplierList != null)
				for(int i = 0; i < supplierList.Count; i++)
                    xmlGen.Add(supplierList[i]);

			// Customers
            cCustomerList customerList = GetCustomers(reviewStart);
			if(customerList != null)
				for(int i = 0; i < customerList.Count; i++)
                    xmlGen.Add(customerList[i]);

			// Banks
            cBankList bankList = GetBanks(reviewStart);
			if(bankList != null)
				for(int i = 0; i < bankList.Count; i++)
                    xmlGen.Add(bankList[i]);

			// Accounts
            cBankAccountList accountList = GetAccounts(reviewStart);
			if(accountList != null)
				for(int i = 0; i < accountList.Count; i++)
                    xmlGen.Add(accountList[i]);

			// Export Nominal Accounts
            cLedger ledger = GetLedger(reviewStart);
			if(ledger != null)
				for(int i = 0; i < ledger.Count; i++)
                    xmlGen.Add(ledger[i]);

			// Purchase Invoices
            cPurchaseInvoiceList purInvList = GetPurchaseInvoices(reviewStart);
			if(purInvList != null)
				for(int i = 0; i < purInvList.Count; i++)
                    xmlGen.Add(purInvList[i]);

			// Sales Invoices
            cSalesInvoiceList salInvList = GetSalesInvoices(reviewStart);
			if(salInvList != null)
				for(int i = 0; i < salInvList.Count; i++)
                    xmlGen.Add(salInvList[i]);

			// Quotes
            cQuoteList quoList = GetQuoteList(reviewStart);
			if(quoList != null)
				for(int i = 0; i < quoList.Count; i++)
                    xmlGen.Add(quoList[i]);

			// Remittances
            cRemittanceList remittList = GetRemittances(reviewStart);
			if(remittList != null)
				for(int i = 0; i < remittList.Count; i++)
                    xmlGen.Add(remittList[i]);

			// Receipts
            cReceiptList receptList = GetReceipts(reviewStart);
			if(receptList != null)
				for(int i = 0; i < receptList.Count; i++)
                    xmlGen.Add(receptList[i]);

			// Stock Transactions
            StockTransList stkTransList = GetStockTransactionList(reviewStart);
			if(stkTransList != null)
				for(int i = 0; i < stkTransList.Count; i++)
                    xmlGen.Add(stkTransList[i]);


            //Export Nominal List
            cNominalList nominalList = GetNominalList(reviewStart);
            if (nominalList != null)
                for (int i = 0; i < nominalList.Count; i++)
                    xmlGen.Add(nominalList[i]);




			// Opening Balances

			// sales
            cSalesInvoiceList salesOpeningBalances = GetSalesOpeningBalances(reviewStart);
			if(salesOpeningBalances != null)
				for(int i = 0; i < salesOpeningBalances.Count; i++)
                    xmlGen.Add(salesOpeningBalances[i]);

			// purchases
            cPurchaseInvoiceList purchOpnBalances = GetPurchaseOpeningBalances(reviewStart);
			if(purchOpnBalances != null)
				for(int i = 0; i < purchOpnBalances.Count; i++)
                    xmlGen.Add(purchOpnBalances[i]);

            // Save runs only after every list has been added, so an exception in any Get method
            // means no file is written.
            xmlGen.Save();
            xmlGen = new Generator(_exportPath, _guid);
		}

		private cSupplierList GetSuppliers(DateTime reviewStart)
		{
			cSupplierList myList = new cSupplierList();
			cSupplierList tmpList = new cSupplierList();
			myList.Populate(connectBroker);
			
			// We count the cSupplierList items are between the reviewStart date and today.
			// If the LastChange date is before reviewStart we take
			// copy row to a temporary list and take it away at the end.
			foreach(cSupplier mySupplier in myList)
				if(mySupplier.LastChange.CompareTo(reviewStart)<0)
					tmpList.Add(mySupplier);

			// Remove all entries from tmpList from myList
			foreach(cSupplier notIncluded in tmpList)
				myList.Remove(notIncluded);

			// THIS IS A BIT DUFF
			foreach(cSupplier mySupplier in myList)
			{
				// Replaces the supplier's nominal account with the matching instance from
				// NominalList, matched by AccountID. If nothing matches, the supplier keeps its
				// own account. Each supplier scans the whole list, so the cost grows with
				// suppliers times accounts.
				foreach(cNominalAccount myAccount in NominalList)
				{
					if(mySupplier.NominalAccount.AccountID==myAccount.AccountID)
					{
						mySupplier.NominalAccount = myAccount;
						break;
					}
				}
			}

			return myList;
		}

		private cNominalList GetNominalList(DateTime reviewStart)
		{
			cNominalList myList = new cNominalList();
			cNominalList tmpList = new cNominalList();
			// Only accounts created on or after reviewStart are exported. Changes to older
			// accounts are not picked up by this filter.
			myList.Populate(connectBroker,false);
			
			// We count the cNominalList items are between the reviewStart date and today.
			// If the Created date is before reviewStart we take
			// copy row to a temporary list and take it away at the end.
			foreach(cNominalAccount myNominalAccount in myList)
				if(myNominalAccount.Created.CompareTo(reviewStart)<0)
					tmpList.Add(myNominalAccount);

			// Remove all entries from tmpList from myList
			foreach(cNominalAccount notIncluded in tmpList)
				myList.Remove(notIncluded);

			return myList;
		}

		private cCustomerList GetCustomers(DateTime reviewStart)
		{
			cCustomerList myList = new cCustomerList();
			cCustomerList tmpList = new cCustomerList();
			myList.Populate(connectBroker);
			
			// We count the cCustomerList items are between the reviewStart date and today.
			// If the LastChange date is before reviewStart we take
			// copy row to a temporary list and take it away at the end.
			foreach(cCustomer myCustomer in myList)
				if(myCustomer.LastChange.CompareTo(reviewStart)<0)
					tmpList.Add(myCustomer);

			// Remove all entries from tmpList from myList
			foreach(cCustomer notIncluded in tmpList)
				myList.Remove(notIncluded);

			// THIS IS A BIT DUFF
			foreach(cCustomer myCustomer in myList)
			{
				foreach(cNominalAccount myAccount in NominalList)
				{
					if(myCustomer.NominalAccount.AccountID==myAccount.AccountID)
					{
						myCustomer.NominalAccount = myAccount;
						break;
					}
				}
			}

			return myList;
		}

		private cBankList GetBanks(DateTime reviewStart)
		{
			cBankList myList = new cBankList();
			cBankList tmpList = new cBankList();
			myList.Populate(connectBroker);
			
			// We count the cBankList items are between the reviewStart date and today.
			// If the LastChange date is before reviewStart we take
			// copy row to a temporary list and take it away at the end.
			foreach(cBank myBank in myList)
				if(myBank.LastChange.CompareTo(reviewStart)<0)
					tmpList.Add(myBank);

			// Remove all entries from tmpList from myList
			foreach(cBank notIncluded in tmpList)
				myList.Remove(notIncluded);

			// THIS IS A BIT DUFF
			foreach(cBank myBank in myList)
			{
				foreach(cNominalAccount myAccount in NominalList)
				{
					if(myBank.NominalAccount.AccountID==myAccount.AccountID)
					{
						myBank.NominalAccount = myAccount;
						break;
					}
				}
			}

			return myList;
		}

		private cBankAccountList GetAccounts(DateTime reviewStart)
		{
			cBankAccountList myList = new cBankAccountList();
			cBankAccountList tmpList = new cBankAccountList();
			myList.Populate(connectBroker);
			
			// We count the cBankAccountList items are between the reviewStart date and today.
			// If the LastChange date is before reviewStart we take
			// copy row to a temporary list and take it away at the end.
			foreach(cBankAccount myAccount in myList)
				if(myAccount.LastChange.CompareTo(reviewStart)<0)
					tmpList.Add(myAccount);

			// Remove all entries from tmpList from myList
			foreach(cBankAccount notIncluded in tmpList)
				myList.Remove(notIncluded);

			// THIS IS A BIT DUFF
			foreach(cBankAccount myAccount in myList)
			{
				foreach(cNominalAccount nomAccount in NominalList)
				{
					if(myAccount.NominalAccount.AccountID==nomAccount.AccountID)
					{
						myAccount.NominalAccount = nomAccount;
						// OldNominalAccount is set to the same instance as NominalAccount, so the
						// exported bank account shows no change of nominal account.
						myAccount.OldNominalAccount = nomAccount;
						break;
					}
				}
			}

			return myList;
		}

		private cLedger GetLedger(DateTime reviewStart)
		{
			cLedger myList = new cLedger();
			
			myList.Populate(connectBroker, "JOURNALS");
			
			// Remove rows created before reviewStart or with a
			// TransactionType of 5 or less,
			// going backwards, so I can remove the row easily.
			for(int i = myList.Count - 1; i>=0;i--)
			{
				// A journal row is kept only if it was created on or after reviewStart and its
				// TransactionType is above 5. For example, a row created on reviewStart with type
				// 6 is exported, while a type 5 row on the same day is removed.
				if(myList[i].Created.CompareTo(reviewStart)<0
					|| myList[i].TransactionType <= 5)
				{
					myList.RemoveAt(i);
				}
			}

			// THIS IS A BIT DUFF
			foreach(cLedgerItem myLedgerItem in myList)
			{
				// Narratives are loaded only for rows that survived the date and type filter.
				myLedgerItem.getNarratives();
				
				foreach(cNominalAccount myAccount in NominalList)
				{
					if(myLedgerItem.NominalAccount.AccountID==myAccount.AccountID)
					{
						myLedgerItem.NominalAccount = myAccount;
						break;
					}
				}
				// Copies the numeric VatCodeID into the VATCode's Code as text, for example 3
				// becomes "3".
				myLedgerItem.VATCode.Code=myLedgerItem.VatCodeID.ToString();
			}

			return myList;
		}

		private cRemittanceList GetRemittances(DateTime reviewStart)
		{
			cRemittanceList myList = new cRemittanceList();
			cRemittanceList tmpList = new cRemittanceList();
			myList.Populate(connectBroker);
			
			// We count the cRemittanceList items are between the reviewStart date and today.
			// If the LastChange date is before reviewStart we take
			// copy row to a temporary list and take it away at the end.
			foreach(cRemittance myRemittance in myList)
				if(myRemittance.LastChange.CompareTo(reviewStart)<0)
					tmpList.Add(myRemittance);

			// Remove all entries from tmpList from myList
			foreach(cRemittance notIncluded in tmpList)
				myList.Remove(notIncluded);

			foreach(cRemittance myRemittance in myList)
			{
                // Refreshes the supplier and bank account before export so that their details are
                // current rather than as first loaded.
                myRemittance.Supplier.Refresh();
                myRemittance.BankAccount.Refresh();
			}

			return myList;
		}

		private cReceiptList GetReceipts(DateTime reviewStart)
		{
			cReceiptList myList = new cReceiptList();
			cReceiptList tmpList = new cReceiptList();
			myList.Populate(connectBroker);
			
			// We count the cReceiptList items are between the reviewStart date and today.
			// If the LastChange date is before reviewStart we take
			// copy row to a temporary list and take it away at the end.
			foreach(cReceipt myReceipt in myList)
				if(myReceipt.LastChange.CompareTo(reviewStart)<0)
					tmpList.Add(myReceipt);

			// Remove all entries from tmpList from myList
			foreach(cReceipt notIncluded in tmpList)
				myList.Remove(notIncluded);

			// THIS IS A BIT DUFF
			foreach(cReceipt myReceipt in myList)
			{
				myReceipt.Customer.Refresh();
                // Refreshes the contact on the receipt's invoice as well as the customer, so both
                // go out with current data.
                myReceipt.Invoice.Contact.Refresh();
                // The customer is refreshed before the nominal lookup, so the lookup uses the
                // refreshed account ID.
                cCustomer thisCustomer = myReceipt.Customer;
				foreach(cNominalAccount myAccount in NominalList)
				{
					if(thisCustomer.NominalAccount.AccountID==myAccount.AccountID)
					{
						thisCustomer.NominalAccount = myAccount;
						break;
					}
				}

                myReceipt.BankAccount.Refresh();
			}

			return myList;
		}

		private cQuoteList GetQuoteList(DateTime reviewStart)
		{
			cQuoteList myList = new cQuoteList();
			cQuoteList tmpList = new cQuoteList();

			myList.Populate(connectBroker);
			// Collect quotes dated before reviewStart.
			foreach(cQuote myItem in myList)
				if(myItem.TransDate.CompareTo(reviewStart)<0)
					tmpList.Add(myItem);

			// Remove all entries from tmpList from myList
			foreach(cQuote notIncluded in tmpList)
				myList.Remove(notIncluded);


			return myList;
		}

		private StockTransList GetStockTransactionList(DateTime reviewStart)
		{
			StockTransList myList = new StockTransList();
			StockTransList tmpList = new StockTransList();
			myList.Populate(connectBroker);

			// We count the StockTransList items are between the reviewStart date and today.
			// If the LastChange date is before reviewStart we take
			// copy row to a temporary list and take it away at the end.
			foreach(stockTrans mySupplier in myList)
				if(mySupplier.LastChange.CompareTo(reviewStart)<0)
					tmpList.Add(mySupplier);

			// Remove all entries from tmpList from myList
			foreach(stockTrans notIncluded in tmpList)
				myList.Remove(notIncluded);

			return myList;
		}
		
	} // EO class
} // EO namespace
