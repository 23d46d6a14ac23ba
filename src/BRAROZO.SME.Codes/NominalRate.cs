/*
 * Holds a nominal account's rate and rate description, and moves them to and from the database
 * through QueryLibCodes. cNominalRate reloads itself by AccountID in Refresh and writes through
 * Save, passing its newCode flag. It uses the same snapshot edit cycle and exception queue as the
 * balance class. cNominalRateList fills itself from a group and subgroup query with one fresh
 * cNominalRate per row, pushes its editing mode to every item, and in Update saves only items
 * whose HasChanged is true.
 */
using System;
using System.Data.OleDb;
using System.ComponentModel;
using System.Runtime.CompilerServices;

namespace BRAROZO.SME.Codes
{
	/// <summary>
	/// This class represents a Nominal Account rate.
	/// </summary>
	//*** INHERITS NOMINAL ACCOUNT ***
	[TypedCollectionAttribute(typeof(cNominalRate))]
	public class cNominalRate: cNominalAccount
	{
		//*** PRIVATE MEMBERS ***
		private bool					bCancelDelete		= false;
		private ExceptionQueue			exQueue				= new ExceptionQueue();
		private string					rateDescription		= "";
		/// <summary>
		/// The constructor sets this to true. Refresh and list population clear it, and Save passes
		/// it to the save query and clears it after a successful call.
		/// </summary>
		private bool					newCode				= false;
		private string 					connectString		= "";
		private float					nomRate				= 0;

		//*** TEMP OLD OBJECT ***
		private cNominalRate			oldCode				= null;

		//*** EVENTS ***
		private AfterCodeSaveEvent			m_afterSave;
		private BeforeCodeDeleteEvent		m_beforeDelete;

		//*** CONSTRUCTORS ***
		public cNominalRate (string connectBroker )
		{
			connectString	= connectBroker;
			newCode			= true;

			// The field initializer creates exQueue first, so this subscription never runs against
			// a null queue.
			MessageQueue.NewException	+= new SME.ExceptionEnqueued(MessageEnqueued);
			CurrentMode		= EditingMode.Display;
		}

