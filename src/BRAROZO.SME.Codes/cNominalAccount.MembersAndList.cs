using System;
using BRAROZO.SME.Codes;
using BRAROZO.Core.DataAccess;
using System.Data.OleDb;
using System.Data;
using System.ComponentModel;
using BRAROZO.SME;

namespace BRAROZO.SME.Codes
{
	#region cNominalAccount

    /// <summary>
    /// Summary description for cNominalAccount.
    /// </summary>
	[TypedCollectionAttribute(typeof(cNominalAccount))]
	public partial class cNominalAccount : cCode
	{
		#region Events Delegates
		public  virtual event  AfterCodeSaveEvent AfterSave;
		public  virtual event  BeforeCodeDeleteEvent BeforeDelete;
		#endregion
		#region Class Variables
            private bool bCancelDelete;
		ExceptionQueue exQueue;
		private bool newCode = false;
		private string connectString;
		private OleDbConnection oleConnection;
		private OleDbTransaction oleTransaction;
	
		private int nAccountID ;
		private string analysisCode;
		private string accountDescription;
		private string groupCode;
		private string subGroupCode;
		private int internalCode;
		private int nominalSet;
		private int VatCode;
		private int controlAccount;
		private bool assigned;
		private Dates dates;
		private DateTime created;

		private cNominalAccount oldCode = null;
	
		#endregion	
		#region Class Properties
		
	
		///<summary>
		/// Gets the value of the property indicating if the current instance has been cancelled.
		///</summary>
		public bool CancelDelete
		{
			get{return bCancelDelete;}
			set{bCancelDelete = value;}
		}

		 
		/// <summary>
		/// Gets the value of the property containing error messages as a string.
		/// </summary>
		public string Message
		{
			get
			{
                // Returns only the newest queued message, or an empty string when none is queued.
                if (exQueue.Length > 0)
                    return exQueue[exQueue.Length - 1].Message;
				else
					return "";
			}
		}
			 
		/// <summary>
		/// Gets the value of queue containing error messages.
		/// </summary>
		public ExceptionQueue MessageQueue
		{
			get{return exQueue;}
		}
		#endregion

		#region Class methods
		
		/// <summary>
		/// Writes the message of an exception to the console. 
		/// </summary>
		/// <param name="ex">The exception.</param>
		private void MessageEnqueued(Exception ex)
		{
			System.Console.WriteLine(ex.Message);
		}

		/// <summary>
		/// Adds a message to the internal exception queue.
		/// </summary>
        /// <param name="ex">The exception to be added.</param>
        public void AddMessage(Exception ex)
		{
			exQueue.Add(ex);
		}

		/// <summary>
		/// Gets or sets the value of the property indicating whether the <v>NominalAccount</v> is New.
		/// </summary>
		public  bool NewCode
		{
			get {return newCode;}
			set {newCode = value;}
		}
		///<summary>
		///Gets or sets the connection broker.
		///</summary>
		public string ConnectionBroker
		{
			get{return connectString;}
			set{connectString = value;}
		}
		public OleDbConnection OleConnection
		{
			get{return oleConnection;}
			set{oleConnection = value;}
		}

		public OleDbTransaction OleTransaction
		{
			get{return oleTransaction;}
			set{oleTransaction = value;}
		}

		
        ///<summary>
        ///Property of the <see cref="cNominalAccount"/> class.
        ///</summary>
		public int AccountID
		{
			get{return nAccountID;}
			set{nAccountID = value;}
		}
	
        ///<summary>
        ///Property of the <see cref="cNominalAccount"/> class.
        ///</summary>
        [TypedCollectionAttribute(typeof(cNominalAccount))]
		[DisplayPropertyCollectionAttribute(true)]
		public string AnalysisCode
		{
			get{return analysisCode;}
			set{analysisCode = value;}
		}

									
        ///<summary>
        ///Property of the <see cref="cNominalAccount"/> class.
        ///</summary>
        [TypedCollectionAttribute(typeof(cNominalAccount))]
		[DisplayPropertyCollectionAttribute(true)]
		public string Description
		{
			get{return accountDescription;}
			set{accountDescription = value;}
		}
		
		 
        ///<summary>
        ///Property of the <see cref="cNominalAccount"/> class.
        ///</summary>
        [TypedCollectionAttribute(typeof(cNominalAccount))]
		[DisplayPropertyCollectionAttribute(true)]
		public string Group
		{
			get{return groupCode;}
			set{groupCode = value;}
		}
	
		 
        ///<summary>
        ///Property of the <see cref="cNominalAccount"/> class.
        ///</summary>
        [TypedCollectionAttribute(typeof(cNominalAccount))]
		[DisplayPropertyCollectionAttribute(true)]
		public string SubGroup
		{
			get{return subGroupCode;}
			set{subGroupCode = value;}
		}
	 
