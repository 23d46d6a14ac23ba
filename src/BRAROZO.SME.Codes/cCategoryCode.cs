/*
 * Holds one category code record (code, description, category) and writes it to or removes it from
 * the database through QueryLibCodes, using the stored connection string. It follows the
 * IEditableObject cycle inherited from cCode: BeginEdit snapshots the object, CancelEdit copies
 * the snapshot back, and EndEdit marks it changed so a list's Update saves it. Save and Delete do
 * nothing in ReadOnly mode, and save errors go to the inherited message queue rather than to the
 * caller.
 */
using System;

namespace BRAROZO.SME.Codes
{
	[TypedCollectionAttribute(typeof(cCategoryCode))]
	public class	cCategoryCode : cCode
	{
		private	AfterCodeSaveEvent		afterSaveEvent;
		private BeforeCodeDeleteEvent	beforeDeleteEvent;

		/// <summary>
		/// A BeforeDelete handler sets this to veto deletion. Delete never resets it, so once it is
		/// true every later Delete returns 0 until a caller clears it.
		/// </summary>
		private	bool			bCancelDelete;

		private	string			sCode = "";
		private	string			sDesc = "";
		private	string			sCat = "";

		private bool			newCode = false;
		private string			connectString = "";

		private	cCategoryCode	oldCode = null;

		public	cCategoryCode() 
		{	
			IsNew		= true;
			CurrentMode	= EditingMode.Update;
		}
		
		public	cCategoryCode(string connectBroker)
		{
			connectString	= connectBroker;
			IsNew			= true;
			CurrentMode		= EditingMode.Update;
		}

		public	cCategoryCode(string connectBroker, EditingMode editMode) 
		{	
			IsNew			= true;
			connectString	= connectBroker;
			CurrentMode		= editMode;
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

		public	bool				CancelDelete {		get { return bCancelDelete; } set { bCancelDelete = value; } }
		
		[DisplayPropertyCollectionAttribute(true)]
		[TypedCollectionAttribute(typeof(cCategoryCode))]
		public	string				Code		{ get {	return sCode;	} set	{	sCode = value;	} }
		[DisplayPropertyCollectionAttribute(true)]
		[TypedCollectionAttribute(typeof(cCategoryCode))]
		public string				Description { get {	return sDesc;	} set { sDesc = value;	} }
		[DisplayPropertyCollectionAttribute(true)]
		[TypedCollectionAttribute(typeof(cCategoryCode))]
		public string				Category	{ get { return sCat; } set  {   sCat = value; } }

		public bool					NewCode {get {return newCode; } set { newCode = value; } }
		public	string				ConnectionBroker { get { return connectString; } set { connectString = value; } }

		public virtual	int			Save()
		{
			// In ReadOnly mode nothing is written and 0 is returned; every other mode falls
			// through to the save.
			switch (CurrentMode)
			{
				case (EditingMode.ReadOnly):
					return 0;
				
			}
			try
			{
				// IsNew is passed through as it stands. Rows loaded from the database carry false,
				// and new or XML-loaded codes carry true.
				QueryLibCodes.SaveCategoryCode(connectString, IsNew, sCode, sDesc, sCat);
			}
			catch (Exception error)
			{
				error.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Codes.cCategoryCode.Save()";
				AddMessage(error);
				return -1;
			}
			// AfterSave is raised and IsNew and HasChanged are cleared only when the save
			// call did not throw.
			if (afterSaveEvent != null)
					afterSaveEvent(this);							
			IsNew = false;
			HasChanged = false;
			return -1;
		}

		public virtual	int			Refresh()
		{
			HasChanged = false;
			return -1;
		}

		public virtual	int			Delete()
		{
			switch (CurrentMode)
			{
				case (EditingMode.ReadOnly):
					return 0;
			}

			// Handlers run before the check below, so they can set CancelDelete to stop the
			// delete.
			if (beforeDeleteEvent != null)
				beforeDeleteEvent(this);

			if (!bCancelDelete)
				return QueryLibCodes.DeleteCategory(ConnectionBroker, Code);
			else
				return 0;
		}

		public override void EndEdit()
		{
			IsEditing = false;
			// HasChanged is set true whether or not any property changed, so the next list Update
			// saves this code.
			HasChanged = true;
		}

		public override void CancelEdit()
		{
			// BeginEdit must run first, because oldCode is null until then. Code, Description
			// and Category are restored.
			Code = oldCode.Code;
			Description  = oldCode.Description;
			Category = oldCode.Category;
			IsEditing = false;
		}

		public override void BeginEdit()
		{
			// MemberwiseClone makes a shallow copy, which keeps the current string values for
			// CancelEdit to restore. HasChanged set below is not put back by CancelEdit.
			oldCode		= (cCategoryCode)MemberwiseClone();
			IsEditing	= true;
			HasChanged	= true;
		}
	}
}