		//**** Events ***
		public virtual event AfterCodeSaveEvent AfterSave
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				m_afterSave = (AfterCodeSaveEvent)Delegate.Combine(m_afterSave, value);
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				m_afterSave =(AfterCodeSaveEvent) Delegate.Remove(m_afterSave, value);
			}
		}

		public virtual event BeforeCodeDeleteEvent BeforeDelete
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				m_beforeDelete = (BeforeCodeDeleteEvent)Delegate.Combine(m_beforeDelete, value);
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				m_beforeDelete = (BeforeCodeDeleteEvent)Delegate.Remove(m_beforeDelete, value);
			}
		}


		//*** PUBLIC PROPERTIES ***
		public bool CancelDelete
		{
			get	{ return bCancelDelete; }
			set	{ bCancelDelete = value; }
		}

		public string Message
		{
			get 
			{
				// Returns the message of the most recently queued exception, or an empty string
				// when the queue is empty.
				if(exQueue.Length > 0)
					return exQueue[exQueue.Length-1].Message;
				else
					return "";
			
			}
		}
		
		public ExceptionQueue MessageQueue
		{
			get{ return exQueue; }
		}

		// this function is called whenever a message is added to the message queue
		private void MessageEnqueued(Exception ex)
		{
			System.Console.WriteLine(ex.Message);
		}

		public void AddMessage(Exception ex)
		{
			exQueue.Add(ex);
		}

		public bool NewCode
		{
			get{ return newCode; }
			set{ newCode = value; }
		}

		public string ConnectionBroker
		{
			get { return connectString; }
			set	{ connectString = value; }
		}
		
		[TypedCollectionAttribute(typeof(cNominalRate)), DisplayPropertyCollection(true)]
		public float NomRate 
		{
			get { return nomRate; }
			set	{ nomRate = value; }
		}
		
		[TypedCollectionAttribute(typeof(cNominalRate)), DisplayPropertyCollection(true)]
		public string RateDescription
		{
			get { return rateDescription; }
			set	{ rateDescription = value; }
		}


		//*** CLASS METHODS ***
		public override void EndEdit()
		{
			IsEditing		= false;
			HasChanged		= true;
		}

		public override void CancelEdit()
		{
			// oldCode is null until BeginEdit runs, so calling CancelEdit first throws. Only
			// NomRate is restored.
			NomRate			= oldCode.NomRate;

			IsEditing		= false;
		}

		public override void BeginEdit()
		{
			// Shallow copy of the current fields, kept for CancelEdit.
			oldCode			= (cNominalRate)this.MemberwiseClone();
			IsEditing		= true;
			HasChanged		= true;
		}

		public virtual int Save()
		{
			try
			{
				// newCode is cleared only when this call returns without throwing, so after a
				// failed first save the next Save still passes true.
				QueryLibCodes.SaveNominalRates(connectString, newCode, AccountID, nomRate, rateDescription);
				newCode		= false;
			}

			catch(Exception ex)
			{
				ex.Source = DateTime.Now.ToShortDateString() + " "+ DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cNominalAccount.Save()";
				AddMessage(ex);
			}

			// These flags are cleared and AfterSave fires even when the save threw and the error
			// was queued.
			IsNew			= false;
			HasChanged		= false;
			
			//*** EVENTS ***
			if(m_afterSave != null)
				m_afterSave(this);
			
			return AccountID;
		}

		/// <summary>
		/// Reloads this rate by AccountID. Each row overwrites the fields, so the last row wins,
		/// and the method returns -1 in every case.
		/// </summary>
		public override int Refresh()
		{
			// go off to the database and grab the rate
			OleDbDataReader reader = QueryLibCodes.SelectNominalRate(ConnectionBroker, AccountID);

			if(reader != null)
			{
				while(reader.Read())
				{
					AccountID				= int.Parse(reader[Resource.Nominal.NominalID].ToString());
					// A database null becomes an empty string here, which the Parse calls reject
					// with FormatException.
					NomRate					= float.Parse(reader[Resource.NominalRate.Rate].ToString());
					AnalysisCode			= reader[Resource.Nominal.AnalysisCode1].ToString();
					Description				= reader[Resource.Nominal.Description].ToString();
					RateDescription			= reader[Resource.NominalRate.RateDescription].ToString();
					Group					= reader[Resource.Nominal.Group].ToString();
					SubGroup				= reader[Resource.Nominal.SubGroup].ToString();
					InternalNo				= int.Parse(reader[Resource.Nominal.InternalCode].ToString());
					NominalSet				= int.Parse(reader[Resource.Nominal.NominalSet].ToString());
					VATCode					= int.Parse(reader[Resource.Nominal.VATCode].ToString());
					NewCode					= false;
				}
			}

			// close the reader
			if(reader != null && !reader.IsClosed)
				reader.Close();			
			
			return -1;
		}

		public int GetChargeForYearNominalID(cNominalAccount NomAcc)
		{
			OleDbDataReader reader;
			int nNominalID = -1;

			reader = QueryLibCodes.GetChargeForYearNominalAccount(ConnectionBroker, NomAcc);

			if(reader != null)
			{
				// Only the first row is read. With no row or a null reader, the result stays -1.
				if(reader.Read())
					nNominalID = int.Parse(reader["NominalID"].ToString());
			}

			if(reader != null && !reader.IsClosed)
				reader.Close();

			return nNominalID;
		}

		public virtual int Delete()
		{
			return -1;		
		}
	}
	

	
	//*** NOMINAL RATE LIST ***
	public class cNominalRateList : cSMEBindingList
	{
		private cNominalRate		currentInstance;
		private EditingMode			currentMode			= EditingMode.Display;
		private string				connectString		= "";
  
		public cNominalRateList() : base(typeof(cNominalRate))
		{}

		public cNominalRateList(EditingMode editMode) : base(typeof(cNominalRate))
		{
			// The list is empty at construction, so this only stores the mode. Items that Populate
			// adds later keep the Display mode their constructor set.
			CurrentMode		= editMode;
		}

		public EditingMode CurrentMode
		{
			get { return currentMode; }
			set 
			{
				currentMode = value;

				if(Count > 0)
				{
					// Each item is cast to cNominalAccount, so every item in the list must derive
					// from it.
					for(int x=0; x < Count; x++)
						((cNominalAccount)this[x]).CurrentMode = value;
				}

			}
		}

		public void Populate(string connectBroker, string sGroup, string sSubGroup)
		{
			// go off to the database and grab the rates
			OleDbDataReader reader = QueryLibCodes.SelectNominalRatesList(connectBroker, sGroup, sSubGroup);
			// One object is filled per row and replaced after Add, so each list entry is a
			// separate instance.
			cNominalRate newCode		= new cNominalRate(connectBroker);

			// Clearing before reading makes a repeat Populate replace the contents instead of
			// appending.
			Clear();

			if(reader != null)
			{
				while(reader.Read())
				{
					newCode.AccountID		= int.Parse(reader[Resource.Nominal.NominalID].ToString());
					newCode.NomRate			= float.Parse(reader[Resource.NominalRate.Rate].ToString());
					newCode.AnalysisCode	= reader[Resource.Nominal.AnalysisCode1].ToString();
					newCode.Description		= reader[Resource.Nominal.Description].ToString();
					newCode.RateDescription = reader[Resource.NominalRate.RateDescription].ToString();
					newCode.Group			= reader[Resource.Nominal.Group].ToString();
					newCode.SubGroup		= reader[Resource.Nominal.SubGroup].ToString();
					newCode.InternalNo		= int.Parse(reader[Resource.Nominal.InternalCode].ToString());
					newCode.NominalSet		= int.Parse(reader[Resource.Nominal.NominalSet].ToString());
					newCode.VATCode			= int.Parse(reader[Resource.Nominal.VATCode].ToString());
					// Clearing this flag makes a later Save pass false for rows that were read
					// from the database.
					newCode.NewCode			= false;
					
					// add the new code to the list
					Add(newCode);
					newCode					= new cNominalRate(connectBroker);
				}
			}

			// close the reader
			if(reader != null && !reader.IsClosed)
				reader.Close();	
		}

		public void Update(string connectBroker)
		{
			for(int x=0; x < Count; x++)
			{
				// Only items whose HasChanged is true are saved, as BeginEdit and EndEdit leave
				// them. Save queues query errors on the item, so one failed save doesn't stop the
				// loop.
				if(((cNominalRate)this[x]).HasChanged == true)
				{
					// An item with an empty connection string gets the caller's.
					if(((cNominalRate)this[x]).ConnectionBroker == "")
						((cNominalRate)this[x]).ConnectionBroker = connectBroker;

					((cNominalRate)this[x]).Save();
				}
			}
		}

		public cNominalRate Instance
		{
			get 
			{ 
				// The instance is created on first read using the list's connectString field.
				if(currentInstance == null)
					currentInstance		= new cNominalRate(connectString);

				return currentInstance;
			}
			set
			{   currentInstance = value;  }
		}
	}
}
