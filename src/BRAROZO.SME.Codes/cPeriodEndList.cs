/*
 * Holds a bindable list of period ends read from the database, either all of them or those up to a
 * given end date. Both Populate overloads pass the reader to PopulateDetails, which records the
 * connection string, clears the list, builds one cPeriodEnd per row and closes the reader. The
 * later IsClosed check avoids closing it twice. Update saves changed entries and uses the recorded
 * connection string for any entry that has none.
 */
using System;
using System.Data.OleDb;

using BRAROZO.SME;

namespace BRAROZO.SME.Codes {
	#region Collections
	public class cPeriodEndList : cSMEBindingList 
	{
		cPeriodEnd currentInstance;
		string connectString = "";

		public cPeriodEndList() : base(typeof(cPeriodEnd))
		{
		}

		/// <summary>
		/// This typed indexer over the base list lets callers get a cPeriodEnd without casting; a
		/// stored item of another type makes the getter throw.
		/// </summary>
		public cPeriodEnd this[int index]
		{
			get
			{
				return (cPeriodEnd)base[index];
			}

			set
			{
				base[index] = value;
			}
		}

		public void Populate(string connectBroker)
		{

			System.Data.OleDb.OleDbDataReader dR = QueryLibCodes.SelectPeriodEnds(connectBroker);
				
			if(dR != null)
				this.PopulateDetails(connectBroker, dR);
			
			if(dR != null && !dR.IsClosed)
				dR.Close(); 
		}

		public void Populate(string connectBroker, DateTime end)
		{
			// The range starts at 1 Jan 1901, the same default start date that a cPeriodEnd
			// carries.
			OleDbDataReader dR = QueryLibCodes.SelectPeriodEnds(connectBroker, DateTime.Parse("01 Jan 1901"), end);
				
			if(dR != null)
				this.PopulateDetails(connectBroker, dR);
			
			if(dR != null && !dR.IsClosed)
				dR.Close(); 

		}

		private void PopulateDetails(string connectBroker, System.Data.OleDb.OleDbDataReader objReader)
		{
			cPeriodEnd objCommon = new cPeriodEnd(connectBroker);
			connectString = connectBroker;
			this.Clear();
			if(objReader != null)
				while (objReader.Read())
				{
					objCommon.PeriodID = int.Parse(objReader["PeriodID"].ToString());
					objCommon.EndDate = DateTime.Parse(objReader["EndDate"].ToString());
					objCommon.Sales = int.Parse(objReader["Sales"].ToString());
					objCommon.Purchase = int.Parse(objReader["Purchase"].ToString());
					objCommon.Nominal = int.Parse(objReader["Nominal"].ToString());
					objCommon.Stock = int.Parse(objReader["Stock"].ToString());
					objCommon.PeriodYear = int.Parse(objReader["PeriodYear"].ToString());

					this.Add(objCommon);	
					// A new object is built per row because Add keeps the reference.
					objCommon = new cPeriodEnd(connectBroker);	
				}

			if(objReader != null && !objReader.IsClosed)
				objReader.Close(); 
		}



		/// <summary>
		/// This method updates the database with the contents of the
		/// collection
		/// </summary>
		public override void Update()
		{
			for(int i = 0; i< this.Count; i++)
				if(this[i].HasChanged)
				{
					if(this[i].ConnectionBroker=="")
						this[i].ConnectionBroker =  connectString;

					this[i].Save();
				}
		}




		public cPeriodEnd Instance
		{
			get
			{	if(currentInstance == null)
				  currentInstance= new cPeriodEnd(connectString); 
				
				return currentInstance;
			}

			set
			{
				currentInstance = value;
			}
		}

	}
	#endregion Collections
}
