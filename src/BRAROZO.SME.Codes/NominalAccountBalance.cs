/*
 * Loads one nominal account's balance, or the balance for a group, subgroup and nominal set, from
 * the database as soon as it is constructed. Each constructor but the first stores its selection
 * criteria and then calls Populate. Populate picks one QueryLibCodes.SelectNominalAccountBalance
 * overload from PeriodID, PeriodYearID, EndDate and AccountID, and copies the returned row into
 * the inherited account fields and the two balances. Each constructor subscribes to its own
 * exception queue, so errors added through AddMessage are echoed to the console. BeginEdit,
 * CancelEdit and EndEdit form an edit cycle around a snapshot, and Save clears the change flags
 * and raises AfterSave.
 */
using System;
using System.ComponentModel;
using System.Data.OleDb;
using System.Runtime.CompilerServices;

namespace BRAROZO.SME.Codes
{
	//*** INHERITS NOMINAL ACCOUNT ***
	[TypedCollectionAttribute(typeof(cNominalAccountBalance))]
	public class cNominalAccountBalance : cNominalAccount
	{
		//*** PRIVATE MEMBERS ***
		private ExceptionQueue			exQueue			= new ExceptionQueue();
		/// <summary>
		/// Every query takes this value, so constructors assign it before they call Populate.
		/// </summary>
		private string					connectString	= "";
		private double					nomBalance		= 0.0d;
		private double					reconciledBalance = 0.0d;
		private bool					bUseDraftLedger = false;
		/// <summary>
		/// Populate sets this to true once it reads any row. It stays false when the query returns
		/// nothing or a null reader, so callers can tell a zero balance from no data.
		/// </summary>
		private bool					bRecordsFound	= false;
		/// <summary>
		/// -1 means no period year. Populate takes its year branches for any other value, including
		/// 0.
		/// </summary>
		private int						m_nPeriodYearID = -1;
		/// <summary>
		/// Only values above 0 select Populate's period branch, so 0 and -1 both count as no
		/// period.
		/// </summary>
		private int						m_nPeriodID		= -1;
		private bool					m_bIncBalFwd	= false;
		/// <summary>
		/// Defaults to true, so constructors that don't take this flag pass true to the queries.
		/// </summary>
		private bool					m_bIncYearEndJnls = true;
		/// <summary>
		/// MaxValue means no end date. Any other value sends Populate to the end-date query, as
		/// long as both period fields are left unset.
		/// </summary>
		private DateTime				m_EndDate		= DateTime.MaxValue;

		//*** TEMP OLD OBJECT ***
		private cNominalAccountBalance oldCode			= null;

		//*** EVENTS ***
		private AfterCodeSaveEvent			m_afterSave;
		private BeforeCodeDeleteEvent		m_beforeDelete;

		//*** CONSTRUCTORS ***
		public cNominalAccountBalance (string connectBroker )
		{
			// Unlike the other constructors, this one doesn't call Populate, so the balances stay
			// 0 and RecordsFound stays false.
			connectString	= connectBroker;
			// The field initializer creates exQueue before this body runs, so MessageQueue is not
			// null here.
			MessageQueue.NewException	+= new SME.ExceptionEnqueued(MessageEnqueued);
			CurrentMode		= EditingMode.Display;
		}

		/// <summary>
		/// Populate reads AccountID and connectString to choose and run its query, so both must be
		/// set before it is called.
		/// </summary>
		public cNominalAccountBalance (string connectBroker, int nomID)
		{
			AccountID		= nomID;
			connectString	= connectBroker;

			MessageQueue.NewException	+= new SME.ExceptionEnqueued(MessageEnqueued);
			
			Populate();
			CurrentMode		= EditingMode.Display;
		}

		/// <summary>
		/// The account comes first here, while the (connectBroker, nPeriodYearID, NomID,
		/// bUseDraftLedger) overload puts the period year first. Swapping the two ints sets
		/// AccountID to the year.
		/// </summary>
		public cNominalAccountBalance (string connectBroker, int nomID, int PeriodYearID)
		{
			AccountID			= nomID;
			this.PeriodYearID	= PeriodYearID;
			connectString		= connectBroker;

			MessageQueue.NewException	+= new SME.ExceptionEnqueued(MessageEnqueued);
			
			Populate();
			CurrentMode		= EditingMode.Display;
		}

		/// <summary>
		/// Both period fields stay at -1, so Populate reaches its end-date branch. For example,
		/// nomID 120 with any EndDate other than MaxValue runs the query by AccountID and EndDate.
		/// </summary>
		public cNominalAccountBalance (string connectBroker, int nomID, DateTime EndDate)
		{
			AccountID			= nomID;
			this.EndDate		= EndDate;
			connectString		= connectBroker;

			MessageQueue.NewException	+= new SME.ExceptionEnqueued(MessageEnqueued);
			
			Populate();
			CurrentMode		= EditingMode.Display;
		}
		
