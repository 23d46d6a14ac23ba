/*
 * Holds a bindable list of nominal mappings read from the database and saves all of them back on
 * demand. Populate stores the connection string and hands the reader to PopulateDetails, which
 * clears the list and builds one mapping per row; the reader is then closed if it is still open.
 * The string indexer finds a mapping by TAF code and also makes it the current Instance.
 */
using System;
using System.Data.OleDb;

using BRAROZO.SME;

namespace BRAROZO.SME.Codes {
	#region Collections
	public class cNominalMappingList : cSMEBindingList
	{
		cNominalMapping currentInstance;
		string connectString = "";

		public cNominalMappingList() : base(typeof(cNominalMapping)) 
		{
		}

		public void Populate(string connectBroker)
		{
			connectString = connectBroker;
			System.Data.OleDb.OleDbDataReader dR = QueryLibCodes.SelectNominalMapping(connectBroker);
				
			if(dR != null)
				PopulateDetails(connectBroker, dR);
			
			if(dR != null && !dR.IsClosed)
				dR.Close(); 
		}

		private void PopulateDetails(string connectBroker, System.Data.OleDb.OleDbDataReader objReader)
		{
			cNominalMapping objCommon = new cNominalMapping(connectBroker);

			this.Clear();
			if(objReader != null)
			{
				while (objReader.Read())
				{
					try
					{ 
						// A row whose fields fail to parse is still added below, holding whatever
						// values were set before the failure.
						objCommon.MappingID = int.Parse(objReader["MappingID"].ToString());
						objCommon.TAFCode = objReader["TAFCode"].ToString();
						objCommon.BKNominalCode = objReader["BKNominalCode"].ToString();
						objCommon.BKNominalID = int.Parse(objReader["BKNominalID"].ToString());
						objCommon.BKNominalCodeDesc = objReader["BKNominalCodeDesc"].ToString();
						objCommon.NewCode = false; 
					}

					catch(Exception exc)
					{
						Console.WriteLine(exc.Message);
					}

					this.Add(objCommon);	
					// A new object is built per row because Add keeps the reference.
					objCommon = new cNominalMapping(connectBroker);	
				}

				if(objReader != null && !objReader.IsClosed)
					objReader.Close(); 
			}
		}


		public void Update(string connectBroker)
		{
			// Every entry is saved, changed or not, because mappings carry no changed flag.
			for(int i = 0; i< this.Count; i++)
			{
				if(((cNominalMapping)this[i]).ConnectionBroker=="")
					((cNominalMapping)this[i]).ConnectionBroker =  connectBroker;

				((cNominalMapping)this[i]).Save();
				
			}

		}

		public cNominalMapping Instance
		{
			get
			{	if(currentInstance == null)
				  currentInstance= new cNominalMapping(connectString); 
				
				return currentInstance;
			}

			set
			{
				currentInstance = value;
			}
		}

		public cNominalMapping this[string tafcode]
		{
			get
			{
				// This is a linear search that returns the first match, or null when no entry has
				// that TAF code.
				for(int i = 0; i < this.Count; i++)
					if(((cNominalMapping)this[i]).TAFCode == tafcode)
					{
						currentInstance = (cNominalMapping)this[i];
						return (cNominalMapping)this[i];
					}

				return null;
 
			}
			
		}
		
	}
	#endregion Collections
}
