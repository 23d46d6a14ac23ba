using System;
using BRAROZO.SME.Invoice;

namespace BRAROZO.SME.ClientSynch
{
	public partial class XMLService
	{
		private cPurchaseInvoiceList GetPurchaseInvoices(DateTime reviewStart)
		{
			cPurchaseInvoiceList myList = new cPurchaseInvoiceList();
			cPurchaseInvoiceList tmpList = new cPurchaseInvoiceList();
			myList.Populate(connectBroker);

			// Invoices last changed before reviewStart are not adjustments.
			foreach(cTransaction myInvoice in myList)
				if(myInvoice.LastChange.CompareTo(reviewStart)<0)
					tmpList.Add(myInvoice);

			// Remove all entries from tmpList from myList
			foreach(cTransaction notIncluded in tmpList)
				myList.Remove(notIncluded);

			return myList;
		}

		private cSalesInvoiceList GetSalesInvoices(DateTime reviewStart)
		{
			cSalesInvoiceList myList = new cSalesInvoiceList();
			cSalesInvoiceList tmpList = new cSalesInvoiceList();
			myList.Populate(connectBroker);

			foreach(cTransaction myInvoice in myList)
				if(myInvoice.LastChange.CompareTo(reviewStart)<0)
					tmpList.Add(myInvoice);

			foreach(cTransaction notIncluded in tmpList)
				myList.Remove(notIncluded);

			return myList;
		}

		/// <summary>
		/// Customer opening balances, stored with the type the opening balance entry gives them.
		/// </summary>
		private cSalesInvoiceList GetSalesOpeningBalances(DateTime reviewStart)
		{
			cSalesInvoiceList myList = new cSalesInvoiceList();
			cSalesInvoiceList tmpList = new cSalesInvoiceList();
			myList.Populate(connectBroker, InvoiceType.itOpeningBalances);

			foreach(cTransaction myInvoice in myList)
				if(myInvoice.LastChange.CompareTo(reviewStart)<0)
					tmpList.Add(myInvoice);

			foreach(cTransaction notIncluded in tmpList)
				myList.Remove(notIncluded);

			return myList;
		}

		/// <summary>
		/// Supplier opening balances, stored with the type the opening balance entry gives them.
		/// </summary>
		private cPurchaseInvoiceList GetPurchaseOpeningBalances(DateTime reviewStart)
		{
			cPurchaseInvoiceList myList = new cPurchaseInvoiceList();
			cPurchaseInvoiceList tmpList = new cPurchaseInvoiceList();
			myList.Populate(connectBroker, InvoiceType.itPurchaseOpeningBalances);

			foreach(cTransaction myInvoice in myList)
				if(myInvoice.LastChange.CompareTo(reviewStart)<0)
					tmpList.Add(myInvoice);

			foreach(cTransaction notIncluded in tmpList)
				myList.Remove(notIncluded);

			return myList;
		}
	}
}
