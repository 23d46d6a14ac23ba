/*
 * Holds a bindable list of cLedgerItem entries, fills it from one of several ledger queries in
 * QueryLibLedger and saves changed entries back. The Populate overloads differ only in the filter
 * they pass to SelectLedger: query type, nominal and batch, nominal group, ledger ID, transaction
 * number, period range or date range. Each one passes the reader to PopulateDetails and then
 * closes it if it is still open. PopulateDetails clears the list, turns each row into an item with
 * defaults for empty columns and records the connection string that Update later gives to items
 * lacking one. Two indexers look items up: one by nominal code, date and amount, the other by
 * position, returning a blank item when the index is too large.
 */
using System;
using System.Data.OleDb;
using LocalResources = BRAROZO.SME.Ledger.Resource;

namespace BRAROZO.SME.Ledger
{
	public class cLedger : cSMEBindingList
	{
		public cLedger():base(typeof(cLedgerItem)){
		}

		private String	connectString		= "";
		private	cLedgerItem currentInstance = null;

		#region "Methods"
		/// <summary>
		/// This method populates the collection
		/// </summary>
		public void Populate(String connectBroker, String queryType){
			OleDbDataReader objReader = QueryLibLedger.SelectLedger(connectBroker, queryType);

			if(objReader != null)
				PopulateDetails(connectBroker, objReader);
			if(objReader != null && !objReader.IsClosed)objReader.Close();
		}
		/// <summary>
		/// This method populates the collection
		/// </summary>
		public void Populate(String connectBroker, int nNominalID, String BatchRef){
			OleDbDataReader objReader = QueryLibLedger.SelectLedger(connectBroker, nNominalID, BatchRef);

			if(objReader != null)
					PopulateDetails(connectBroker, objReader);
			if(objReader != null && !objReader.IsClosed)objReader.Close();
		}

		/// <summary>
		/// This method populates the collection
		/// </summary>
		public void Populate(String connectBroker, int nNominalID, bool bGroup){
			OleDbDataReader objReader = QueryLibLedger.SelectLedger(connectBroker, nNominalID, bGroup);

			if(objReader != null)
				PopulateDetails(connectBroker, objReader);
			if(objReader != null && !objReader.IsClosed)objReader.Close();
		}

		/// <summary>
		/// This method populates the collection
		/// </summary>
		public void Populate(String connectBroker, int nLedgerID, OverloadIdentifiers isByLedgerID){
			// Without the OverloadIdentifiers parameter, this overload would have the same
			// signature as Populate(String, int) below, which takes a transaction number.
			OleDbDataReader objReader = QueryLibLedger.SelectLedger(connectBroker, nLedgerID, isByLedgerID);

			if(objReader != null)
				PopulateDetails(connectBroker, objReader);
			if(objReader != null && !objReader.IsClosed)objReader.Close();
		}

		/// <summary>
		/// This method populates the collection
		/// </summary>
		public void Populate(String connectBroker, int nTransNo){
			OleDbDataReader objReader = QueryLibLedger.SelectLedger(connectBroker, nTransNo);

			if(objReader != null)
				PopulateDetails(connectBroker, objReader);
			if(objReader != null && !objReader.IsClosed)objReader.Close();
		}

		/// <summary>
		/// This method populates the collection
		/// </summary>
		public void Populate(String connectBroker, int nNominalID, int nPeriodStart, int nPeriodEnd, bool bGroup){
			OleDbDataReader objReader = QueryLibLedger.SelectLedger(connectBroker, nNominalID, nPeriodStart, nPeriodEnd, bGroup);

			if(objReader != null)
				PopulateDetails(connectBroker, objReader);
			if(objReader != null && !objReader.IsClosed)objReader.Close();
		}

		/// <summary>
		/// This method populates the collection
		/// </summary>
		public void Populate(String connectBroker, int nNominalID, DateTime StartDate, DateTime EndDate, bool bGroup){
			OleDbDataReader objReader = QueryLibLedger.SelectLedger(connectBroker, nNominalID, StartDate, EndDate, bGroup);

			if(objReader != null)
				PopulateDetails(connectBroker, objReader);
			if(objReader != null && !objReader.IsClosed)objReader.Close();
		}

