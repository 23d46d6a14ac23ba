/*
 * Holds one address row for a contact and moves it to and from the database through
 * QueryLibContact: Refresh loads by AddressID, Save inserts or updates and takes back the ID, and
 * Delete removes it. BeginEdit, CancelEdit and EndEdit keep a shallow snapshot so bound editors
 * can roll fields back. Save runs CheckForNewer first, which, with Pessimistic set, reloads the
 * stored row and refuses to overwrite a newer LastChange. Most failures are queued in MessageQueue
 * rather than thrown. The private AfterSave handler clears IsNew and HasChanged once a save yields
 * a non-zero ID.
 */
using System;
using System.ComponentModel;
using System.Data.OleDb;
using BRAROZO.SME.Codes;

namespace BRAROZO.SME.Contact
{
	[DisplayPropertyCollection(true)]
	[TypedCollection(typeof(cAddress))]
	public class cAddress:IObject, IEditableObject
	{
		/// <summary>
		/// Leaves the connection string empty, so ConnectionBroker must be set before Save, Refresh
		/// or Delete reach the database. Both constructors hook AfterSaveHandler so that a
		/// successful save marks the object as stored.
		/// </summary>
		public
			cAddress()
		{
			afterSave += new AfterSaveEventHandler(AfterSaveHandler);
		}
        public
            cAddress(string connectBroker)
        {
            connectString = connectBroker;
            boolIsNew = true;
            afterSave += new AfterSaveEventHandler(AfterSaveHandler);
        }
        #region #- Fields
        bool boolIsNew = true;
		bool boolIsEditing = false;
		bool hasChanged = false;

		/// <summary>
		/// Shallow copy taken by BeginEdit; CancelEdit reads field values back from it.
		/// </summary>
		cAddress oldAddress = null;

		AfterSaveEventHandler		afterSave;
		BeforeDeleteEventHandler	beforeDelete;
		/// <summary>
		/// Set by a BeforeDelete handler to stop Delete from reaching the database.
		/// </summary>
		bool bCancelDelete = false;

		int nAddressID = 0;
		int nContactID = 0;
		string sDescription = "";
		string sAddress1 = "";
		string sAddress2 = "";
		string sAddress3 = "";
		string sTown = "";
		string sCounty = "";
		string sPostcode = "";
		string sCountry = "";
		string sAddressContact = "";
		string sTelephone = "";
		string sFax = "";
		string sEMail = "";
		bool bIsDefault = false;
		bool bPessimistic = false;
		/// <summary>
		/// CheckForNewer compares this against the stored row when Pessimistic is set; Save and
		/// Refresh overwrite it.
		/// </summary>
		DateTime dtLastChange=DateTime.Now;
		string connectString="";
		/// <summary>
		/// Collects the exceptions that Save and Refresh catch instead of throwing; Message shows
		/// the latest one.
		/// </summary>
		ExceptionQueue exQueue=new ExceptionQueue();
		#endregion

		#region #- IObject Implementation

		public bool IsNew{get{return boolIsNew;}set{boolIsNew=value;}}
		public bool IsEditing{get{return boolIsEditing;}set{boolIsEditing=value;}}
		public bool HasChanged{get{return hasChanged;}set{hasChanged=value;}}
		#endregion

		#region #- IEditableObject Implementation
		/// <summary>
		/// Ends the edit and marks the object changed. The snapshot is kept, but CancelEdit ignores
		/// it once IsEditing is false.
		/// </summary>
		public void EndEdit()
		{
			hasChanged=true;
			IsEditing=false;
		}
		/// <summary>
		/// Copies ContactID and the text fields back from the BeginEdit snapshot; a call outside an
		/// edit does nothing.
		/// </summary>
		public void CancelEdit()
		{
			if(IsEditing)
			{
				ContactID = oldAddress.ContactID;
				Description = oldAddress.Description;
				Address1 = oldAddress.Address1;
				Address2 = oldAddress.Address2;
				Address3 = oldAddress.Address3;
				Town = oldAddress.Town;
				County = oldAddress.County;
				Postcode = oldAddress.Postcode;
				Country = oldAddress.Country;
				AddressContact = oldAddress.AddressContact;
				Telephone = oldAddress.Telephone;
				Fax = oldAddress.Fax;
				EMail = oldAddress.EMail;
				IsEditing=false;
			}
		}
		/// <summary>
		/// The snapshot is taken only on the first call, so repeated BeginEdit calls in one edit
		/// keep the values from before the edit began. HasChanged is set at once, even if the edit
		/// is later cancelled.
		/// </summary>
		public void BeginEdit()
		{
			if(!IsEditing)
				oldAddress=(cAddress)this.MemberwiseClone();
			IsEditing=true;
			hasChanged = true;
		}
		#endregion

		#region #- Class Event Names
		public event AfterSaveEventHandler AfterSave
		{
			add{afterSave+=value;}
			remove{afterSave-=value;}
		}

