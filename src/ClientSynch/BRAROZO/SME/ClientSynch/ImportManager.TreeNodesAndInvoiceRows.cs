using System;
using System.Windows.Forms;
using BRAROZO.SME.Codes;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Invoice;
using BRAROZO.SME.Ledger;
using cStockTrans = BRAROZO.SME.Stock.stockTrans;

namespace BRAROZO.SME.ClientSynch {
	public partial class ImportManager
	{
		#region Tree logic

		/// <summary>
		/// Called by the importer for each record it rebuilds (the record is the sender): the record
		/// goes into the list of its group and gets a node under that group, tagged with the record
		/// so that selecting it shows its summary. A record of no known group is ignored.
		/// </summary>
		private void AddTreeNode(object sender, EventArgs e)
		{
			string group;
			string text;

			if (sender is cCustomer)
			{
				_custList.Add(sender);
				group = _customer;
				text = ((cCustomer)sender).Code;
			}
			else if (sender is cSupplier)
			{
				_suppList.Add(sender);
				group = _supplier;
				text = ((cSupplier)sender).Code;
			}
			else if (sender is cBank)
			{
				_bankList.Add(sender);
				group = _bank;
				text = ((cBank)sender).Code;
			}
			else if (sender is cBankAccount)
			{
				_acctList.Add(sender);
				group = _bankAcct;
				text = ((cBankAccount)sender).NominalAccount.AnalysisCode;
			}
			else if (sender is cLedgerItem)
			{
				_ledger.Add(sender);
				group = _ledgerEnt;
				text = ((cLedgerItem)sender).NominalAccount.AnalysisCode;
			}
			else if (sender is cSalesInvoice)
			{
				_salesList.Add(sender);
				group = _sales;
				text = ((cSalesInvoice)sender).Reference;
			}
			else if (sender is cPurchaseInvoice)
			{
				_invList.Add(sender);
				group = _purchase;
				text = ((cPurchaseInvoice)sender).Reference;
			}
			else if (sender is cQuote)
			{
				_quoteList.Add(sender);
				group = _quote;
				text = ((cQuote)sender).Reference;
			}
			else if (sender is cReceipt)
			{
				_receiptList.Add(sender);
				group = _receipt;
				text = ((cReceipt)sender).Reference;
			}
			else if (sender is cRemittance)
			{
				_remittanceList.Add(sender);
				group = _remittance;
				text = ((cRemittance)sender).Reference;
			}
			else if (sender is cNominalAccount)
			{
				_nominalList.Add(sender);
				group = _nomAccounts;
				text = ((cNominalAccount)sender).AnalysisCode;
			}
			else if (sender is cStockTrans)
			{
				_movementList.Add(sender);
				group = _stockTrans;
				text = ((cStockTrans)sender).Code;
			}
			else
				return;

			TreeNode node = new TreeNode(text);
			node.Tag = sender;
			_clientSynchForm.AddNode(node, group);
		}

		#endregion

		#region Binding and data setting

		private ListViewItem[] BindSalesInvoice()
		{
			ListViewItem[] items = new ListViewItem[_salesList.Count];
			for (int i=0;i<_salesList.Count;i++)
			{
				items[i] = BindInvoice((cTransaction)_salesList[i]);
				items[i].Tag = _salesList[i];
			}
			
			return items;
		}

		private ListViewItem[] BindPurchInvoice()
		{
			ListViewItem[] items = new ListViewItem[_invList.Count];
			for (int i=0;i<_invList.Count;i++)
			{
				items[i] = BindInvoice((cTransaction)_invList[i]);
				items[i].Tag = _invList[i];
			}
			
			return items;
		}

		/// <summary>
		/// One ticked row in the invoice layout: date, reference, contact, net, VAT total, lines.
		/// </summary>
		private ListViewItem BindInvoice(cTransaction invoice)
		{
			ListViewItem item = new ListViewItem();
			item.Text = invoice.TransDate.ToShortDateString();
			item.SubItems.Add(invoice.Reference);
			item.SubItems.Add(invoice.Contact.Name);
			item.SubItems.Add(invoice.BaseInvoiceNet.ToString());
			item.SubItems.Add(invoice.BaseVatTotal.ToString());
			item.SubItems.Add(invoice.Lines.Count.ToString());
			item.Checked = true;
			return item;
		}

		#endregion
	}
}