        ///<summary>
        ///Property of the <see cref="cNominalAccount"/> class.
        ///</summary>
        [TypedCollectionAttribute(typeof(cNominalAccount))]
		[DisplayPropertyCollectionAttribute(true)]
		public int VATCode
		{
			get{return VatCode;}
			set{VatCode = value;}
		}

		 
        ///<summary>
        ///Property of the <see cref="cNominalAccount"/> class.
        ///</summary>
        [TypedCollectionAttribute(typeof(cNominalAccount))]
		[DisplayPropertyCollectionAttribute(true)]
		public int InternalNo
		{
			get{return internalCode;}
			set{internalCode = value;}
		}
	
		 
        ///<summary>
        ///Property of the <see cref="cNominalAccount"/> class.
        ///</summary>
        [TypedCollectionAttribute(typeof(cNominalAccount))]
		[DisplayPropertyCollectionAttribute(true)]
		public int NominalSet
		{
			get{return nominalSet;}
			set{nominalSet = value;}
		}

		 
        ///<summary>
        ///Property of the <see cref="cNominalAccount"/> class.
        ///</summary>
        [TypedCollectionAttribute(typeof(cNominalAccount))]
		[DisplayPropertyCollectionAttribute(true)]
		public int ControlAccount
		{
			get{return controlAccount;}
			set{controlAccount = value;}
		}

  		///<summary>
        ///Property of the <see cref="cNominalAccount"/> class.
  		///</summary>
        [TypedCollectionAttribute(typeof(cNominalAccount))]
		[DisplayPropertyCollectionAttribute(true)]
		public bool Assigned
		{
			get{return assigned;}
			set{assigned = value;}
		}
		
		/// <summary>
		/// Property of the <see cref="cNominalAccount"/> class.
		/// </summary>
        [TypedCollectionAttribute(typeof(cNominalAccount))]
		[DisplayPropertyCollectionAttribute(true)]
		public DateTime Created
		{
			get{return created;}
			set{created = value;}
		}
		#endregion

		#region Constructor

		#endregion
		#region Interface Implementation
		///<summary>
		///Implemetation of IEditableObject methods to <see cref="cNominalAccount"> cNominalAccount</see> class.
		///</summary>
		public override void EndEdit()
		{
			IsEditing = false;
			HasChanged= true;
		}
		
		///<summary>
		///Implemetation of IEditableObject methods to <see cref="cNominalAccount"> cNominalAccount</see> class.
		///</summary>
		public override void CancelEdit()
		{
			// BeginEdit must have run first, or oldCode is null. Created is not restored.
			this.AccountID = oldCode.AccountID;
			this.Description = oldCode.Description;
			this.AnalysisCode = oldCode.AnalysisCode;
			this.Group = oldCode.Group;
			this.InternalNo = oldCode.InternalNo;
			this.NominalSet = oldCode.NominalSet;
			this.SubGroup = oldCode.SubGroup;
			this.VATCode = oldCode.VATCode;
			this.ControlAccount = oldCode.ControlAccount;
			this.Assigned = oldCode.Assigned;
			HasChanged = oldCode.HasChanged;
			IsEditing = false;
		}
		
		///<summary>
		///Implemetation of IEditableObject methods to <see cref="cNominalAccount"> cNominalAccount</see> class.
		///</summary>
		public override void BeginEdit()
		{
			oldCode = new cNominalAccount(ConnectionBroker);
			oldCode.AccountID = this.AccountID;
			oldCode.Description = this.Description;
			oldCode.AnalysisCode = this.AnalysisCode;
			oldCode.Group = this.Group;
			oldCode.InternalNo  = this.InternalNo ;
			oldCode.NominalSet = this.NominalSet;
			oldCode.SubGroup = this.SubGroup;
			oldCode.VATCode = this.VATCode;
			oldCode.ControlAccount = this.ControlAccount;
			oldCode.Assigned = this.Assigned;
			oldCode.HasChanged = this.HasChanged;
			IsEditing = true;
			// HasChanged is set at the start of editing; CancelEdit restores its earlier value.
			HasChanged= true;
		}

		#endregion 
		#region Base Class Methods