		public event BeforeDeleteEventHandler BeforeDelete
		{
			add{beforeDelete+=value;}
			remove{beforeDelete-=value;}
		}
		#endregion

		#region #- Parameters
		#region #- CancelDelete
		public bool CancelDelete
		{
			get{return bCancelDelete;}
			set{bCancelDelete=value;}
		}
		#endregion

		#region #- AddressID
		public int AddressID{get{return nAddressID;}set{nAddressID=value;}}
		#endregion

		#region #- ContactID
		public int ContactID{get{return nContactID;}set{nContactID=value;}}
		#endregion

		#region #- Pessimistic
		public bool Pessimistic{get{return bPessimistic;}set{bPessimistic=value;}}
		#endregion

		#region #- LastChange
		public DateTime LastChange{get{return dtLastChange;}set{dtLastChange=value;}}
		#endregion

		#region #- ConnectionBroker
		public string ConnectionBroker{get{return connectString;}set{connectString=value;}}
		#endregion

		#region #- NewRecord
		/// <summary>
		/// Same flag as IsNew under another name; Refresh clears it when a row is found.
		/// </summary>
		public bool NewRecord{get{return boolIsNew;}set{boolIsNew=value;}}
		#endregion

		[TypedCollection(typeof(cAddress))]
		[DisplayPropertyCollection(true)]
		public string Description{get{return sDescription;}set{sDescription=value;}}
		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cAddress))]
		public string Address1{get{return sAddress1;}set{sAddress1=value;}}
		[TypedCollection(typeof(cAddress))]
		[DisplayPropertyCollection(true)]
		public string Address2{get{return sAddress2;}set{sAddress2=value;}}
		[TypedCollection(typeof(cAddress))]
		[DisplayPropertyCollection(true)]
		public string Address3{get{return sAddress3;}set{sAddress3=value;}}
		[TypedCollection(typeof(cAddress))]
		[DisplayPropertyCollection(true)]
		public string Town{get{return sTown;}set{sTown=value;}}
		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cAddress))]
		public string County{get{return sCounty;}set{sCounty=value;}}
		[TypedCollection(typeof(cAddress))]
		[DisplayPropertyCollection(true)]
		public string Postcode{get{return sPostcode;}set{sPostcode=value;}}
		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cAddress))]
		public string Country{get{return sCountry;}set{sCountry=value;}}
		[TypedCollection(typeof(cAddress))]
		[DisplayPropertyCollection(true)]
		public string AddressContact{get{return sAddressContact;}set{sAddressContact=value;}}
		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cAddress))]
		public string Telephone{get{return sTelephone;}set{sTelephone=value;}}
		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cAddress))]
		public string Fax{get{return sFax;}set{sFax=value;}}
		[TypedCollection(typeof(cAddress))]
		[DisplayPropertyCollection(true)]
		public string EMail{get{return sEMail;}set{sEMail=value;}}
		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cAddress))]
		public bool IsDefault{get{return bIsDefault;}set{bIsDefault=value;}}
		/// <summary>
		/// Joins the address lines, town and postcode with carriage returns and keeps the blanks:
		/// Address1 "Mill Lane", Address2 and Address3 empty, Town "Leeds" and Postcode "LS1" give
		/// "Mill Lane\r\r\rLeeds\rLS1". County and Country are left out.
		/// </summary>
		[TypedCollection(typeof(cAddress))]
		[DisplayPropertyCollection(true)]
		public string Summary
		{
			get
			{
				return sAddress1
					+"\r"
					+sAddress2
					+"\r"
					+sAddress3
					+"\r"
					+sTown
					+"\r"
					+sPostcode;
			}
		}

		/// <summary>
		/// Text of the most recently queued exception, or an empty string when nothing has been
		/// queued.
		/// </summary>
		public string Message 
		{
			get
			{
				if(exQueue.Length > 0)
					return exQueue[exQueue.Length-1].Message;
                else
                    return "";
			}
		}

		public ExceptionQueue MessageQueue{get{return exQueue;}}
		#endregion

		/// <summary>
		/// Runs the newer-version check, stamps LastChange and writes through the connection
		/// string; the returned ID replaces AddressID. Errors are queued, not thrown, and AfterSave
		/// still fires. The return value is the new ID on success, zero when the query returned
		/// zero, or the previous ID when an exception came before the query.
		/// </summary>
		public virtual int Save()
		{
			try
			{
				CheckForNewer();
				LastChange = DateTime.Now;

				nAddressID = QueryLibContact.SaveAddress(connectString, boolIsNew, nAddressID
					, nContactID, sDescription, sAddress1, sAddress2, sAddress3, sTown, sCounty
					, sPostcode, sCountry, sAddressContact, sTelephone, sFax, sEMail, bIsDefault);

				// A zero ID from the query counts as failure so that it reaches the queue like any
				// other error.
				if(nAddressID==0)
					throw new Exception("Failed to save the address");
			}
			catch(Exception saveErr)
			{
				saveErr.Source = DateTime.Now.ToShortDateString() +" "+ DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Contact.cAddress.Save()";
				exQueue.Add(saveErr);
			}

			if(afterSave!=null)
				afterSave(this);
			return nAddressID;
		}

		/// <summary>
		/// Same steps inside the caller's transaction, but the error is queued and rethrown, so
		/// AfterSave is skipped and the caller can roll back.
		/// </summary>
		public virtual int Save(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			try
			{
				CheckForNewer();
				LastChange = DateTime.Now;

				nAddressID = QueryLibContact.SaveAddress(oleConnection, oleTransaction, boolIsNew, nAddressID
					, nContactID, sDescription, sAddress1, sAddress2, sAddress3, sTown, sCounty
					, sPostcode, sCountry, sAddressContact, sTelephone, sFax, sEMail, bIsDefault);

				if(nAddressID==0)
					throw new Exception("Failed to save the address");
			}
			catch(Exception saveErr)
			{
				saveErr.Source = DateTime.Now.ToShortDateString() +" "+ DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Contact.cAddress.Save()";
				exQueue.Add(saveErr);
				throw saveErr;
			}

			if(afterSave!=null)
				afterSave(this);
			return nAddressID;
		}

		/// <summary>
		/// Loads the row whose ID is AddressID. When no row comes back, the fields and NewRecord
		/// keep their values and the same ID is returned. A parse failure on an ID, IsDefault or
		/// LastChange column is queued, and fields read before it keep their new values.
		/// </summary>
		public virtual int Refresh()
		{
			OleDbDataReader objReader = null;

			try
			{
				objReader = QueryLibContact.SelectAddress(connectString, nAddressID);

                if ((objReader != null)  && objReader.Read())
				{
					nAddressID = int.Parse(objReader[Resource.AddressID].ToString());
					nContactID = int.Parse(objReader[Resource.ContactID].ToString());
					sDescription = objReader[Resource.Description].ToString();
					sAddress1 = objReader[Resource.Address1].ToString();
					sAddress2 = objReader[Resource.Address2].ToString();
					sAddress3 = objReader[Resource.Address3].ToString();
					sTown = objReader[Resource.Town].ToString();
					sCounty = objReader[Resource.County].ToString();
					sPostcode = objReader[Resource.PostCode].ToString();
					sCountry = objReader[Resource.Country].ToString();
					sAddressContact = objReader[Resource.AddressContact].ToString();
					sTelephone = objReader[Resource.Telephone].ToString();
					sFax = objReader[Resource.Fax].ToString();
					sEMail = objReader[Resource.Email].ToString();
				
					IsDefault = bool.Parse(objReader[Resource.IsDefault].ToString());
					LastChange = DateTime.Parse(objReader[Resource.LastChange].ToString());
					NewRecord = false;
				}

				// Closed here and again in the catch block, since an exception skips this line.
				if(objReader!=null && !objReader.IsClosed)
					objReader.Close();
			}
			catch(Exception refresh)
			{
				refresh.Source = DateTime.Now.ToShortDateString() +" "+ DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Contact.cAddress.Refresh()";
				exQueue.Add(refresh);

				if(objReader!=null && !objReader.IsClosed)
					objReader.Close();
			}

			return AddressID;
		}

		/// <summary>
		/// BeforeDelete handlers run first and may set CancelDelete. Either way the result is 0.
		/// After a delete, AddressID becomes 0, so a later Save goes through CheckForNewer, which
		/// sets IsNew and inserts a new row.
		/// </summary>
		public virtual int Delete()
		{
			if(beforeDelete!=null)
				beforeDelete(this);

			if(bCancelDelete!=true)
			{
				AddressID=QueryLibContact.DeleteAddress(connectString, nAddressID);
				AddressID=0;
				return AddressID;
			}
			else
				return 0;
		}

		/// <summary>
		/// The sender is this object, so the test reduces to a non-zero AddressID: a save that
		/// returned 0 leaves IsNew and HasChanged as they were.
		/// </summary>
		private void AfterSaveHandler(IObject me)
		{
			if(((cAddress)me).AddressID==AddressID && AddressID!=0)
			{
				IsNew=false;
				hasChanged = false;
			}
		}
		/// <summary>
		/// A zero AddressID marks the object new so that Save inserts. Otherwise, with Pessimistic
		/// set, a second instance reloads the stored row, and the save is refused if its LastChange
		/// is later: stored 10:05 against loaded 10:00 throws.
		/// </summary>
		public virtual void CheckForNewer()
		{
			if(AddressID==0)
				IsNew=true;
			else if(Pessimistic)
			{
				cAddress checkAddress = new cAddress(ConnectionBroker);
				checkAddress.AddressID = AddressID;
				checkAddress.ConnectionBroker = ConnectionBroker;
				checkAddress.Refresh();
				if(checkAddress.LastChange.CompareTo(LastChange)>0)
					throw new Exception("A newer version of this address exists in database");
			}
		}
	}
}
