/*
 * Holds a bindable list of cJournalItem entries loaded from ledger queries and writes changed
 * entries back. Each Populate overload picks a query in QueryLibLedger by its arguments, hands the
 * reader to PopulateDetails and closes the reader in a finally block. PopulateDetails clears the
 * list, builds one item per row and stores the connection string. Update later gives that string
 * to any changed item whose ConnectionBroker is empty, then calls the item's Save.
 */
using System;
using LocalResources = BRAROZO.SME.Ledger.Resource;

namespace BRAROZO.SME.Ledger
{
	public class cJournalList: cSMEBindingList
	{
		/// <summary>
		/// Set by the last PopulateDetails call; it stays empty until a load has happened, so
		/// Update gives an empty string to items added before any load.
		/// </summary>
		private String					connectString		= "";
		private	cJournalItem			currentInstance		= null;
		public cJournalList():base(typeof(cJournalItem)){}

		/// <summary>
		/// This method populates the collection
		/// </summary>
		public void Populate(String connectBroker, String queryType){
			System.Data.OleDb.OleDbDataReader objReader = QueryLibLedger.SelectLedger(connectBroker, queryType);

			try{
				if(objReader != null)
					PopulateDetails(connectBroker, objReader);
			}finally{
				// PopulateDetails already closes the reader on success, and the IsClosed check
				// avoids a second close; the finally still closes it when a parse throws.
				if(objReader != null && !objReader.IsClosed)objReader.Close();
			}
		}
		/// <summary>
		/// This method populates the collection
		/// </summary>
		public void Populate(String connectBroker, int nNominalID, bool bGroup){
			System.Data.OleDb.OleDbDataReader objReader = QueryLibLedger.SelectLedger(connectBroker, nNominalID, bGroup);
			try{
				if(objReader != null)
					PopulateDetails(connectBroker, objReader);
			}finally{
				if(objReader != null && !objReader.IsClosed)objReader.Close();
			}
		}
		/// <summary>
		/// This method populates the collection
		/// </summary>
		public void Populate(String connectBroker, int nNominalID, int nPeriodStart, int nPeriodEnd, bool bGroup){
			System.Data.OleDb.OleDbDataReader objReader = QueryLibLedger.SelectLedger(connectBroker, nNominalID, nPeriodStart, nPeriodEnd, bGroup);

			try{
				if(objReader != null)
					PopulateDetails(connectBroker, objReader);
			}finally{
				if(objReader != null && !objReader.IsClosed)objReader.Close();
			}
		}
		/// <summary>
		/// This method populates the collection
		/// </summary>
		public void Populate(String connectBroker, int nNominalID, DateTime StartDate, DateTime EndDate, bool bGroup){
			System.Data.OleDb.OleDbDataReader objReader = QueryLibLedger.SelectLedger(connectBroker, nNominalID, StartDate, EndDate, bGroup);

			try{
				if(objReader != null)
					PopulateDetails(connectBroker, objReader);
			}finally{
				if(objReader != null && !objReader.IsClosed)objReader.Close();
			}
		}
		/// <summary>
		///	This method populates the collction reader details
		/// </summary>
		private void PopulateDetails(String connectBroker, System.Data.OleDb.OleDbDataReader objReader){
			cJournalItem ledger = new cJournalItem(connectBroker);
			connectString = connectBroker;

			// The old contents are dropped before any row is read, so an empty result leaves an
			// empty list and a parse failure part way leaves only the rows read so far.
			this.Clear();
			if(objReader != null)
				while(objReader.Read()){
					ledger = new cJournalItem(connectBroker);
					// Every column is parsed from its text form with no empty check; a DBNull
					// column becomes "" and makes int.Parse, double.Parse, DateTime.Parse or
					// bool.Parse throw, which propagates out of Populate.
					ledger.LedgerID						= int.Parse(objReader[LocalResources.LedgerID].ToString());
					ledger.NominalAccount.AccountID		= int.Parse(objReader[LocalResources.NominalID].ToString());
					ledger.TransDate					= DateTime.Parse(objReader[LocalResources.TransDate].ToString());
					ledger.LedgerRef					= objReader[LocalResources.LedgerRef].ToString();
					ledger.BatchRef						= objReader[LocalResources.BatchRef].ToString();
					ledger.BaseAmount					= double.Parse(objReader[LocalResources.BaseAmount].ToString());
					// The journal VAT amount is not read from the query, so every loaded item
					// starts with 0.
					ledger.BaseVATAmount				= 0;
					ledger.ConversionRate				= double.Parse(objReader[LocalResources.ConvRate].ToString());
					ledger.TransactionNumber			= int.Parse(objReader[LocalResources.TransNo].ToString());
					ledger.TransactionType				= int.Parse(objReader[LocalResources.TransType].ToString());
					ledger.UserReference				= objReader[LocalResources.UserRef].ToString();
					ledger.Period						= int.Parse(objReader[LocalResources.Period].ToString());
					ledger.TransAP						= bool.Parse(objReader[LocalResources.TransAP].ToString());
					ledger.CurrencyCode.CurrencyCode	= objReader[LocalResources.CurrCode].ToString();
					this.Add(ledger);
				}
			if(objReader != null && !objReader.IsClosed)objReader.Close();
		}
		
		/// <summary>
		/// Only items with HasChanged set are saved, in list order; Save's return value is ignored,
		/// so a failed save shows only in that item's queued messages.
		/// </summary>
		public override void Update(){
			for(int i=0; i<base.Count; i++)
				if(((cJournalItem)base[i]).HasChanged){
					if(((cJournalItem)base[i]).ConnectionBroker == "") ((cJournalItem)base[i]).ConnectionBroker = connectString;
					((cJournalItem)base[i]).Save();
				}
		}

		/// <summary>
		/// Holds whatever item the caller assigns; nothing in this class reads or sets it.
		/// </summary>
		public cJournalItem Instance
		{
			get{ return currentInstance;}
			set { currentInstance = value; }
		}
	}
}
