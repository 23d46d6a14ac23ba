using System;
using System.Data.OleDb;
using System.Data.SqlClient;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace BRAROZO.SME.Contact
{
	// CREATION DATE: ??/??/2004
	// DESCRIPTION: Concrete class for the contact object.
	// CHANGES: 18/10/2004 - Added BeforeDelete.
	[TypedCollection(typeof(BRAROZO.SME.Contact.cContact))]
	public class cContact : IObject, IEditableObject
	{
		#region Data
		//Flag to determine if object is new.
		private bool boolIsNew = true;

		//Flag to determine if object is being edited.
		private bool boolIsEditing = false;

		//Flag for unsaved changes.
		private bool hasChanged = false;

		//Past state of the object for simpler data manipulation.
		private cContact oldContact = null;

		//Connection string representing phsyical datasource.
		private string connectString;

		//Delegate to handle event after saving to database.
		private AfterSaveEventHandler afterSave;

		//Delegate to handle event before deleting from the database.
		private BeforeDeleteEventHandler beforeDelete;

		//Stops delete from going ahead.
		private bool bCancelDelete;

		// Get the contacts database record ID.
		private int nContactID = 0;

		// Is contact a company.
		private bool bCompany = false;

		// Contacts code.
		private string sCode = "";

		// Contacts name.
		private string sName = "";

		// Primary contact.
		private string sPrimaryContact = "";

		// Primary telephone number.
		private string sTelephone = "";

		// Primary fax number.
		private string sFax = "";

		// Primary email address.
		private string sEmail = "";

		// Primary web address.
		private string sWeb = "";

		// Is contact a customer.
		private bool bCustomer = false;

		// Is contact a supplier.
		private bool bSupplier = false;

		// Is contact a bank.
		private bool bBank = false;

		// Contact type.
		private string sContactType = "";

		// Collection of addresses.
		private cAddressList boundAddress = new cAddressList();

		// Collection of narrative notes.
		private cNarrative thisNarrative = new cNarrative();

		// Pessimistic locking.
		private bool bPessimistic = false;

		// Tracking last update.
		private DateTime dtLastChange = System.DateTime.Now;

		// For queueing information about the last operation.
		private ExceptionQueue exQueue = new ExceptionQueue();

		private OleDbConnection oleConnection = null;
		private OleDbTransaction oleTransaction = null;
		private EditingMode currentMode = EditingMode.ADMIN;
		#endregion

		#region Construction and Destruction
		/// <summary>
		/// Default constructor.
		/// </summary>
		public cContact()
		{
			// Create event trigger to handler.
			this.afterSave += new AfterSaveEventHandler(this.AfterSaveHandler);
		}

		/// <summary>
		/// Construct with connection string.
		/// </summary>
		/// <param name="connectString"></param>
		public cContact(string connectString)
		{
			// Assign connection string.
			this.ConnectionBroker = connectString;

			// Create event trigger to handler.
			this.afterSave += new AfterSaveEventHandler(this.AfterSaveHandler);
		}

		/// <summary>
		/// Construct with message handler.
		/// </summary>
		/// <param name="connectString"></param>
		/// <param name="target"></param>
		public cContact(string connectString, ExceptionEnqueued target)
		{
			// Assign connection string.
			this.ConnectionBroker = connectString;

			// Subscribe message handler.
			MessageQueue.NewException += target;

			// Create event trigger to handler.
			this.afterSave += new AfterSaveEventHandler(this.AfterSaveHandler);
		}

		/// <summary>
		/// Construct with OLE connection and transaction information
		/// </summary>
		/// <param name="oleConnection"></param>
		/// <param name="oleTransaction"></param>
		public cContact(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			// Assign connection string.
			this.ConnectionBroker = oleConnection.ConnectionString;
			// The string is copied from the connection so the string-based queries reach the same
			// database.
			this.OleConnection = oleConnection;
			this.OleTransaction = oleTransaction;

			// Create event trigger to handler.
			this.afterSave += new AfterSaveEventHandler(this.AfterSaveHandler);
		}

		/// <summary>
		/// Construct with OLE connection and transaction information and a message handler
		/// </summary>
		/// <param name="oleConnection"></param>
		/// <param name="oleTransaction"></param>
		/// <param name="target"></param>
		public cContact(OleDbConnection oleConnection, OleDbTransaction oleTransaction, ExceptionEnqueued target)
		{
			// Assign connection string.
			this.ConnectionBroker = oleConnection.ConnectionString;
			this.OleConnection = oleConnection;
			this.OleTransaction = oleTransaction;

			// Subscribe message handler.
			MessageQueue.NewException += target;

			// Create event trigger to handler.
			this.afterSave += new AfterSaveEventHandler(this.AfterSaveHandler);
		}
		#endregion

		#region HowTo Properties
		/// <summary>
		/// CheckForNewer sets this for a zero ID, and Save or AfterSaveHandler clear it once there
		/// is an ID.
		/// </summary>
		public bool IsNew
		{
			get{return boolIsNew;}
			set{boolIsNew = value;}
		}

		public bool IsEditing
		{
			get{return boolIsEditing;}
			set{boolIsEditing = value;}
		}

		/// <summary>
		/// Field setters never set this. BeginEdit does, and AfterSaveHandler clears it.
		/// </summary>
		public bool HasChanged
		{
			get{return hasChanged;}
			set{hasChanged = value;}
		}
		#endregion

		#region How to Roll Back or Update Object when it is Bound to a Control

		// Turn off editing.
		public virtual void EndEdit()
		{
			// Keeps the edits. The snapshot is replaced at the next BeginEdit.
			this.IsEditing = false;
		}

		// Cancel changes made after object was put into edit mode.
		public virtual void CancelEdit()
		{
			// The text fields, company, type flags and contact type are restored. Addresses and
			// narratives keep their edited values, and HasChanged stays true.
			if (this.IsEditing)
			{
				this.bCompany = this.oldContact.bCompany;
				this.bCustomer = this.oldContact.bCustomer;
				this.bSupplier = this.oldContact.bSupplier;
				this.bBank = this.oldContact.bBank;
				this.sContactType = this.oldContact.sContactType;
				this.Code = this.oldContact.Code;
				this.Name = this.oldContact.Name;
				this.PrimaryContact = this.oldContact.PrimaryContact;
				this.Telephone = this.oldContact.Telephone;
				this.Fax = this.oldContact.Fax;
				this.Email = this.oldContact.Email;
				this.Web = this.oldContact.Web;
				this.IsEditing = false;
				this.oldContact = null;
			}
		}

		// Put the contact into edit mode.
		public virtual void BeginEdit()
		{
			if (!this.IsEditing)
			{
				// MemberwiseClone is shallow, so the snapshot shares the address list and
				// narrative objects, and those cannot be rolled back.
				this.oldContact = (cContact)this.MemberwiseClone();
				this.IsEditing = true;
				// Marked changed as soon as editing starts, even if nothing is then altered.
				this.hasChanged = true;
			}
		}
		#endregion

		#region How to Tailor used object
		// Calls a method after a contact is saved.
		public virtual event AfterSaveEventHandler AfterSave
		{
			// Synchronized on an instance member locks this object while handlers are added or
			// removed.
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{this.afterSave += value;}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{this.afterSave -= value;}
		}

		// Calls a method before the contact is deleted.
		public virtual event BeforeDeleteEventHandler BeforeDelete
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{this.beforeDelete += value;}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{this.beforeDelete -= value;}
		}

		// Cancel a delete.
		public virtual bool CancelDelete
		{
			// BeforeDelete handlers set this to stop Delete. Nothing resets it, so it also blocks
			// later calls.
			get{return this.bCancelDelete;}
			set{this.bCancelDelete = value;}
		}
		#endregion

		#region How to Retain Database Identity
		/// <summary>
		/// Get/Set the contact id.
		/// </summary>
		public int ContactID
		{
			get { return this.nContactID; }
			set { this.nContactID = value;}
		}
		#endregion

		#region How to Enumerate References
		/// <summary>
		/// Get/Set whether the contact is a company.
		/// </summary>
		public virtual bool Company
		{
			get {return this.bCompany;}
			set {this.bCompany = value;}
		}
		#endregion

		#region How to Simulate Pessimistic Concurrency Control
		/// <summary>
		/// When true, Save compares timestamps before writing. No database lock is taken.
		/// </summary>
		public bool Pessimistic
		{
			get{return this.bPessimistic;}
			set{this.bPessimistic = value;}
		}

		/// <summary>
		/// Get/Set the time of last update.
		/// </summary>
		public DateTime LastChange
		{
			get{return this.dtLastChange;}
			set{this.dtLastChange = value;}
		}
		#endregion

		#region How to Query for Exceptions
		/// <summary>
		/// Get the last message sent.
		/// </summary>
		public virtual string Message
		{
			get
			{
				// The newest queued exception's message, or "" when nothing is queued.
				if (this.exQueue.Length > 0)
					return this.exQueue[this.exQueue.Length-1].Message;
				else
					return "";
			}
		}

		/// <summary>
		/// Constructors given an ExceptionEnqueued subscribe it to NewException on this contact's
		/// own queue.
		/// </summary>
		public virtual ExceptionQueue MessageQueue
		{
			get
			{
				return this.exQueue;
			}
		}
		#endregion

		#region How to Access a Data Source
		/// <summary>
		/// The connection broker to the datasource.
		/// </summary>
		public string ConnectionBroker
		{
			get{return this.connectString;}
			set{this.connectString = value;}
		}

		public System.Data.OleDb.OleDbConnection OleConnection
		{
			get{return this.oleConnection;}
			set{this.oleConnection = value;}
		}

		/// <summary>
		/// The OleDbTransaction
		/// </summary>
		public System.Data.OleDb.OleDbTransaction OleTransaction
		{
			get{return this.oleTransaction;}
			set{this.oleTransaction = value;}
		}

		public EditingMode CurrentMode
		{
			get { return this.currentMode; }
			set { this.currentMode = value;}
		}
		#endregion

		#region Public Properties
		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(BRAROZO.SME.Contact.cContact))]
		public string Code
		{
			get {return this.sCode;}
			set {this.sCode = value;}
		}

		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(BRAROZO.SME.Contact.cContact))]
		public string Name
		{
			get {return this.sName;}
			set {this.sName = value;}
		}

		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(BRAROZO.SME.Contact.cContact))]
		public string PrimaryContact
		{
			get {return this.sPrimaryContact;}
			set {this.sPrimaryContact = value;}
		}

		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(BRAROZO.SME.Contact.cContact))]
		public string Telephone
		{
			get {return this.sTelephone;}
			set {this.sTelephone = value;}
		}

		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(BRAROZO.SME.Contact.cContact))]
		public string Fax
		{
			get {return this.sFax;}
			set {this.sFax = value;}
		}

		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(BRAROZO.SME.Contact.cContact))]
		public string Email
		{
			get {return this.sEmail;}
			set {this.sEmail = value;}
		}

		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(BRAROZO.SME.Contact.cContact))]
		public string Web
		{
			get {return this.sWeb;}
			set {this.sWeb = value;}
		}

		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(BRAROZO.SME.Contact.cContact))]
		public bool IsCustomer
		{
			get {return this.bCustomer;}
			set {this.bCustomer = value;}
		}

		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(BRAROZO.SME.Contact.cContact))]
		public bool IsSupplier
		{
			get {return this.bSupplier;}
			set {this.bSupplier = value;}
		}

		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(BRAROZO.SME.Contact.cContact))]
		public bool IsBank
		{
			get {return this.bBank;}
			set {this.bBank = value;}
		}

		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(BRAROZO.SME.Contact.cContact))]
		public string ContactType
		{
			get{return this.sContactType;}
			set{this.sContactType = value;}
		}

		/// <summary>
		/// Get/Set the address list.
		/// </summary>
		public cAddressList Addresses
		{
			get { return boundAddress;}
			set { boundAddress = value;}
		}

		/// <summary>
		/// Get/Set the list of narratives.
		/// </summary>
		public cNarrative Narrative
		{
			get {return thisNarrative;}
			set {thisNarrative = value;}
		}
		#endregion

		#region Public Methods
		public void GetNarratives()
		{
			cNote theNote = new cNote();
			OleDbDataReader theReader = QueryLibContact.SelectNarratives(this.ConnectionBroker, this.nContactID);

			// Clear the list.
			this.thisNarrative.Clear();
			
			if(theReader != null)
				while (theReader.Read())
				{
					theNote.Title = theReader[cNarrative.Title].ToString();
					theNote.Narrative = theReader[cNarrative.Narrative].ToString();
					theNote.IsNew = false;
					this.thisNarrative.Add(theNote);
					// A fresh note per row, so each list entry is a separate object.
					theNote = new cNote();
				}
			if(theReader != null && !theReader.IsClosed) theReader.Close();
		}

		public void AddNarrative(string title, string body)
		{
			cNote theNote = new cNote();
			theNote.Title = title;
			theNote.Narrative = body;
			this.thisNarrative.Add(theNote);
		}

		public void SaveNarratives()
		{
			int nID = 0;

			// Loop through list of narratives and save those that are new.
			for (int i = 0; i < this.thisNarrative.Count; i++)
			{
				// Only notes flagged IsNew are written, and the flag is cleared once written.
				if (((cNote)this.thisNarrative[i]).IsNew)
				{
					nID = QueryLibContact.SaveNote(this.ConnectionBroker, this.nContactID, ((cNote)this.thisNarrative[i]).Title, ((cNote)this.thisNarrative[i]).Narrative);
					if (nID != 0)
						((cNote)this.thisNarrative[i]).IsNew = false;
				}
			}
		}

		/// <summary>
		/// Writes inside the given transaction. Save uses it for a contact constructed with a
		/// connection and transaction, and the connection-string overload otherwise.
		/// </summary>
		public void SaveNarratives(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			int nID = 0;

			// Loop through list of narratives and save those that are new.
			for (int i = 0; i < this.thisNarrative.Count; i++)
			{
				if (((cNote)this.thisNarrative[i]).IsNew)
				{
					nID = QueryLibContact.SaveNote(oleConnection, oleTransaction, this.nContactID, ((cNote)this.thisNarrative[i]).Title, ((cNote)this.thisNarrative[i]).Narrative);
					((cNote)this.thisNarrative[i]).IsNew = false;
				}
			}
		}

		/// <summary>
		/// Saves the current object to the database.
		/// </summary>
		public virtual int Save()
		{
			cAddress theAddress = null;

			try
			{
				// Any throw here, including the newer-version check, skips the contact and address
				// writes. The catch below queues it instead of letting it reach the caller.
				CheckForNewer();
				// A non-zero ID always means the record already exists, even if the object was
				// still flagged new.
				if (this.IsNew && this.ContactID != 0)
					this.IsNew = false;
				// Stamped before the write so the stored LastChange matches this object's own.
				// CheckForNewer compares against it on the next Save.
				this.LastChange = System.DateTime.Now;
				// Save the contact, inside the connection and transaction given to the constructor
				// when there are some.
				if (this.oleConnection == null)
					this.nContactID = QueryLibContact.SaveContact(this.connectString, this.nContactID, this.bCompany, this.sCode, this.sName, this.sPrimaryContact, this.sTelephone, this.sFax, this.sEmail, this.sWeb, 1, this.LastChange);
				else
					this.nContactID = QueryLibContact.SaveContact(this.oleConnection, this.oleTransaction, this.nContactID, this.bCompany, this.sCode, this.sName, this.sPrimaryContact, this.sTelephone, this.sFax, this.sEmail, this.sWeb, 1, this.LastChange);
				
				// Check that the contact saved.
				if (this.nContactID == 0)
					throw new Exception("The contact failed to save");
				// Save the addresses.
				for (int i = 0; i < this.Addresses.Count; i++)
				{
					// Every address is saved, changed or not, and takes the ID just returned. For
					// a new contact this links its addresses to the new record.
					theAddress = (cAddress)this.Addresses[i];
					theAddress.ContactID = this.ContactID;
					if (this.oleConnection == null)
						theAddress.Save();
					else
						theAddress.Save(this.oleConnection, this.oleTransaction);
				}
			}

			catch(Exception e)
			{
				// Not rethrown, so callers learn of failure through Message or MessageQueue. After
				// the catch, the AfterSave handlers and SaveNarratives still run whether or not
				// the save worked.
				e.Source = System.DateTime.Now.ToShortDateString() + " " + System.DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Contact.cContact.Save()";
				this.AddMessage(e);
			}

			// Raise the after save event.
			this.afterSave((IObject)this);

			// Save any loaded narrative notes.
			if (this.oleConnection == null)
				this.SaveNarratives();
			else
				this.SaveNarratives(this.oleConnection, this.oleTransaction);

			// Zero when the contact write returned no ID. If the failure came earlier, the ID is
			// unchanged.
			return this.nContactID;
		}

		/// <summary>
		/// Refresh the contact from the database.
		/// </summary>
		public virtual int Refresh()
		{
			OleDbDataReader theReader = null;
			cAddress theAddress = new cAddress(this.connectString);

			// Update the contact from the database.
			try
			{
				theReader = QueryLibContact.SelectContact(this.connectString, this.ContactID);

				// Read the current values of the contact.
				if (theReader != null && theReader.Read())
				{
					// A parse failure on any column jumps to the catch. Fields assigned before it
					// keep their new values.
					this.nContactID = int.Parse(theReader[Resource.ContactID].ToString());
					this.bCompany = bool.Parse(theReader[Resource.Company].ToString());
					this.sCode = theReader[Resource.Code].ToString();
					this.sName = theReader[Resource.Name].ToString();
					this.sPrimaryContact = theReader[Resource.PrimaryContact].ToString();
					this.sTelephone = theReader[Resource.Telephone].ToString();
					this.sFax = theReader[Resource.Fax].ToString();
					this.sEmail = theReader[Resource.Email].ToString();
					this.sWeb = theReader[Resource.Web].ToString();
					this.bCustomer = bool.Parse(theReader[Resource.Customer].ToString());
					this.bSupplier = bool.Parse(theReader[Resource.Supplier].ToString());
					this.bBank = bool.Parse(theReader[Resource.Bank].ToString());
					// Later flags win, so precedence is Bank over Supplier over Customer. For
					// example, customer and supplier both true gives "Supplier". With no flag set
					// the type is "Company", whatever bCompany holds.
					if (this.bCustomer)
						this.sContactType = "Customer";
					if (this.bSupplier)
						this.sContactType = "Supplier";
					if (this.bBank)
						this.sContactType = "Bank";
					if (!this.bCustomer && !this.bSupplier && !this.bBank)
						this.sContactType = "Company";
					this.dtLastChange = DateTime.Parse(theReader[Resource.LastChange].ToString());
				}
				// With no row returned the fields stay as they were, but the addresses are still
				// reloaded.
				if (theReader != null && !theReader.IsClosed)
					theReader.Close();
				// Populate the addresses.
				this.GetAddresses();
			}
			
			catch(Exception e)
			{
				e.Source = System.DateTime.Now.ToShortDateString() + " " + System.DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Contact.cContact.Refresh()";
				this.AddMessage(e);
				if (theReader != null && !theReader.IsClosed)
					theReader.Close();
			}
			return this.nContactID;
		}

		/// <summary>
		/// Delete the current contact from the database.
		/// </summary>
		public virtual int Delete()
		{
			// Raise event.
			if (this.beforeDelete != null)
				this.beforeDelete(this);

			// If the delete is not cancelled, delete the object.
			if (!this.bCancelDelete)
			{
				// ContactID is reset to 0 whatever DeleteContact returns, so a later Save treats
				// the object as new. The method returns -1 when deleted and 0 when cancelled.
				this.ContactID = QueryLibContact.DeleteContact(this.ConnectionBroker, this.ContactID);
				this.ContactID = 0;
				return -1;
			}
			else
				return 0;
		}
		
		/// <summary>
		/// Test whether a contact already exists in the database.
		/// </summary>
		/// <returns>True if the contact exists, false otherwise.</returns>
		public bool Exists()
		{
			OleDbDataReader theReader;
			// Looks up by ID once one is set, otherwise by Code.
			if (this.nContactID != 0)
				theReader = QueryLibContact.SelectContact(this.connectString, this.nContactID);
			else
				theReader = QueryLibContact.SelectContact(this.connectString, this.sCode);

			if (theReader != null)
			{
				if (theReader != null && !theReader.IsClosed)
					theReader.Close();
				return true;

			}
			else
			{
				if (theReader != null && !theReader.IsClosed)
					theReader.Close();
				return false;
			}
		}

		/// <summary>
		/// Get the list of addresses of the contact from the database.
		/// </summary>
		public void GetAddresses()
		{
			// An empty connection string leaves the address list empty.
			this.boundAddress.Populate(this.connectString, this.nContactID);
		}

		/// <summary>
		/// Load the message queue with a new message.
		/// </summary>
		/// <param name="ex"></param>
		public virtual void AddMessage(Exception ex)
		{
			this.exQueue.Add(ex);
		}
		#endregion

		#region Events
		/// <summary>
		/// Check save worked and update flags.
		/// </summary>
		/// <param name="me"></param>
		private void AfterSaveHandler(IObject me)
		{
			// The constructors subscribe this handler to the object's own event, so the check
			// reduces to a non-zero ID. The flags stay set when the save produced none.
			if (((cContact)me).ContactID == this.ContactID && this.ContactID != 0)
			{
				this.IsNew = false;
				this.hasChanged = false;
			}

		}
		#endregion

		#region Helper Methods

		// Test for concurrency control
		public virtual void CheckForNewer()
		{
			// A zero ID means never saved, so there is nothing to compare against.
			if (this.ContactID == 0)
				this.IsNew = true;
			else
			{
				// Pessimistic locking
				if (this.Pessimistic)
				{
					// The database copy is loaded into a separate object, so any Refresh error is
					// queued there, not on this contact.
					cContact theTestObject = new cContact(this.ConnectionBroker);
					theTestObject.ContactID = this.ContactID;
					theTestObject.ConnectionBroker = this.ConnectionBroker;
					theTestObject.Refresh();
					// Only a strictly later stored time throws. For example, loaded at 10:00 and
					// saved elsewhere at 10:05 throws, while equal times pass.
					if (theTestObject.LastChange.CompareTo(this.LastChange) > 0)
						throw new Exception("A newer version of this contact exists in database");
				}
			}
		}
		
		#endregion
	}
}
