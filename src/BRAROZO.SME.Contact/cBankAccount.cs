/*
 * Represents a bank account attached to a contact. It is identified by the AccountID of its
 * cNominalAccount rather than by an ID of its own, and it carries the narrative notes stored
 * against that nominal account. Records are read, saved, undeleted and deleted through
 * QueryLibContact, either on a connection string or inside a caller's OleDb connection and
 * transaction. Save checks for a newer stored copy when Pessimistic is set, writes the row, then
 * writes any new notes. cBankAccountList fills a binding list from QueryLibContact adapters, finds
 * entries by nominal code or ID, and saves changed entries in Update.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Data.OleDb;
using BRAROZO.SME.Codes;

namespace BRAROZO.SME.Contact
{
	[TypedCollection(typeof(cBankAccount))]
	public class cBankAccount:IObject, IEditableObject
	{	
		/// <summary>
		/// Both nominal accounts are built with the empty connection string this constructor leaves
		/// in place.
		/// </summary>
		public
			cBankAccount()
		{
			Initialise();
			IsNew=true;

		}
        public
            cBankAccount(string connectBroker)
        {
            connectString = connectBroker;
            Initialise();
            IsNew = true;
        }
        /// <summary>
        /// Takes the connection string from the open connection and subscribes target to the
        /// exception queue, so the caller hears of failures that some methods only queue.
        /// </summary>
        public
            cBankAccount(OleDbConnection oleConnection, OleDbTransaction oleTransaction, ExceptionEnqueued target)
        {
            ConnectionBroker = oleConnection.ConnectionString;
            OleConnection = oleConnection;
            OleTransaction = oleTransaction;
            MessageQueue.NewException += target;
            Initialise(OleConnection.ConnectionString, oleConnection, oleTransaction);
            IsNew = true;
        }
        public
            cBankAccount(string connectBroker, OleDbConnection oleConnection, OleDbTransaction oleTransaction)
        {
            ConnectionBroker = connectBroker;
            OleConnection = oleConnection;
            OleTransaction = oleTransaction;
            Initialise(connectBroker, oleConnection, oleTransaction);
            IsNew = true;
        }
        /// <summary>
        /// ConnectionBroker is set before Initialise so that the nominal accounts receive the same
        /// connection string.
        /// </summary>
        public
            cBankAccount(string connectString, ExceptionEnqueued target)
        {
            ConnectionBroker = connectString;
            MessageQueue.NewException += target;
            Initialise();
            IsNew = true;
        }
        /// <summary>
        /// Every constructor calls one Initialise overload. Each one hooks AfterSaveHandler and
        /// creates the current and old nominal accounts, which code reading
        /// NominalAccount.AccountID needs to be non-null.
        /// </summary>
        void Initialise()
        {
            afterSave += new AfterSaveEventHandler(AfterSaveHandler);
            nominalAccount = new cNominalAccount(connectString);
            oldnominalAccount = new cNominalAccount(connectString);
        }
        void Initialise(string connectBroker, OleDbConnection oleConnection, OleDbTransaction oleTransaction)
        {
            afterSave += new AfterSaveEventHandler(AfterSaveHandler);
            nominalAccount = new cNominalAccount(connectBroker,oleConnection, oleTransaction);
            oldnominalAccount = new cNominalAccount(connectBroker,oleConnection, oleTransaction);
        }
        #region #- Fields
        bool boolIsNew = true;
		bool boolIsEditing = false;
		bool hasChanged = false;
		AfterSaveEventHandler		afterSave;
		BeforeDeleteEventHandler	beforeDelete;

		int nContactID = 0;
		/// <summary>
		/// Its AccountID is the key for loading, saving, deleting and notes.
		/// </summary>
		cNominalAccount	nominalAccount = null;
		/// <summary>
		/// The nominal account as last loaded. Refresh and PopulateDetail set it from the same
		/// column as the current one, and Save sends both IDs, so a change of nominal account shows
		/// as two different IDs.
		/// </summary>
		cNominalAccount oldnominalAccount = null;
		string sSortCode = "";
		string sAccNo = "";
		int nAccountType = 0;
		double dCurBal = 0;
		double dRecBal = 0;
		string sRollNo = "";
		bool transactionsPosted = false;

		bool cancelDelete = false;
		bool bPessimistic = false;
		string	connectString = "";
		OleDbConnection oleConnection = null;
		OleDbTransaction oleTransaction = null;
		/// <summary>
		/// Fixed placeholder until a list load or Refresh sets LastChange or a save stamps it.
		/// </summary>
		DateTime dtLastChange = new DateTime(1900, 1, 1);
		ExceptionQueue exQueue = new ExceptionQueue();
		/// <summary>
		/// GetNarratives replaces these notes; SaveNarratives writes the ones flagged IsNew.
		/// </summary>
		cNarrative thisNarrative = new cNarrative();
		/// <summary>
		/// Shallow snapshot taken by BeginEdit for CancelEdit.
		/// </summary>
		cBankAccount oldAccount = null;
		#endregion

		#region #- IObject Implementation

		public bool IsNew{get{return boolIsNew;}set{boolIsNew=value;}}
		public bool IsEditing{get{return boolIsEditing;}set{boolIsEditing=value;}}
		public bool HasChanged{get{return hasChanged;}set{hasChanged=value;}}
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
		#region #- NewRecord
		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(cBankAccount))]

		public bool NewRecord{get{return IsNew;}set{IsNew=value;}}
		#endregion

		#region #- ContactID
		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(cBankAccount))]
		public int ContactID{get{return nContactID;}set{nContactID=value;}}
		#endregion

		#region #- CancelDelete
		public bool CancelDelete{get{return cancelDelete;}set{cancelDelete=value;}}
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

		#region #- OleConnection
		public OleDbConnection OleConnection{get{return oleConnection;}set{oleConnection=value;}}
		#endregion

		#region #- OleTransaction
		public OleDbTransaction OleTransaction{get{return oleTransaction;}set{oleTransaction=value;}}
		#endregion

		#region #- NominalAccount
		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(cBankAccount))]
		public cNominalAccount NominalAccount{get{return nominalAccount;}set{nominalAccount=value;}}
		#endregion

		#region #- OldNominalAccount
		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(cBankAccount))]
		public cNominalAccount OldNominalAccount{get{return oldnominalAccount;}set{oldnominalAccount=value;}}
		#endregion

		#region #- SortCode
		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(cBankAccount))]
		public string SortCode{get{return sSortCode;}set{sSortCode=value;}}
		#endregion

		#region #- AccountNumber
		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(cBankAccount))]
		public string AccountNumber{get{return sAccNo;}set{sAccNo=value;}}
		#endregion

		#region #- CurrentBalance
		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(cBankAccount))]
		public double CurrentBalance{get{return dCurBal;}set{dCurBal=value;}}
		#endregion

		#region #- AccountType
		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(cBankAccount))]
		public int AccountType{get{return nAccountType;}set{nAccountType=value;}}
		#endregion

		#region #- ReconciledBalance
		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(cBankAccount))]
		public double ReconciledBalance{get{return dRecBal;}set{dRecBal=value;}}
		#endregion

		#region #- RollNumber
		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(cBankAccount))]
		public string RollNumber{get{return sRollNo;}set{sRollNo=value;}}
		#endregion

		#region #- TransactionsPosted
		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(cBankAccount))]
		public bool TransactionsPosted{get{return transactionsPosted;}set{transactionsPosted=value;}}
		#endregion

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

		public cNarrative Narrative{get{return thisNarrative;}set{thisNarrative = value;}}
		#endregion
		/// <summary>
		/// Clears the notes before querying, so a null reader leaves the list empty. Each row
		/// becomes a fresh cNote marked not new, so SaveNarratives does not write loaded notes
		/// back.
		/// </summary>
		public void GetNarratives()
		{
			cNote note = new cNote();
			OleDbDataReader objReader = QueryLibContact.SelectAccountNarratives(ConnectionBroker, nominalAccount.AccountID);

			thisNarrative.Clear();
            if (objReader != null)
            {
                while (objReader.Read())
                {
                    note.Title = objReader[cNarrative.Title].ToString();
                    note.Narrative = objReader[cNarrative.Narrative].ToString();
                    note.IsNew = false;
                    thisNarrative.Add(note);
                    note = new cNote();
                }
            }

            if (objReader!=null && !objReader.IsClosed)
                objReader.Close();
		}
		/// <summary>
		/// Only adds to the in-memory list; nothing reaches the database until a Save calls
		/// SaveNarratives.
		/// </summary>
		public void AddNarrative(string title, string body)
		{
			cNote note = new cNote();
			note.Title = title;
			note.Narrative = body;

			thisNarrative.Add(note);
		}
		/// <summary>
		/// Only notes flagged IsNew are written, and the flag is cleared once written, so notes
		/// already stored are not written again. Notes are keyed by NominalAccount.AccountID,
		/// which must be set first.
		/// </summary>
		public void SaveNarratives()
		{
			int narID=0;
			for(int i = 0; i < thisNarrative.Count; i++)
				if(((cNote)thisNarrative[i]).IsNew)
				{
                    narID = QueryLibContact.SaveAccountNote(ConnectionBroker, nominalAccount.AccountID, ((cNote)thisNarrative[i]).Title, ((cNote)thisNarrative[i]).Narrative);
					((cNote)thisNarrative[i]).IsNew = false;
				}
		}
		/// <summary>
		/// Same as SaveNarratives, but each note goes through the caller's connection and
		/// transaction.
		/// </summary>
		public void SaveNarratives(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			int narID=0;
			for(int i = 0; i < thisNarrative.Count; i++)
				if(((cNote)thisNarrative[i]).IsNew)
				{
                    narID = QueryLibContact.SaveAccountNote(oleConnection, oleTransaction, ConnectionBroker, nominalAccount.AccountID, ((cNote)thisNarrative[i]).Title, ((cNote)thisNarrative[i]).Narrative);
					((cNote)thisNarrative[i]).IsNew = false;
				}
		}
		/// <summary>
		/// The newer-version check runs before LastChange is restamped, the stamped value is sent
		/// with the row, and notes are written only after the row. Any error is queued and
		/// rethrown, which skips AfterSave, the IsNew reset and the note writes. The query's return
		/// value replaces ContactID.
		/// </summary>
		public 
			int Save(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			try
			{
				CheckForNewer();

				LastChange = DateTime.Now;
                nContactID = QueryLibContact.SaveBankAccount(oleConnection, oleTransaction, connectString, IsNew, nContactID, nominalAccount.AccountID, sSortCode, sAccNo, nAccountType, dCurBal, dRecBal, sRollNo, oldnominalAccount.AccountID, transactionsPosted, LastChange);
            }
			catch(Exception save)
			{
				save.Source = DateTime.Now.ToShortDateString() +" "+ DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Contact.cBankAccount.Save()";
				exQueue.Add(save);
				throw save;
			}

			if(afterSave!=null)
				afterSave(this);
			
			IsNew=false;
			SaveNarratives(oleConnection, oleTransaction);

            return nContactID;
		}


		/// <summary>
		/// Same steps on the connection string alone, but errors are only queued: AfterSave still
		/// fires, IsNew is cleared and new notes are written even when the row save failed, so
		/// callers should check Message.
		/// </summary>
		public 
			int Save()
		{
			try
			{
				CheckForNewer();

				LastChange = DateTime.Now;
                nContactID = QueryLibContact.SaveBankAccount(connectString, IsNew, nContactID, nominalAccount.AccountID, sSortCode, sAccNo, nAccountType, dCurBal, dRecBal, sRollNo, oldnominalAccount.AccountID, transactionsPosted, LastChange);
            }
            catch (Exception save)
            {
                save.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Contact.cBankAccount.Save()";
                exQueue.Add(save);
            }

			if(afterSave!=null)
				afterSave(this);
			
			IsNew=false;
			SaveNarratives();

            return nContactID;
		}

        /// <summary>
        /// Sends contact, nominal ID, sort code and account number with a fresh LastChange to
        /// restore a deleted record. Errors, AfterSave, IsNew and notes are then handled as in the
        /// connection-string Save.
        /// </summary>
        public
            int Undelete()
        {
            try
            {
                CheckForNewer();

                LastChange = DateTime.Now;
                nContactID = QueryLibContact.UndeleteBankAccount(connectString, nContactID, nominalAccount.AccountID, sSortCode, sAccNo, LastChange);
            }
            catch (Exception save)
            {
                save.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Contact.cBankAccount.Undelete()";
                exQueue.Add(save);
            }

            if (afterSave != null)
                afterSave(this);

            IsNew = false;
            SaveNarratives();

            return nContactID;
        }

        /// <summary>
        /// Any failure, including a newer stored version found by CheckForNewer, is queued and
        /// reported as false.
        /// </summary>
        public bool WasPreviouslyDeleted()
        {
            bool result = false;

            try
            {
                CheckForNewer();

                result = QueryLibContact.HasBankAcBeenPreviouslyDeleted(connectString, nContactID, nominalAccount.AccountID, sSortCode, sAccNo);
            }
            catch (Exception save)
            {
                save.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Contact.cBankAccount.Undelete()";
                exQueue.Add(save);
            }

            return result;
        }

		/// <summary>
		/// Uses the connection and transaction held on the object, which stay null unless a
		/// constructor or an earlier Refresh set them.
		/// </summary>
		public
			int Refresh()
		{
			return Refresh(OleConnection,OleTransaction);		
		}

		/// <summary>
		/// Looks the row up by NominalAccount.AccountID, which must be set first, and keeps the
		/// given connection and transaction for later calls. When no row is found, the fields and
		/// IsNew keep their values.
		/// </summary>
		public
			int Refresh(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			OleDbDataReader objReader = null;

			OleConnection = oleConnection;
			OleTransaction = oleTransaction;

			try
			{
				objReader = QueryLibContact.SelectBankAccount(connectString, oleConnection, oleTransaction, nominalAccount.AccountID);

                if ((objReader != null) && objReader.Read())
				{
					nContactID = int.Parse(objReader[Resource.ContactID].ToString());
					nominalAccount.AccountID = int.Parse(objReader[Resource.NominalID].ToString());
					nominalAccount.AnalysisCode = objReader[Resource.NominalCode].ToString();
					oldnominalAccount.AccountID = int.Parse(objReader[Resource.NominalID].ToString());
					oldnominalAccount.AnalysisCode = objReader[Resource.NominalCode].ToString();
					sSortCode = objReader[Resource.SortCode].ToString();
					sAccNo = objReader[Resource.AccountNumber].ToString();
					nAccountType = int.Parse(objReader[Resource.AccountType].ToString());
					dCurBal = double.Parse(objReader[Resource.CurrentBalance].ToString());
					dRecBal = double.Parse(objReader[Resource.ReconciledBalance].ToString());
					sRollNo = objReader[Resource.RollNo].ToString();
					transactionsPosted = bool.Parse(objReader[Resource.TransactionsPosted].ToString());
					// An empty LastChange column keeps the previous value, the 1900 placeholder on
					// a fresh object.
					if(objReader[Resource.LastChange].ToString()!="")
						dtLastChange = DateTime.Parse(objReader[Resource.LastChange].ToString());

					IsNew = false;
				}

				// The reader is closed before the nominal accounts run their own queries on the
				// same connection; the catch block closes it when a parse fails.
				if(objReader!=null && !objReader.IsClosed)
					objReader.Close();

				nominalAccount.Refresh(oleConnection, oleTransaction);
				oldnominalAccount.Refresh(oleConnection, oleTransaction);
			}
			catch(Exception refresh)
			{
				refresh.Source = DateTime.Now.ToShortDateString() +" "+ DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Contact.cBankAccount.Refresh()";
				exQueue.Add(refresh);

				if(objReader!=null && !objReader.IsClosed)
					objReader.Close();
			}

			return NominalAccount.AccountID;
		}
		/// <summary>
		/// BeforeDelete handlers may set CancelDelete. In that case 0 is returned without a query;
		/// otherwise the result of DeleteAccount is returned.
		/// </summary>
		public
			int Delete()
		{
			if(beforeDelete!=null)
				beforeDelete(this);

			if(CancelDelete==false)
				return QueryLibContact.DeleteAccount(ConnectionBroker, this);
			else
				return 0;
		}

		public virtual void AddMessage(Exception ex)
		{
			exQueue.Add(ex);
		}

		/// <summary>
		/// The sender is this object, so the test amounts to a non-zero nominal ID; only then are
		/// IsNew and HasChanged cleared.
		/// </summary>
		private void AfterSaveHandler(IObject me)
		{
			if(((cBankAccount)me).NominalAccount.AccountID==NominalAccount.AccountID && NominalAccount.AccountID!=0)
			{
				IsNew=false;
				hasChanged = false;
			}
		}
		/// <summary>
		/// Only stored records with Pessimistic set are checked. Throws when the copy read back has
		/// a LastChange later than this object's LastChange.
		/// </summary>
		public virtual void CheckForNewer()
		{
			if(!IsNew && Pessimistic)
			{
				// The check copy has only the connection string, so its Refresh runs with a null
				// connection and transaction, outside any transaction this object holds.
				cBankAccount	checkAcc = new cBankAccount(connectString);
				checkAcc.NominalAccount.AccountID = nominalAccount.AccountID;
				checkAcc.Refresh();

				if(checkAcc.LastChange.CompareTo(LastChange)>0)
					throw new Exception("A newer version of this bank account already exists in database");
			}
		}

		#region #- Implementation of IEditableObject
		/// <summary>
		/// Leaves HasChanged alone; BeginEdit has already set it.
		/// </summary>
		public void EndEdit()
		{
			IsEditing = false;
		}

		/// <summary>
		/// MemberwiseClone is shallow, so the snapshot shares the cNominalAccount object. Edits to
		/// that object's own fields are not undone; only a swap to another object is.
		/// </summary>
		public void CancelEdit()
		{
			if(!IsEditing)
				return;
			ContactID=oldAccount.ContactID;
			NominalAccount=oldAccount.nominalAccount;
			SortCode=oldAccount.sSortCode;
			AccountNumber=oldAccount.sAccNo;
			RollNumber=oldAccount.sRollNo;
			CurrentBalance=oldAccount.dCurBal;
			ReconciledBalance=oldAccount.dRecBal;
			IsEditing=false;
		}

		/// <summary>
		/// The snapshot is taken on the first call only, so repeated calls keep the values from
		/// before the edit.
		/// </summary>
		public void BeginEdit()
		{
			if(!IsEditing)
				oldAccount = (cBankAccount)this.MemberwiseClone();
			IsEditing=true;
			hasChanged = true;
		}
		#endregion
	}


	/// <summary>
	/// The lookups and indexers store the entry they return in currentInstance, which Instance
	/// exposes.
	/// </summary>
	public class cBankAccountList:cSMEBindingList
	{
		public
			cBankAccountList() : base (typeof(cBankAccount))
		{}
		cBankAccount currentInstance;
		/// <summary>
		/// Linear search by analysis code; the first match wins. When nothing matches, null is
		/// returned and the current instance stays as it was.
		/// </summary>
		public
			cBankAccount this[string NominalCode]
		{
			get
			{
				for(int i=0;i<Count;i++)
					if(this[i].NominalAccount.AnalysisCode==NominalCode)
					{
						currentInstance = this[i];
						return this[i];
					}

				return null;
			}
		}

		/// <summary>
		/// Connection string from the last fill. Update gives it to entries that have none, and
		/// Instance builds new entries with it.
		/// </summary>
		string connectString ="";

		/// <summary>
		/// Each Populate overload only chooses the query: by contact, by nominal ID, all accounts,
		/// or by contact and nominal ID together. A null adapter leaves the list untouched.
		/// </summary>
		public void Populate(string connectBroker, int nContactID)
		{
            OleDbDataAdapter objAdapter = QueryLibContact.SelectBankAccounts(connectBroker, nContactID);
            if (objAdapter != null)
                PopulateDetail(connectBroker, objAdapter);
		}

		public void Populate(string connectBroker,int nNominalID, bool nomID)
		{
            OleDbDataAdapter objAdapter = QueryLibContact.SelectBankAccounts(connectBroker, nNominalID, nomID);
            if (objAdapter != null)
                PopulateDetail(connectBroker, objAdapter);
		}

		public void Populate(string connectBroker)
		{
            OleDbDataAdapter objAdapter = QueryLibContact.SelectBankAccounts(connectBroker);
            if (objAdapter != null)
                PopulateDetail(connectBroker, objAdapter);
		}

		public void Populate(string connectBroker, int nContactID, int nNominalID)
		{
            OleDbDataAdapter objAdapter = QueryLibContact.SelectBankAccounts(connectBroker, nContactID, nNominalID);
            if (objAdapter != null)
                PopulateDetail(connectBroker, objAdapter);
		}

		/// <summary>
		/// The table is filled first and the list is cleared only after the fill succeeds. Each row
		/// gets its own cBankAccount, created after the previous one is added, so entries never
		/// share an instance. A bad value in a row is written to the console and replaced by a
		/// generic exception, and rows added before it stay in the list.
		/// </summary>
		void PopulateDetail(string connectBroker, OleDbDataAdapter objAdapter)
		{
			cBankAccount dx = new cBankAccount(connectBroker);
			dx.NewRecord = false;

			DataTable resultTable = new DataTable();
			connectString = connectBroker;

			if(objAdapter != null)
			{
				try
				{
					objAdapter.Fill(resultTable);

					Clear();

					foreach(DataRow row in resultTable.Rows)
					{
						dx.ContactID = int.Parse(row[Resource.ContactID].ToString());
						dx.NominalAccount.AccountID = int.Parse(row[Resource.NominalID].ToString());
						dx.NominalAccount.AnalysisCode = row[Resource.NominalCode].ToString();
                        dx.NominalAccount.Description = row[Resource.NominalDesc].ToString();
						dx.OldNominalAccount.AccountID = int.Parse(row[Resource.NominalID].ToString());
						dx.OldNominalAccount.AnalysisCode = row[Resource.NominalCode].ToString();
						dx.SortCode = row[Resource.SortCode].ToString();
						dx.AccountNumber = row[Resource.AccountNumber].ToString();
						dx.AccountType = int.Parse(row[Resource.AccountType].ToString());
						dx.CurrentBalance = double.Parse(row[Resource.CurrentBalance].ToString());
						dx.ReconciledBalance = double.Parse(row[Resource.ReconciledBalance].ToString());
						dx.RollNumber = row[Resource.RollNo].ToString();
						dx.TransactionsPosted = bool.Parse(row[Resource.TransactionsPosted].ToString());
						if(row[Resource.LastChange].ToString()!="")
							dx.LastChange = DateTime.Parse(row[Resource.LastChange].ToString());
						else
							dx.LastChange = DateTime.Parse("01 January 1801");

						Add(dx);
						dx = new cBankAccount(connectBroker);
						dx.IsNew = false;
					}
				}
				catch(Exception saveErr)
				{
					Console.WriteLine("Error: "+saveErr.Message);
					throw new Exception("An unknown database error occurred in cBankAccountList.PopulateDetail()");
				}
			}
		}
		/// <summary>
		/// Saves only entries with HasChanged set, using the connection-string Save, so failures
		/// are queued on each entry rather than thrown.
		/// </summary>
		public
			override void Update()
		{
			for(int i = 0; i<Count; i+=1)
				if(this[i].HasChanged)
				{
					if(this[i].ConnectionBroker=="")
						this[i].ConnectionBroker=connectString;
					this[i].Save();
				}
		}


		/// <summary>
		/// Hides the base indexer to return cBankAccount, and records the entry read or written as
		/// the current instance.
		/// </summary>
		public new cBankAccount this[int index]
		{
			get
			{
				currentInstance = (cBankAccount)base[index];
				return (cBankAccount)base[index];
			}
			set
			{
				base[index] = value;
				currentInstance = (cBankAccount)base[index];
			}
		}

		/// <summary>
		/// Same search as the string indexer, but by nominal account ID.
		/// </summary>
		public cBankAccount Items(int NominalID)
		{
			for(int i = 0; i<Count;i+=1)
				if(this[i].NominalAccount.AccountID == NominalID)
				{
					currentInstance = this[i];
					return this[i];
				}

			return null;
		}

		/// <summary>
		/// When nothing has been selected, creates a cBankAccount with the list's connection string
		/// and keeps it as current without adding it to the list.
		/// </summary>
		public cBankAccount Instance
		{
			get
			{
				if(currentInstance==null)
					currentInstance = new cBankAccount(connectString);
				return currentInstance;
			}
			set
			{
				currentInstance = value;
			}
		}
	}
}