		/// <summary>
		/// No AccountID is set here, so Populate uses the group, subgroup and set query only if the
		/// inherited AccountID is 0.
		/// </summary>
		public cNominalAccountBalance (string connectBroker, string group, string subGroup, int nomSet)
		{
			Group			= group;
			SubGroup		= subGroup;
			NominalSet		= nomSet;
			connectString	= connectBroker;

			MessageQueue.NewException	+= new SME.ExceptionEnqueued(MessageEnqueued);
			
			Populate();
			CurrentMode		= EditingMode.Display;
		}

		public cNominalAccountBalance (string connectBroker, int nomID, bool bUseDraftLedger)
		{
			AccountID			= nomID;
			UseDraftLedger		= bUseDraftLedger;
			connectString		= connectBroker;

			MessageQueue.NewException	+= new SME.ExceptionEnqueued(MessageEnqueued);
			
			Populate();
			CurrentMode		= EditingMode.Display;
		}

		public cNominalAccountBalance (string connectBroker, string group, string subGroup, int nomSet, bool bUseDraftLedger)
		{
			Group				= group;
			SubGroup			= subGroup;
			NominalSet			= nomSet;
			UseDraftLedger		= bUseDraftLedger;
			connectString		= connectBroker;

			MessageQueue.NewException	+= new SME.ExceptionEnqueued(MessageEnqueued);
			
			Populate();
			CurrentMode		= EditingMode.Display;
		}
		
		/// <summary>
		/// A PeriodID above 0 takes Populate's period branch. For example, year 4 and period 2 with
		/// AccountID 0 run the group query with both IDs and the draft, brought-forward and
		/// year-end flags.
		/// </summary>
		public cNominalAccountBalance (string connectBroker, string group, string subGroup, int nomSet, int nPeriodYearID, int nPeriodID, bool bUseDraftLedger)
		{
			Group				= group;
			SubGroup			= subGroup;
			NominalSet			= nomSet;
			UseDraftLedger		= bUseDraftLedger;
			PeriodYearID		= nPeriodYearID;
			PeriodID			= nPeriodID;
			connectString		= connectBroker;

			MessageQueue.NewException	+= new SME.ExceptionEnqueued(MessageEnqueued);
			
			Populate();
			CurrentMode		= EditingMode.Display;
		}
		
		public cNominalAccountBalance (string connectBroker, string group, string subGroup, int nomSet, int nPeriodYearID, bool bUseDraftLedger)
		{
			Group				= group;
			SubGroup			= subGroup;
			NominalSet			= nomSet;
			UseDraftLedger		= bUseDraftLedger;
			PeriodYearID		= nPeriodYearID;
			connectString		= connectBroker;

			MessageQueue.NewException	+= new SME.ExceptionEnqueued(MessageEnqueued);
			
			Populate();
			CurrentMode		= EditingMode.Display;
		}

		public cNominalAccountBalance (string connectBroker, string group, string subGroup, int nomSet, int nPeriodYearID, bool bUseDraftLedger, bool IncBalFwd)
		{
			Group				= group;
			SubGroup			= subGroup;
			NominalSet			= nomSet;
			UseDraftLedger		= bUseDraftLedger;
			PeriodYearID		= nPeriodYearID;
			this.IncBalFwd		= IncBalFwd;
			connectString		= connectBroker;

			MessageQueue.NewException	+= new SME.ExceptionEnqueued(MessageEnqueued);
			
			Populate();
			CurrentMode		= EditingMode.Display;
		}

		public cNominalAccountBalance (string connectBroker, string group, string subGroup, int nomSet, int nPeriodYearID, int nPeriodID, bool bUseDraftLedger, bool IncBalFwd)
		{
			Group				= group;
			SubGroup			= subGroup;
			NominalSet			= nomSet;
			UseDraftLedger		= bUseDraftLedger;
			PeriodYearID		= nPeriodYearID;
			PeriodID			= nPeriodID;
			this.IncBalFwd		= IncBalFwd;
			connectString		= connectBroker;

			MessageQueue.NewException	+= new SME.ExceptionEnqueued(MessageEnqueued);
			
			Populate();
			CurrentMode		= EditingMode.Display;
		}

		public cNominalAccountBalance (string connectBroker, string group, string subGroup, int nomSet, int nPeriodYearID, int nPeriodID, bool bUseDraftLedger, bool IncBalFwd, bool IncYearEndJnls)
		{
			Group				= group;
			SubGroup			= subGroup;
			NominalSet			= nomSet;
			UseDraftLedger		= bUseDraftLedger;
			PeriodYearID		= nPeriodYearID;
			PeriodID			= nPeriodID;
			this.IncBalFwd		= IncBalFwd;
			this.IncYearEndJnls = IncYearEndJnls;
			connectString		= connectBroker;

			MessageQueue.NewException	+= new SME.ExceptionEnqueued(MessageEnqueued);
			
			Populate();
			CurrentMode		= EditingMode.Display;
		}