		/// <summary>
		/// Saves <see cref="cNominalAccount"/> object to the database.
		/// </summary>
		public virtual int Save()
		{
			try
			{
				// An AccountID of 0 marks an unsaved account and forces an insert. For example, ID
				// 0 gives newCode true; if the database returns 57, AccountID becomes 57, newCode
				// is cleared and Save returns 57.
				if(nAccountID == 0)
					newCode = true;

				nAccountID = QueryLibCodes.SaveNominalCode(connectString,newCode,nAccountID,analysisCode,accountDescription,groupCode,subGroupCode,internalCode,nominalSet,VATCode,controlAccount,assigned);
				// A zero or negative result leaves newCode set and also replaces the ID, so the
				// next Save inserts again.
				if(nAccountID > 0)
					newCode = false;
			}
			catch(Exception ex)
			{
				ex.Source = DateTime.Now.ToShortDateString()  + " " + DateTime.Now.ToShortTimeString()  + " : BRAROZO.SME.Invoice.cNominalAccount.Save()"; 
				this.AddMessage(ex);
				return nAccountID;
			}
			// These flags are cleared and AfterSave fires only after a save that did not throw. A
			// failed save returns the ID from before the call.
			IsNew = false;
			HasChanged = false;
			if(AfterSave !=null)
				AfterSave(this);
			return nAccountID;
		}
		
		/// <summary>
		/// Refreshes <see cref="cNominalAccount"/> object from the database.
		/// </summary>
		public virtual int Refresh()
		{
			return this.Refresh(this.OleConnection,this.OleTransaction);
		}
		
		 
		/// <summary>
		/// Refreshes <see cref="cNominalAccount"/> object from the database.
		/// </summary>
		public virtual int Refresh(OleDbConnection oleConnection,OleDbTransaction oleTransaction)
		{
			// The arguments are stored, overwriting any earlier ones, so a later parameterless
			// Refresh reuses them. Passing null clears them.
			OleTransaction = oleTransaction;
			OleConnection = oleConnection;
			OleDbDataReader dataReader;
			OleDbCommand oleCommand = new OleDbCommand();
			oleCommand.CommandType = CommandType.StoredProcedure;
			oleCommand.Connection = oleConnection;
			oleCommand.Transaction = oleTransaction;
			oleCommand.Parameters.Add("pnAccountID",this.nAccountID);
			oleCommand.CommandText = "qrySelectNominalAccountByNominalID";
			// A supplied connection carries the transaction. Without one, the connect string
			// overload runs the query instead.
			if(oleCommand.Connection != null)
				dataReader = dataLayer.ExecuteOLEReader(oleCommand);
			else
				dataReader = dataLayer.ExecuteOLEReader(connectString,oleCommand);
			if(dataReader != null)
			{
				try
				{
					// Only the first row is used. With no row, every field keeps its value.
					if(dataReader.Read())
				{
					this.AccountID = int.Parse(dataReader[Resource.Nominal.NominalID].ToString());
					this.Description = dataReader[Resource.Nominal.Description].ToString();
					this.AnalysisCode = dataReader[Resource.Nominal.AnalysisCode1].ToString();
					this.Group = dataReader[Resource.Nominal.Group].ToString();
					this.InternalNo = int.Parse(dataReader[Resource.Nominal.InternalCode].ToString());
					this.SubGroup = dataReader[Resource.Nominal.SubGroup].ToString();
					this.NominalSet = int.Parse(dataReader[Resource.Nominal.NominalSet].ToString());
					this.VATCode = int.Parse(dataReader[Resource.Nominal.VATCode].ToString());
					this.ControlAccount = int.Parse(dataReader[Resource.Nominal.ControlAccount].ToString());
					// bool.Parse accepts only true or false text. Any parse failure is caught
					// below, leaving the fields after it unchanged.
					this.Assigned = bool.Parse(dataReader[Resource.Nominal.Assigned].ToString());
					this.NewCode = false;
					try
					{
					    // A null Created keeps the previous value, while an unparsable one becomes
					    // 1 January 1899. The list loader uses DateTime.MinValue in both cases.
					    if(dataReader[Resource.Nominal.Created] != System.DBNull.Value)
							this.Created = DateTime.Parse(dataReader[Resource.Nominal.Created].ToString());
					}
					catch(Exception )
					{
						this.Created = new DateTime(1899,1,1);
					}
				}
				}
				catch(Exception ex)
				{
					Console.WriteLine(ex.Message);
					if(dataReader!=null && dataReader.IsClosed == false)
						dataReader.Close();
				}
			}
			if(dataReader!=null && dataReader.IsClosed == false)
				dataReader.Close();
			return -1;
		}
		
