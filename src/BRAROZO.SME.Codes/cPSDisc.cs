/*
 * Represents one payment discount code (code, percentage and days) with save, delete and an edit
 * snapshot used by binding. Save and Delete do nothing when the editing mode is Deleted. BeginEdit
 * copies the object so that CancelEdit can restore code, days and percentage. EndEdit marks the
 * object changed so that the owning list saves it on Update.
 */
using System;
using System.Data.OleDb;
using BRAROZO.SME;
using BRAROZO.SME.Codes.Resource;


namespace BRAROZO.SME.Codes
{
	/// <summary>
	/// Summary description for PSDisc.
	/// </summary>
	/// 
	



	[TypedCollection(typeof(cPSDisc))] 
	public class cPSDisc : cCode
	{
        public virtual event AfterCodeSaveEvent AfterSave;
        public virtual event BeforeCodeDeleteEvent BeforeDelete;

		bool bCancelDelete;
		bool newCode = false;
 
		string connectString = "";
		string discountCode = "";
		float discountPercent = 0;
		int discountDays = 0;
		cPSDisc oldCode = null;
			

			public cPSDisc()
		{
		}

		public cPSDisc(string connectBroker)
		{
			connectString = connectBroker;
			// Objects built with a connection string start with NewCode set, but Save goes by
			// IsNew instead.
			newCode = true; 
		}

		public cPSDisc(string connectBroker, EditingMode editMode)
		{
			connectString = connectBroker;
			this.CurrentMode = editMode;
			newCode = true; 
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

		[TypedCollection(typeof(cPSDisc))] 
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
		[TypedCollection(typeof(cPSDisc))] 
		public string Code
		{
			get
			{
				return discountCode;
			}

			set
			{
				discountCode = value;
			}
		}

		[TypedCollection(typeof(cPSDisc))] 
		[DisplayPropertyCollection(true)]
		public float Percentage
		{
			get
			{
				return discountPercent; 
			}

			set
			{
				discountPercent = value; 
			}
		}

		[TypedCollection(typeof(cPSDisc))] 
		[DisplayPropertyCollection(true)]
		public int Days
		{
			get
			{
				return discountDays;
			}

			set
			{
				discountDays = value;
			}
		}

		public virtual int Save()
		{
            switch (CurrentMode)
			{
               case EditingMode.Deleted:
				   return 0; 
			}


			try
			{
				QueryLibCodes.SavePSDiscounts(connectString, IsNew, discountCode, discountPercent, discountDays);
			}
			catch( Exception exc )
			{
				exc.Source = DateTime.Now.ToShortDateString()+" "+DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Codes.cPSDisc.Save()";
				this.AddMessage(exc );
			}
			// These flags are cleared even when the query threw; the failure is kept only in the
			// message queue.
			IsNew = false; 
			HasChanged = false;
			if(AfterSave !=null)
				AfterSave(this);

			return -1;
		}

		public virtual int Refresh()
		{

			return -1;
		}

		public virtual int Delete()
		{
            switch (CurrentMode)
			{
			   case EditingMode.Deleted:
				   return 0; 
			}

			if(BeforeDelete !=null)
				BeforeDelete(this);

			// A BeforeDelete handler can set CancelDelete to stop the delete, and 0 is then
			// returned.
			if(!bCancelDelete)
				return  QueryLibCodes.DeleteDiscount(ConnectionBroker, Code); 
			return 0;
		}

		public override void EndEdit()
		{
			IsEditing = false;
			HasChanged = true; 
		}

		public override void CancelEdit()
		{
			// This needs a prior BeginEdit; without one, oldCode is null and this throws.
			// HasChanged stays true, as BeginEdit set it.
			this.Code = oldCode.Code;
			this.Days = oldCode.Days;
			this.Percentage = oldCode.Percentage;
			IsEditing = false;

		}

		public override void BeginEdit()
		{
			// A shallow copy is enough because every edited field is a string or a number.
			oldCode = (cPSDisc)this.MemberwiseClone();
			IsEditing = true;
			HasChanged = true;

		}
	}
}