		public cNominalAccountBalance (string connectBroker, string group, string subGroup, int nomSet, int nPeriodYearID, bool bUseDraftLedger, bool IncBalFwd, bool IncYearEndJnls)
		{
			Group				= group;
			SubGroup			= subGroup;
			NominalSet			= nomSet;
			UseDraftLedger		= bUseDraftLedger;
			PeriodYearID		= nPeriodYearID;
			this.IncBalFwd		= IncBalFwd;
			this.IncYearEndJnls = IncYearEndJnls;
			connectString		= connectBroker;

			MessageQueue.NewException	+= new SME.ExceptionEnqueued(MessageEnqueued);

			Populate();
			CurrentMode		= EditingMode.Display;
		}
		
		/// <summary>
		/// NominalSet is forced to 0, and the period year comes before the account ID in the
		/// argument list.
		/// </summary>
		public cNominalAccountBalance (string connectBroker, int nPeriodYearID, int NomID, bool bUseDraftLedger)
		{
			NominalSet			= 0;
			UseDraftLedger		= bUseDraftLedger;
			PeriodYearID		= nPeriodYearID;
			AccountID			= NomID;
			connectString		= connectBroker;

			MessageQueue.NewException	+= new SME.ExceptionEnqueued(MessageEnqueued);

			Populate();
			CurrentMode		= EditingMode.Display;
		}

		public cNominalAccountBalance (string connectBroker, int nPeriodYearID, int NomID, bool bUseDraftLedger, bool IncYearEndJnls)
		{
			NominalSet			= 0;
			UseDraftLedger		= bUseDraftLedger;
			PeriodYearID		= nPeriodYearID;
			this.IncYearEndJnls = IncYearEndJnls;
			AccountID			= NomID;
			connectString		= connectBroker;

			MessageQueue.NewException	+= new SME.ExceptionEnqueued(MessageEnqueued);

			Populate();
			CurrentMode		= EditingMode.Display;
		}

		/// <summary>
		/// IncBalFwd isn't taken here, and the account-level period query that Populate runs
		/// doesn't receive it.
		/// </summary>
		public cNominalAccountBalance (string connectBroker, int nPeriodYearID, int nPeriodID, int NomID, bool bUseDraftLedger, bool IncYearEndJnls)
		{
			NominalSet			= 0;
			UseDraftLedger		= bUseDraftLedger;
			PeriodID			= nPeriodID;
			PeriodYearID		= nPeriodYearID;
			this.IncYearEndJnls = IncYearEndJnls;
			AccountID			= NomID;
			connectString		= connectBroker;

			MessageQueue.NewException	+= new SME.ExceptionEnqueued(MessageEnqueued);
			
			Populate();
			CurrentMode		= EditingMode.Display;
		}