		/// <summary>
		///	This method populates the collction reader details
		/// </summary>
		private void PopulateDetails(String connectBroker, OleDbDataReader objReader){
			String strTmp = "";
			cLedgerItem ledger = new cLedgerItem(connectBroker);
			connectString = connectBroker;
			this.Clear();
			if(objReader != null)
				while(objReader.Read()){
					ledger = new cLedgerItem(connectBroker);
					// Most numeric and date columns are read as text first. A DBNull gives "",
					// which maps to a default instead of a parse error: LedgerID 0, TransDate 1
					// January 1900, BaseAmount 0, ConversionRate 1, TransactionNumber 0,
					// TransactionType 0, Period and PeriodID 0, CountTrans 0.
					strTmp = objReader[LocalResources.LedgerID].ToString();
					if(strTmp.Length>0) ledger.LedgerID	= int.Parse(strTmp);
					else				ledger.LedgerID = 0;
					// NominalID has no empty check, so a row without a nominal makes int.Parse
					// throw and stops the load part way.
					ledger.NominalAccount.AccountID		= int.Parse(objReader[LocalResources.NominalID].ToString());
					strTmp = objReader[LocalResources.TransDate].ToString();
					if(strTmp.Length>0) ledger.TransDate= DateTime.Parse(strTmp);
					else			    ledger.TransDate= DateTime.Parse("01/01/1900");
					// Text columns need no check, since DBNull.ToString() gives an empty string.
					ledger.LedgerRef					= objReader[LocalResources.LedgerRef].ToString();
					ledger.BatchRef						= objReader[LocalResources.BatchRef].ToString();
					strTmp = objReader[LocalResources.BaseAmount].ToString();
					if(strTmp.Length>0) ledger.BaseAmount = double.Parse(strTmp);
					else				ledger.BaseAmount = 0;
					strTmp = objReader[LocalResources.ConvRate].ToString();
					if(strTmp.Length>0) ledger.ConversionRate= double.Parse(strTmp);
					else				ledger.ConversionRate=1;
					strTmp = objReader[LocalResources.TransNo].ToString();
					if(strTmp.Length>0) ledger.TransactionNumber = int.Parse(strTmp);
					else				ledger.TransactionNumber=0;
					strTmp = objReader[LocalResources.TransType].ToString();
					if(strTmp.Length>0) ledger.TransactionType = int.Parse(strTmp);
					else				ledger.TransactionType=0;
					ledger.UserReference				= objReader[LocalResources.UserRef].ToString();
					strTmp = objReader[LocalResources.Period].ToString();
					// The single Period column fills both Period and PeriodID, so a loaded item
					// always has the two equal; Refresh instead reads PeriodID from its own
					// column.
					if(strTmp.Length>0){
						ledger.Period = int.Parse(strTmp);
						ledger.PeriodID = int.Parse(strTmp);
					}
					else{
						ledger.Period=0;
						ledger.PeriodID=0;
					}
					// Convert.ToBoolean gets the raw value, so a numeric column works as well: 0
					// gives false and any other number true.
					if(objReader[LocalResources.TransAP].ToString().Length>0) ledger.TransAP = Convert.ToBoolean(objReader[LocalResources.TransAP]);
					else ledger.TransAP = false;
					ledger.CurrencyCode.CurrencyCode	= objReader[LocalResources.CurrCode].ToString();
					strTmp = objReader[LocalResources.CountTrans].ToString();
					if(strTmp.Length>0) ledger.CountTrans = int.Parse(strTmp);
					else ledger.CountTrans = 0;
					// A DBNull Created column gives DateTime.MinValue; on a parse failure the
					// catch sets LastChange to DateTime.MinValue, and Created keeps the time the
					// item was constructed.
					try{
						if(objReader[LocalResources.Created] != System.DBNull.Value)
						ledger.Created = DateTime.Parse(objReader[LocalResources.Created].ToString());
					else ledger.Created = DateTime.MinValue;}
					catch(Exception){ ledger.LastChange = DateTime.MinValue;}
                    
                    // VatCodeID and VatType are optional. DBNull leaves them at 0 and the default
                    // VATType, and so does any exception, such as one from a column the query does
                    // not return.
                    try
                    {
                        if (objReader[LocalResources.VatCodeID] != System.DBNull.Value)
                            ledger.VatCodeID = int.Parse(objReader[LocalResources.VatCodeID].ToString());
                            
                    }
                    catch (Exception)
                    {
                    }
                    try
                    {
                        if (objReader[LocalResources.VatLedger] != System.DBNull.Value)
                            ledger.VatType = (VATType)int.Parse(objReader[LocalResources.VatLedger].ToString());
                    }
                    catch (Exception)
                    {
                    }

					this.Add(ledger);
				}
			if(objReader != null && !objReader.IsClosed)objReader.Close();
		}
		
		/// <summary>
		/// Uses the new int indexer, so each element comes back typed as cLedgerItem. Only changed
		/// items are saved, and each one gets the loaded connection string if its own is empty.
		/// </summary>
		public override void Update(){
			for(int i=0; i<this.Count; i++)
				if(this[i].HasChanged){
					if(this[i].ConnectionBroker == "") this[i].ConnectionBroker = connectString;
					this[i].Save();
				}
		}
		#endregion

		#region indexers
		/// <summary>
		/// A linear scan returns the first item whose nominal AnalysisCode, BaseAmount and
		/// TransDate all match exactly, or null if none does. BaseAmount uses double ==, so 10.1
		/// does not match 10.10000001, and TransDate includes the time of day. Reading
		/// NominalAccount creates an account object on items that had none.
		/// </summary>
		public cLedgerItem this[String nominalCode, DateTime transDate, double baseValue]
		{
			get{
				for(int i=0; i<this.Count; i++) 
					if(this[i].NominalAccount.AnalysisCode == nominalCode &&
						this[i].BaseAmount == baseValue &&
						this[i].TransDate == transDate)
						return this[i];
				return null;
			}
		}
		public new cLedgerItem this[int index]
		{
			get{
				// An index at or past Count gives a new blank cLedgerItem with no connection
				// string instead of throwing. With 3 items, this[3] returns an item that is not in
				// the list, so Update never saves changes made to it.
				if(Count > index)return (cLedgerItem)base[index]; 
				return new cLedgerItem();
			}
		}
		#endregion

		/// <summary>
		/// Stored only for callers; no method here uses it.
		/// </summary>
		public cLedgerItem Instance
		{
			get{ return currentInstance;}
			set { currentInstance = value; }
		}
	}
}
