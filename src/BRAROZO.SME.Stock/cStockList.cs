/*
 * Holds cStock items loaded through the stock query library and supports lookup by code, a
 * computed valuation and saving of changed items. Each Populate variant gets a reader for its own
 * filter and passes it to PopulateDetails. PopulateDetails stores the connection string, maps each
 * row to a cStock and closes the reader. Valuation, Update and Instance all rely on that stored
 * string, so until a Populate call has run they work with an empty one.
 */
using System;
using BRAROZO.SME.Stock;

namespace BRAROZO.SME.Stock
{
	public class cStockList : cSMEBindingList
	{
		#region Private Members
		private cStock currentInstance;
		private double dValuation = 0;
		private string connectString = "";
		#endregion
		
		#region Constructors
		public cStockList() : base( typeof(cStock) )
		{
		}	
		#endregion

        #region Summary Information
        /// <summary>
        /// This is recomputed on every read. For each item a new cStockLevelList is loaded from the
        /// database, and each level's CurrentLevel is multiplied by the item's Cost. For example, a
        /// cost of 2.5 with levels 4 and 6 adds 25. Each read therefore makes one level query per
        /// item.
        /// </summary>
        [DisplayPropertyCollection(true)]
        [TypedCollection(typeof(cStockList))]
        public double Valuation
		{
			get 
			{
				//calculate the total valuation of stock from the cStockLevelLists
				dValuation = 0;
				
				foreach(cStock currentStock in this)
				{
					cStockLevelList stockLevels = new cStockLevelList();
					stockLevels.PopulateByItem(connectString, currentStock.StockID);
				
					foreach(cStockLevel currentLevel in stockLevels)
						dValuation += currentStock.Cost * currentLevel.CurrentLevel;
				}
				return dValuation;
			}
		}
		#endregion
		
		#region Indexers
		/// <summary>
		/// The search is linear, using exact, case-sensitive string equality. The first match also
		/// becomes the current Instance. If nothing matches, it returns null and leaves Instance
		/// unchanged.
		/// </summary>
		public cStock this[string stockCode]
		{
			get
			{
				for(int i = 0; i < this.Count; ++i)
					if( ((cStock)this[i]).Code == stockCode)
                    {
						currentInstance = (cStock)this[i];
						return (cStock)this[i];
                    }
				return null;
			}
		}
		#endregion
		
		#region Populating. Refreshing and Updating
		public void Populate(string connectBroker)
		{
			System.Data.OleDb.OleDbDataReader reader;	
			
			// No close follows here because PopulateDetails closes the reader itself.
			reader = QueryLibStock.SelectStock(connectBroker);
			
			if(reader != null)
				PopulateDetails(connectBroker, reader);	
		}
		
		public void PopulateByNominal(string connectBroker, int nNominalID)
		{			
			System.Data.OleDb.OleDbDataReader reader;
			
			reader = QueryLibStock.SelectStockType(connectBroker, nNominalID);
			
			if(reader != null)
				PopulateDetails(connectBroker, reader);
				
			if(reader != null)
				if(!reader.IsClosed)	reader.Close();
		}

		public void PopulateByMainSupplier(string connectBroker, int nSupplierID)
		{
			System.Data.OleDb.OleDbDataReader reader;
			
			reader = QueryLibStock.SelectStockMain( connectBroker, nSupplierID );
			
			if(reader != null)
				PopulateDetails(connectBroker, reader);
				
			if(reader != null)
				if(!reader.IsClosed)	reader.Close ();
		}
		
		public void PopulateByAltSupplier(string connectBroker, int nSupplierID)
		{
			System.Data.OleDb.OleDbDataReader reader;
			
			reader = QueryLibStock.SelectStockAlt(connectBroker, nSupplierID);
			
			if(reader != null)
				PopulateDetails(connectBroker, reader);
				
			if(reader != null)
				if(!reader.IsClosed)	reader.Close ();
		}
		
