/*
 * Holds one EC code record (a code and a country) and saves or deletes it through QueryLibCodes,
 * raising AfterSave after a save and BeforeDelete before a delete. It follows the same edit cycle
 * as the other code classes. BeginEdit snapshots and marks changed, CancelEdit restores Code and
 * Country, and EndEdit marks changed so a list Update saves it.
 */
using System;

namespace BRAROZO.SME.Codes
{
	[TypedCollectionAttribute(typeof(cECCode))]
	public class	cECCode : cCode
	{
		private	AfterCodeSaveEvent		afterSaveEvent;
		private BeforeCodeDeleteEvent	beforeDeleteEvent;

		private	bool		bCancelDelete;
		
		private bool		newCode = false;

		private string		sCode = "";
		private	string		sCountry = "";
		private string		connectString = "";

		private	cECCode		oldCode = null;

		public	cECCode() {}
		public	cECCode(string connectBroker) 
		{
			connectString	= connectBroker;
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

		[DisplayPropertyCollectionAttribute(true)]
		[TypedCollectionAttribute(typeof(cECCode))]
		public string Code			{ get { return sCode; } set {sCode = value; }}

		public bool NewCode			{get {return newCode; } set {newCode = value; }}
		
		[TypedCollectionAttribute(typeof(cECCode))]
		[DisplayPropertyCollectionAttribute(true)]
		public string		Country { get { return sCountry; } set { sCountry = value; } }

		[TypedCollectionAttribute(typeof(cECCode))]
		[DisplayPropertyCollectionAttribute(true)]
		public string		ConnectionBroker { get { return connectString; } set { connectString = value; } }

		public	virtual int Save()
		{
			try
			{
				// Errors are queued rather than thrown, so HasChanged is cleared and AfterSave is
				// raised after a failed save too; CurrentMode is not checked.
				QueryLibCodes.SaveECCodes(connectString, IsNew, sCode, sCountry);
			}
			catch (Exception error)
			{
				error.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Codes.cEuro.Save()";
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
			if (beforeDeleteEvent != null)
				beforeDeleteEvent(this);

			// CancelDelete, set by a BeforeDelete handler, skips the delete and returns 0. It
			// stays set for later calls.
			if (!bCancelDelete)
				return QueryLibCodes.DeleteEuro(ConnectionBroker, Code);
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
			// HasChanged is not restored here, so it stays true from BeginEdit. BeginEdit must
			// have run first, or oldCode is null.
			Code  = oldCode.Code;
			Country = oldCode.Country;
			IsEditing = false;
		}

		public override void BeginEdit()
		{
			oldCode		= (cECCode)MemberwiseClone();
			IsEditing	= true;
			HasChanged	= true;
		}
	}
}
