/*
 * Represents one stock category (a code and a name) with save, refresh, delete and an edit
 * snapshot used by binding. Both constructors start the object as new, and Save passes IsNew to
 * the query. A successful save clears IsNew and HasChanged. BeginEdit copies the object so that
 * CancelEdit can restore both fields and clear HasChanged, while EndEdit leaves it marked changed
 * for the owning list's Update.
 */
using System;
using System.Data.OleDb;
using System.ComponentModel;
using BRAROZO.SME;
using BRAROZO.SME.Codes.Resource;


namespace BRAROZO.SME.Codes
{
	/// <summary>
	/// Summary description for StockCategory.
	/// </summary>
	/// 
	
	[TypedCollection(typeof(cStockCategory))] 
	public class cStockCategory : cCode
	{
			public virtual event AfterCodeSaveEvent AfterSave;
            public virtual event BeforeCodeDeleteEvent BeforeDelete;

			bool bCancelDelete;
			bool newCode = false;
 
	
			string sCode = "";
			string sCategory = "";
			string connectString = "";
			cStockCategory oldCode = null;
    
		public cStockCategory()
		{
			// Objects built this way have no connection string; the list fills one in from its
			// base connection on Update.
			IsNew = true;
			
		}

			public cStockCategory(string connectBroker)
			{
				connectString = connectBroker;
				IsNew = true;
			
			}


		public bool CancelDelete
		{
			get
			{
				return bCancelDelete;
			}

			set
			{
				bCancelDelete = value;
			}
		}


		public bool NewCode
		{
			get
			{
				return newCode;
			}

			set
			{
				newCode = value;
			}
		}




		public string ConnectionBroker
		{
			get
			{
				return connectString;
			}

			set
			{
				connectString = value;
			}
		}



			[DisplayPropertyCollection(true)]
			[TypedCollection(typeof(cStockCategory))] 
			public string Code
			{
				get
				{
					return sCode;
				}

				set
				{
					sCode = value;
				}
			}

			[TypedCollection(typeof(cStockCategory))] 
			[DisplayPropertyCollection(true)]
			public string Category
			{
				get
				{
					return sCategory;
				}

				set
				{
					sCategory = value;
				}
			}



			
		public virtual int Save()
		{
			try
			{
				QueryLibCodes.SaveStockCat(connectString, IsNew, sCode, sCategory);
			}
			catch( Exception exc )
			{
				exc.Source = DateTime.Now.ToShortDateString()+" "+DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Codes.cStockCategory.Save()";
				this.AddMessage(exc );
				return -1;
			}
			// Both flags are cleared and AfterSave fires only after a save that did not throw, so
			// a failed insert is tried again as an insert.
			IsNew = false; 
			HasChanged = false;
			if(AfterSave !=null)
				AfterSave(this);

			return -1;
		}


		public virtual int Refresh()
		{

			try
			{
				System.Data.OleDb.OleDbDataReader objReader = QueryLibCodes.SelectStockCat(connectString, sCode); 
				// FieldCount is checked before reading. Only the code column is copied back, and
				// NewCode is cleared when a row is found.
				if(objReader != null && objReader.FieldCount > 0 && objReader.Read())
				{
					sCode = objReader[Resource.Stock.CategoryCode].ToString();
					newCode = false;
				}
			
				if(objReader != null && !objReader.IsClosed)
					objReader.Close();
			}
			catch( Exception exc )
			{
				exc.Source = DateTime.Now.ToShortDateString()+" "+DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Codes.cStockCategory.Refresh()";
				this.AddMessage(exc );
			}

			return -1;
		}


		
		public virtual int Delete()
		{
			if(BeforeDelete !=null)
				BeforeDelete(this);

			// A BeforeDelete handler can set CancelDelete to keep the record, and 0 is then
			// returned without a query.
			if(!bCancelDelete)
			{
				return QueryLibCodes.DeleteStockCategory(connectString, Code);
			}

			return 0;
		}

			#region IIEditable Members

		public override void EndEdit()
		{
			IsEditing = false;
			HasChanged = true; 
		}

		public override void CancelEdit()
		{
			// This requires BeginEdit first; without it, oldCode is null and this throws.
			this.Code = oldCode.Code;
			this.Category = oldCode.Category;
			IsEditing = false;
			HasChanged = false;
		}

		public override void BeginEdit()
		{
			// A shallow copy is enough since both edited fields are strings.
			oldCode = (cStockCategory)this.MemberwiseClone();
			IsEditing = true;
			HasChanged = true;
		}



			#endregion
	}
}