		/// <summary>
		/// connectString is set before any row is read, so the last call to a Populate method
		/// decides the connection used later by Valuation, Update and Instance.
		/// </summary>
		private void PopulateDetails(string connectBroker, System.Data.OleDb.OleDbDataReader objReader)
		{
			connectString = connectBroker;

			if(objReader != null)
			{
				while(objReader.Read())
				{
					// A FormatException skips only the current row, after writing its message to
					// the console, and the loop carries on. Any other exception leaves the method.
					try
                    {
						cStock currentStock = new cStock(connectBroker);
						
						currentStock.StockID = int.Parse(objReader[Resource.StockID].ToString());
						currentStock.Code = objReader[Resource.StockCode].ToString();
						currentStock.Description = objReader[Resource.Description].ToString();
						currentStock.Cost = double.Parse(objReader[Resource.Cost].ToString());
						currentStock.SalePrice = double.Parse(objReader[Resource.SalePrice].ToString());
						
						// Blank nominal, unit and supplier columns become ID 0. Unit and supplier
						// values are trimmed before the check, but the nominal value is not, so a
						// whitespace-only nominal reaches int.Parse and takes the FormatException
						// path, dropping the row.
						if(objReader[Resource.NominalID].ToString() == "")
							currentStock.NominalAccount.AccountID = 0;
						else
							currentStock.NominalAccount.AccountID = int.Parse(objReader[Resource.NominalID].ToString());
						
						currentStock.VatCode.Code = objReader[Resource.VATCode].ToString();
						currentStock.Location = objReader[Resource.Location].ToString();
						currentStock.Category.Code = objReader[Resource.Category].ToString();

						if(objReader[Resource.UnitCode].ToString().Trim() == "")
							currentStock.UnitCode.Code = 0;
						else
							currentStock.UnitCode.Code = int.Parse(objReader[Resource.UnitCode].ToString());
						
						if(objReader[Resource.MainSupplier].ToString().Trim() == "")
							currentStock.MainSupplier.ContactID = 0;
						else
							currentStock.MainSupplier.ContactID = int.Parse(objReader[Resource.MainSupplier].ToString());
						
						if(objReader[Resource.AltSupplier].ToString().Trim() == "")
							currentStock.AlternativeSupplier.ContactID = 0;
						else
							currentStock.AlternativeSupplier.ContactID = int.Parse(objReader[Resource.AltSupplier].ToString());
						
						// When the decimal-place columns for prices or quantities are empty, they
						// default to 3.
						if(objReader[Resource.DPPrices].ToString() == "")
							currentStock.DPPrices = 3;
						else
							currentStock.DPPrices = int.Parse(objReader[Resource.DPPrices].ToString());

						if(objReader[Resource.DPQuantity].ToString() == "")
							currentStock.DPQuantity = 3;
						else
							currentStock.DPQuantity = int.Parse(objReader[Resource.DPQuantity].ToString());
						
						this.Add(currentStock);
					}
					catch(FormatException fe)
					{
						Console.WriteLine(fe.Message);
					}
				}
			}
			if(objReader != null)
				if(!objReader.IsClosed)	objReader.Close ();
		}
		
		/// <summary>
		/// Only items whose HasChanged is true are saved. An item whose ConnectionBroker is exactly
		/// the empty string first receives the list's stored connection string; a null broker is
		/// not replaced.
		/// </summary>
		public override void Update()
		{
			for( int i = 0; i < this.Count; ++i )
				if(((cStock)this[i]).HasChanged)
                {
					if(((cStock)this[i]).ConnectionBroker == "")
						((cStock)this[i]).ConnectionBroker = connectString;
					((cStock)this[i]).Save();
				}
		}
		#endregion
		
		#region Current Stock Instance Accessor
		public cStock Instance
		{
			get
			{
				// The item created here is not added to the list. It uses whatever connection
				// string the last Populate call stored.
				if(currentInstance == null)
					currentInstance = new cStock(connectString);
					
				return currentInstance;
			}
			set
			{
				currentInstance = value;
			}
		}
		#endregion
	}
}