		//**** Events ***
		public virtual event AfterCodeSaveEvent AfterSave
		{
			// Synchronized locks on this instance while the delegate is recombined, so concurrent
			// add and remove calls are serialized.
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

		public string ConnectionBroker
		{
			get { return connectString; }
			set	  { connectString = value; }
		}
		
		[TypedCollectionAttribute(typeof(cNominalAccountBalance)), DisplayPropertyCollection(true)]
		public double NomBalance 
		{
			get { return nomBalance; }
			set	  { nomBalance = value; }
		}
		
		[DisplayPropertyCollection(true), TypedCollectionAttribute(typeof(cNominalAccountBalance))]
		public double ReconciledBalance 
		{
			get { return reconciledBalance; }
			set	  { reconciledBalance = value; }
		}

		public bool UseDraftLedger
		{
			get { return bUseDraftLedger; }
			set { bUseDraftLedger = value; }
		}

		public bool RecordsFound
		{
			get { return bRecordsFound; }
			set { bRecordsFound = value; }
		}

		public int PeriodYearID
		{
			get { return m_nPeriodYearID; }
			set { m_nPeriodYearID = value; }
		}

		public int PeriodID
		{
			get { return m_nPeriodID; }
			set { m_nPeriodID = value; }
		}

		public bool IncBalFwd
		{
			get { return m_bIncBalFwd; }
			set { m_bIncBalFwd = value; }
		}

		public bool IncYearEndJnls
		{
			get { return m_bIncYearEndJnls; }
			set { m_bIncYearEndJnls = value; }
		}

		public DateTime EndDate
		{
			get { return m_EndDate; }
			set { m_EndDate = value; }
		}

		//*** CLASS METHODS ***
		public override void EndEdit()
		{
			// Leaves HasChanged set to true; only Save clears it.
			IsEditing		= false;
			HasChanged		= true;
		}

		public override void CancelEdit()
		{
			// oldCode is only assigned by BeginEdit, so calling CancelEdit first throws
			// NullReferenceException. Only NomBalance is restored from the snapshot.
			NomBalance			= oldCode.NomBalance;

			IsEditing		= false;
		}

		public override void BeginEdit()
		{
			// MemberwiseClone makes a shallow copy of the current field values for CancelEdit to
			// restore from.
			oldCode			= (cNominalAccountBalance)this.MemberwiseClone();
			IsEditing		= true;
			HasChanged		= true;
		}

		public override int Save()
		{
			try
			{
			}

			catch(Exception ex)
			{
				// Stamps Source with the current date, time and a method label, then queues the
				// exception. The error is reported through Message instead of being thrown.
				ex.Source = DateTime.Now.ToShortDateString() + " "+ DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cNominalAccount.Save()";
				AddMessage(ex);
			}

			// These flags are cleared and AfterSave fires whether or not an exception was caught.
			IsNew			= false;
			HasChanged		= false;
			
			//*** EVENTS ***
			if(m_afterSave != null)
				m_afterSave(this);
			
			return AccountID;
		}

		/// <summary>
		/// Runs one balance query and copies its result into this object. When no rows come back,
		/// every field keeps its prior value.
		/// </summary>
		private void Populate()
		{
			// go off to the database and grab the Balance
			OleDbDataReader reader;
			// PeriodID is checked before PeriodYearID, and EndDate only when both are unset. For
			// example, PeriodID 0 with PeriodYearID 3 falls to the year branch. In every branch
			// except the end-date one, AccountID 0 selects the group, subgroup and set query.
			if(PeriodID > 0)
			{
				if(AccountID == 0)
					reader = QueryLibCodes.SelectNominalAccountBalance(connectString, Group, SubGroup, NominalSet, PeriodYearID, PeriodID, UseDraftLedger, IncBalFwd, IncYearEndJnls);
				else
					reader = QueryLibCodes.SelectNominalAccountBalance(connectString, AccountID, PeriodYearID, PeriodID, UseDraftLedger, IncYearEndJnls);
			}else if(PeriodYearID != -1)
			{
				if(AccountID == 0)
					reader = QueryLibCodes.SelectNominalAccountBalance(connectString, Group, SubGroup, NominalSet, PeriodYearID, UseDraftLedger, IncBalFwd, IncYearEndJnls);
				else
					reader = QueryLibCodes.SelectNominalAccountBalance(connectString, AccountID, PeriodYearID, UseDraftLedger, IncYearEndJnls);
			}else
			{
				// The end-date query takes only AccountID, so Group, SubGroup and NominalSet play
				// no part once EndDate is set.
				if(EndDate == DateTime.MaxValue)
				{
					if(AccountID == 0)
						reader = QueryLibCodes.SelectNominalAccountBalance(connectString, Group, SubGroup, NominalSet, UseDraftLedger);
					else
						reader = QueryLibCodes.SelectNominalAccountBalance(connectString, AccountID, UseDraftLedger);
				}else
					reader = QueryLibCodes.SelectNominalAccountBalance(connectString, AccountID, EndDate);
			}

			// A null reader is handled like an empty result: no field changes and RecordsFound
			// stays false.
			if(reader != null)
			{
				// Each row overwrites the same fields, so when there are several rows the last one
				// wins.
				while(reader.Read())
				{
					// Values go through ToString and then Parse. A database null becomes an empty
					// string, which int.Parse and double.Parse reject with FormatException.
					AccountID				= int.Parse(reader[Resource.Nominal.NominalID].ToString());
					AnalysisCode			= reader[Resource.Nominal.AnalysisCode1].ToString();
					Description				= reader[Resource.Nominal.Description].ToString();
					Group					= reader[Resource.Nominal.Group].ToString();
					SubGroup				= reader[Resource.Nominal.SubGroup].ToString();
					InternalNo				= int.Parse(reader[Resource.Nominal.InternalCode].ToString());
					NominalSet				= int.Parse(reader[Resource.Nominal.NominalSet].ToString());
					VATCode					= int.Parse(reader[Resource.Nominal.VATCode].ToString());
					ControlAccount			= int.Parse(reader[Resource.Nominal.ControlAccount].ToString());
					Assigned				= Convert.ToBoolean(reader[Resource.Nominal.Assigned]);
					NewCode					= false;
					NomBalance				= double.Parse(reader[Resource.Nominal.Balance].ToString());
					// Assigned to the field directly while NomBalance goes through its property;
					// both only store the value.
					reconciledBalance		= double.Parse(reader[Resource.Nominal.ReconciledBalance].ToString());
					bRecordsFound			= true;
				}
			}

			// close the reader
			if(reader != null && !reader.IsClosed)
				reader.Close();			
		}
	}
}
