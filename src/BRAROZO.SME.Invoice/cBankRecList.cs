/*
 * Holds a bound list of cBankRec items for one nominal account and date. Populate reads rows from
 * QueryLibInvoice.SelectBankRecs, turns each into a cBankRec and remembers the connection string.
 * Update later saves every item whose HasChanged flag is set.
 */
using System;
using System.Data.OleDb;

namespace BRAROZO.SME.Invoice
{
	public class cBankRecList : cSMEBindingList
	{
		private string connectString = "";
		private cBankRec currentInstance = null;

		public cBankRecList() : base(typeof(cBankRec))
		{
		}

		public void Populate( string connectBroker, int nNominalID , DateTime dtTransDate , bool bGrouped )
		{ 

			OleDbDataReader objReader = QueryLibInvoice.SelectBankRecs( connectBroker, nNominalID , dtTransDate, bGrouped );

			if( objReader != null )
				PopulateDetails(connectBroker, objReader);

			if(objReader != null)
				if(!objReader.IsClosed)
					objReader.Close();
		}

		/// <summary>
		/// uses the sqldatareader to populate the items in this object
		/// </summary>
		private void PopulateDetails(string connectBroker, OleDbDataReader objReader)
		{	
			// Kept so that Update can give this connection string to items that have an empty one.
			connectString =  connectBroker;

			if(objReader != null)
			{
				while(objReader.Read())
				{
					// Items are filled only through property setters, which do not set HasChanged,
					// so Update skips them until they are edited.
					cBankRec objItem= new cBankRec(connectBroker);
					// A parse failure here is not caught, so it leaves Populate with the rows read
					// so far already added to the list.
					objItem.LedgerID				=	int.Parse(objReader[Resource.LedgerID].ToString());
					objItem.TransDate				=	DateTime.Parse(objReader[Resource.TransDate].ToString());
					objItem.Reference				=	objReader[Resource.UserRef].ToString();
					objItem.PaySlipNo				=	objReader[Resource.PaySlipNo].ToString();

					if(objReader[Resource.PaySlipIntNo].ToString().Length > 0)
						objItem.PaySlipIntNo			=	int.Parse(objReader[Resource.PaySlipIntNo].ToString());
					else
						objItem.PaySlipIntNo = 0;

					//HACK. MySQL returns bReconciled as 0 or -1. SQL Server Returns False or True
					if(objReader[Resource.Reconciled].ToString() == "0")
						objItem.Reconciled = false;
					else if(objReader[Resource.Reconciled].ToString() == "-1")
						objItem.Reconciled = true;
					else
						objItem.Reconciled = bool.Parse(objReader[Resource.Reconciled].ToString());

					objItem.BaseAmount				=	double.Parse(objReader[Resource.BaseAmount].ToString());
					objItem.TransType				=	objReader[Resource.TransType].ToString();

					this.Add(objItem);
				}			
			}
			// Populate also tries to close the reader afterwards; the IsClosed checks stop it from
			// being closed twice.
			if(objReader != null)
				if(!objReader.IsClosed)
					objReader.Close();
		}

		public void Update()
		{
			for(int i = 0 ; i < Count ; i++)
			{
				// Save throws for an item whose LedgerID is 0, which stops the loop and leaves
				// later items unsaved; other save failures are queued on the item and the loop
				// continues.
				if(((cBankRec)this[i]).HasChanged)
				{
					// Only an empty string is replaced; a null ConnectionBroker is passed to Save
					// unchanged.
					if( ((cBankRec)(this[i])).ConnectionBroker == "" )
						((cBankRec)(this[i])).ConnectionBroker = connectString;

					((cBankRec)(this[i])).Save();
				}
			}
		}

		public string ConnectionBroker
		{
			get { return connectString; }
			set { connectString = value; }
		}

		public cBankRec Instance
		{
			get { return currentInstance; }
			set { currentInstance = value; }
		}
	}
}