		/// <summary>
		/// Deletes <see cref="cNominalAccount"/> object from the database.
		/// </summary>
		public virtual int Delete()
		{
			// A BeforeDelete handler can veto through CancelDelete, which then makes this return
			// 0. This class never resets the flag.
			if(BeforeDelete != null)
				BeforeDelete(this);
			if (!bCancelDelete)
			{

	            return QueryLibCodes.DeleteNominal(ConnectionBroker,AccountID);
			}
			else
				return 0;
		}

		 
		/// <summary>
		/// Database: Is nominal code a default for a debtor or creditor?
		/// </summary>
		/// <param name="sNominalCode">The nominal code.</param>
		/// <param name="iSubType">The entity sub type (not used).</param>
		public bool IsNomCodeDefaultToAnEntity(string sNominalCode , int iSubType)
		{
			bool retVal;
			int intCheckCode = QueryLibCodes.SelectNominalCodeDefaultToContact(ConnectionBroker , sNominalCode);
			// Any count above zero means the code is a default for at least one contact.
			if ( intCheckCode > 0 ) 
				retVal = true;
			else
				retVal = false;
		
			return retVal;
		}
		#endregion
	}
	#endregion
	#region cNominalList
	/// <summary>
	/// Summary description for cNominalList.
	/// </summary>
	public class cNominalList : cSMEBindingList
	{
		#region Class Variables
		private cNominalAccount currentInstance;
		private EditingMode currentMode = EditingMode.CODE_NAV;
		private string connectString  ="";
		#endregion
		#region Constructors
		public cNominalList() : base(typeof(cNominalAccount))
		{}
		public cNominalList(EditingMode editMode) : base(typeof(cNominalAccount))
		{
			this.CurrentMode = editMode;
		}
		#endregion
		#region Methods

		 
		///<summary>
		///Sets the edit mode of the bound controls
		///</summary>
		public EditingMode CurrentMode
		{
			get{return currentMode;}
			set
			{
				// Only items already in the list get the new mode. Items loaded later by Populate
				// are not updated.
				currentMode = value;
				if(this.Count>0)
				{
					for(int i = 0 ; i < this.Count ; i++)
					{
						((cNominalAccount)this[i]).CurrentMode = value;
					}
				}
			}
		}

		 
		/// <summary>
		/// Populates this instance.
		/// </summary>
		public void Populate(string connectBroker,bool ActiveOnly)
		{
			OleDbDataReader objReader;
			objReader = QueryLibCodes.SelectNominalList(connectBroker,ActiveOnly);
			if(objReader != null)
				PopulateDetails(connectBroker,objReader);
			if(objReader!=null)
				if(objReader.IsClosed == false)
					objReader.Close();
		}
	
		 
		/// <summary>
		/// Populates this instance.
		/// </summary>
        public void Populate(string connectBroker,string sGroup,string sSubGroup,bool bIncludeDeleted)
		{
			OleDbDataReader objReader;
			objReader = QueryLibCodes.SelectNominalList(connectBroker,sGroup,sSubGroup,bIncludeDeleted);
			if(objReader != null)
				PopulateDetails(connectBroker,objReader);
			if(objReader!=null)
				if(objReader.IsClosed == false)
					objReader.Close();
		}
	
		 
		/// <summary>
		/// Populates this instance.
		/// </summary>
		public void Populate(string connectBroker , string sGroup)
		{
			OleDbDataReader objReader;
			objReader = QueryLibCodes.SelectNominalList(connectBroker,sGroup);
			if(objReader != null)
				PopulateDetails(connectBroker,objReader);
			if(objReader!=null)
				if(objReader.IsClosed == false)
					objReader.Close();
		}
		
		 
		/// <summary>
		/// An alternative to the Populate method, returns a list of nominal codes with a nominal set equal to the value of the argument.
		/// </summary>
		/// <param name="nNominalSet">The nominal set.</param>
		public void Populate(string connectBroker , int nNominalSet)
		{
			OleDbDataReader objReader;		
			objReader = QueryLibCodes.SelectNominalList(connectBroker,nNominalSet);
			if (objReader!=null)
				PopulateDetails(connectBroker,objReader);
			if(objReader!=null)
				if(objReader.IsClosed == false)
					objReader.Close();
		}


		 
		/// <summary>
		/// Populates this instance.
		/// </summary>
		public void PopulateList(string connectBroker , string analysisCode)
		{
			OleDbDataReader objReader;
			objReader = QueryLibCodes.SelectNominalAccountByCode(connectBroker,analysisCode);
			if(objReader != null)
				PopulateDetails(connectBroker,objReader);
			if(objReader!=null)
				if(objReader.IsClosed == false)
					objReader.Close();
			// Unlike the other loaders, this also closes the data layer's connection for this
			// broker.
			dataLayer.CloseDatabaseConnection(connectBroker);
		}


		 
		/// <summary>
		/// Populates this instance.
		/// </summary>
		public void Populate(string connectBroker , NominalListFilter FilterBy)
		{

			OleDbDataReader objReader;
			objReader = QueryLibCodes.SelectNominalListForEntityType(connectBroker,FilterBy );
			if(objReader != null)
				PopulateDetails(connectBroker,objReader);
			if(objReader!=null)
				if(objReader.IsClosed == false)
					objReader.Close();
		}

		 
		/// <summary>
		/// Populates this instance.
		/// </summary>
		public void Populate(string connectBroker)
		{
			OleDbDataReader objReader;
			objReader = QueryLibCodes.SelectNominalList(connectBroker);
			if(objReader != null)
				PopulateDetails(connectBroker,objReader);
			if(objReader!=null)
				if(objReader.IsClosed == false)
					objReader.Close();
		}
		
