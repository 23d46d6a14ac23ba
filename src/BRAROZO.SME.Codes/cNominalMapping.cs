/*
 * Represents one mapping between a TAF code and a nominal account, with its own exception queue
 * and save and delete calls into QueryLibCodes. Save decides the new flag, passes every field to
 * the query and records any failure in the queue instead of throwing, then raises AfterSave.
 * Delete raises BeforeDelete and then deletes by MappingID.
 */
using System;
using System.Data.OleDb;
using System.ComponentModel;
using BRAROZO.SME;
using BRAROZO.SME.Codes.Resource;


namespace BRAROZO.SME.Codes
{
	/// <summary>
	/// Summary description for NominalMapping.
	/// </summary>
	/// 
	
	[TypedCollection(typeof(cNominalAccount))] 
	public class cNominalMapping : IEditableObject
	{
		public virtual event AfterCodeSaveEvent AfterSave;
		public virtual event BeforeCodeDeleteEvent BeforeDelete;

		private ExceptionQueue exQueue = new ExceptionQueue();
		bool bCancelDelete;
		bool newCode = false;

		string connectString = "";
		int mappingID = 0;
		string tafCode = "";
		string bkNominalCode = "";
		int bkNominalID = 0;
		string bkNominalCodeDesc = "";

		public cNominalMapping()
		{
			// Every instance echoes each exception added to its own queue to the console through
			// MessageEnqueued.
			MessageQueue.NewException += new ExceptionEnqueued(this.MessageEnqueued); 
		}

		public cNominalMapping(string connectBroker)
		{
			connectString = connectBroker;
			// An object built with a connection string starts as new; the list clears this flag
			// for rows read from the database.
			newCode = true;
			MessageQueue.NewException += new ExceptionEnqueued(this.MessageEnqueued); 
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


		public string Message {
			// Returns the message of the most recently queued exception, or an empty string when
			// the queue is empty.
			get { if(exQueue.Length > 0) { return((Exception)exQueue[exQueue.Length-1]).Message;} else { return "";}}
		}


		public ExceptionQueue MessageQueue {
			get { return(exQueue);}
		}

		private void MessageEnqueued(Exception ex)
		{
			Console.WriteLine(ex.Message);
		}


		public void AddMessage(Exception ex) {
			exQueue.Add(ex); 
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
		[TypedCollection(typeof(cNominalMapping))] 
		public int MappingID
		{
			get
			{
				return mappingID;
			}

			set
			{
				mappingID = value;
			}
		}

		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cNominalMapping))] 
		public string TAFCode
		{
			get
			{
				return tafCode;
			}

			set
			{
				tafCode = value;
			}
		}

		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cNominalMapping))] 
		public string BKNominalCode
		{
			get
			{
				return bkNominalCode;
			}

			set
			{
				bkNominalCode = value;
			}
		}

		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cNominalMapping))] 
		public int BKNominalID
		{
			get
			{
				return bkNominalID;
			}

			set
			{
				bkNominalID = value;
			}
		}

		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cNominalMapping))] 
		public string BKNominalCodeDesc
		{
			get
			{
				return bkNominalCodeDesc;
			}

			set
			{
				bkNominalCodeDesc = value;
			}
		}
		
		
		public virtual void Save()
		{
			try
			{
				// A mapping with a zero nominal ID is always sent with the new flag set, whatever
				// NewCode held before.
				if (bkNominalID == 0)
					newCode = true;
				QueryLibCodes.SaveNominalMapping(connectString, newCode, mappingID, tafCode, bkNominalCode, bkNominalID,bkNominalCodeDesc);
				// This runs only when the query did not throw, so a failed save keeps its new flag
				// for the next attempt.
				newCode = false;
			}
			catch( Exception exc )
			{
				exc.Source = DateTime.Now.ToShortDateString()+" "+DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cNominalAccount.Save()";
				this.AddMessage(exc );
			}

			// AfterSave is raised whether or not the save threw; handlers can check Message to
			// tell the two cases apart.
			if(AfterSave !=null)
				AfterSave((IEditableObject)this);
		}


		
		public virtual int Delete()
		{
			if(BeforeDelete !=null)
				BeforeDelete((IEditableObject)this);

			// Returns the value DeleteNominalMapping gives for this MappingID.
			return  QueryLibCodes.DeleteNominalMapping(ConnectionBroker, mappingID);
		}

		// AfterSave and BeforeDelete hand the mapping on as an IEditableObject; it keeps no edit state.
		public void EndEdit() {}
		public void CancelEdit() {}
		public void BeginEdit() {}
		
	}
}
