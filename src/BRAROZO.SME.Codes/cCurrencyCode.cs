/*
 * Holds one currency code record (code, description, country) and saves or deletes it through
 * QueryLibCodes, raising AfterSave and BeforeDelete around those calls. It uses the same
 * BeginEdit, CancelEdit and EndEdit snapshot cycle as the other code classes. Unlike cCategoryCode
 * it does not consult CurrentMode, and Save leaves IsNew as it is.
 */
using System;

namespace BRAROZO.SME.Codes
{
	[TypedCollectionAttribute(typeof(cCurrencyCode))]
	public class	cCurrencyCode: cCode
	{
		private	AfterCodeSaveEvent		afterSaveEvent;
		private BeforeCodeDeleteEvent	beforeDeleteEvent;

		private	bool		bCancelDelete;
		
		private bool		newCode = false;

		private string		sCurrCode = "";
		private	string		sDesc = "";
		private	string		sCountry = "";

		private string		connectString = "";

		private	cCurrencyCode	oldCode = null;

		public	cCurrencyCode() {}
		public	cCurrencyCode(string connectBroker) 
		{
			connectString	= connectBroker;
			// The NewCode flag is separate from the inherited IsNew, which is the flag Save passes
			// to the database call.
			newCode			= true;
		}

		public	virtual event AfterCodeSaveEvent AfterSave
		{
			add { afterSaveEvent = (AfterCodeSaveEvent) Delegate.Combine(afterSaveEvent, value); }				
			remove { afterSaveEvent = (AfterCodeSaveEvent) Delegate.Remove(afterSaveEvent, value); }
		}
	
		public	virtual event BeforeCodeDeleteEvent BeforeDelete
		{
			add { beforeDeleteEvent = (BeforeCodeDeleteEvent) Delegate.Combine(beforeDeleteEvent, value); }				
			remove { beforeDeleteEvent = (BeforeCodeDeleteEvent) Delegate.Remove(beforeDeleteEvent, value); }
		}

		public	bool		CancelDelete {	get { return bCancelDelete; } set { bCancelDelete = value; }}

		//Properties
	    public bool NewCode {get {return newCode; } set {newCode = value; }}

        [TypedCollectionAttribute(typeof(cCurrencyCode))]
        public string CurrencyCode { get { return sCurrCode; } set { sCurrCode = value; } }
		[TypedCollectionAttribute(typeof(cCurrencyCode))]
		public string Description {get { return sDesc; } set {sDesc = value;}}
		[TypedCollectionAttribute(typeof(cCurrencyCode))]
		public string Country { get { return sCountry; } set { sCountry = value; } }
		public string ConnectionBroker { get { return connectString; } set { connectString = value; } }

		public	virtual int Save()
		{
				// A failure is queued and not rethrown, so HasChanged is cleared and AfterSave is
				// raised whether or not the save succeeded.
				try
				{
					QueryLibCodes.SaveCurrencyCode(connectString, IsNew, sCurrCode,sDesc, sCountry);
				}
				catch (Exception error)
				{
					error.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Codes.cCurrencyCode.Save()";
					AddMessage(error);
				}
				HasChanged = false;
				if (afterSaveEvent != null)
					afterSaveEvent(this);
				return -1;
		}

		public	virtual	int		Refresh()
		{
			HasChanged = false;
			return -1;
		}

		public virtual int Delete()
		{
			// A BeforeDelete handler can set CancelDelete to true to skip the delete; the flag is
			// not reset afterwards.
			if (beforeDeleteEvent != null)
				beforeDeleteEvent(this);

			if (!bCancelDelete)
				return QueryLibCodes.DeleteCurrency(ConnectionBroker, CurrencyCode);
			else
				return 0;
		}

		public override void EndEdit()
		{
			IsEditing = false;
			HasChanged = true;
		}

		public override void CancelEdit()
		{
			// BeginEdit must run first. CurrencyCode, Description, Country and HasChanged are
			// restored.
			CurrencyCode  = oldCode.CurrencyCode;
			Description = oldCode.Description;
			Country = oldCode.Country;
			HasChanged = oldCode.HasChanged;
			IsEditing = false;
		}

		public override void BeginEdit()
		{
			// The shallow copy keeps the current field values, including HasChanged, for
			// CancelEdit to restore.
			oldCode		= (cCurrencyCode)MemberwiseClone();
			IsEditing	= true;
			// HasChanged is set true as soon as editing begins; CancelEdit puts back the value it
			// had before.
			HasChanged	= true;
		}
	}
}