		/// <summary>
		/// Used to populate the nominal collection from a data reader.
		/// </summary>
		private void PopulateDetails(string connectBroker,OleDbDataReader objReader)
		{
			Dates dates = new Dates();
			cNominalAccount newNominalCode = new cNominalAccount(connectBroker);
			// Each load replaces the list's contents rather than appending.
			this.Clear();
			if(objReader != null)
			{
				while (objReader.Read())
				{
					// A row that fails to parse is still added, with the fields before the failure
					// set and the rest at their defaults. The error goes only to the console.
					try
					{
						newNominalCode.AccountID = int.Parse(objReader[Resource.Nominal.NominalID].ToString());
						newNominalCode.AnalysisCode = objReader[Resource.Nominal.AnalysisCode1].ToString();
						newNominalCode.Description = objReader[Resource.Nominal.Description].ToString();
						newNominalCode.Group = objReader[Resource.Nominal.Group].ToString();
						newNominalCode.SubGroup = objReader[Resource.Nominal.SubGroup].ToString();
						newNominalCode.InternalNo = int.Parse(objReader[Resource.Nominal.InternalCode].ToString());
						newNominalCode.NominalSet = int.Parse(objReader[Resource.Nominal.NominalSet].ToString());
						newNominalCode.VATCode = int.Parse(objReader[Resource.Nominal.VATCode].ToString());
						newNominalCode.ControlAccount = int.Parse(objReader[Resource.Nominal.ControlAccount].ToString());
						newNominalCode.Assigned = bool.Parse(objReader[Resource.Nominal.Assigned].ToString());
						newNominalCode.NewCode = false;
						try
						{
							// A missing or unparsable date becomes DateTime.MinValue.
							if(objReader[Resource.Nominal.Created] != System.DBNull.Value)
								newNominalCode.Created = DateTime.Parse(objReader[Resource.Nominal.Created].ToString());
							else
								newNominalCode.Created = DateTime.MinValue;
						}
						catch(Exception )
						{
							newNominalCode.Created = DateTime.MinValue;
						}
					}
					catch(Exception ex)
					{
						Console.WriteLine(ex.Message);
					}
					this.Add(newNominalCode);
					// A fresh instance per row keeps list entries from sharing one object.
					newNominalCode = new cNominalAccount(connectBroker);
				}
				if(objReader!=null)
					if(objReader.IsClosed == false)
						objReader.Close();
			}
		}

		 
		/// <summary>
		/// Updates the collection.
		/// </summary>
		public void Update(string connectBroker)
		{
			for(int i = 0; i < this.Count;i++)
			{
				if(((cNominalAccount)this[i]).HasChanged)
				{
					// Only an empty broker is filled in; a null broker is passed to Save
					// unchanged.
					if(((cNominalAccount)this[i]).ConnectionBroker =="")
						((cNominalAccount)this[i]).ConnectionBroker = connectBroker;
					((cNominalAccount)this[i]).Save();
				}
			}
		}

		#endregion
		#region Class Properties
		public cNominalAccount Instance
		{
			get
			{
				// Built on first read when nothing has been assigned.
				if(currentInstance == null)
				{
					currentInstance = new cNominalAccount(connectString);
				}
				return currentInstance;
			}
			set
			{
				currentInstance = value;
			}
		}

		public cNominalAccount this[string code]
		{
			get
			{
				// This is a linear, case-sensitive search that returns the first AnalysisCode
				// match, or null. A match also becomes Instance.
				for(int i = 0 ; i < this.Count ; i++)
				{
					if(((cNominalAccount)this[i]).AnalysisCode == code)
					{
						currentInstance = ((cNominalAccount)this[i]);
						return (cNominalAccount)this[i];
					}
				}		

				return null;
			}
		}
		#endregion
	}
	#endregion
}
