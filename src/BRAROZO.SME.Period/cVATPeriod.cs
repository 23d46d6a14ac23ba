/*
 * Represents one VAT period, holding its sequence number, a start date kept as text and an end
 * date, and ends a VAT period in the database through VATPeriodEnd. cVATPeriodList creates these
 * items, numbering them and filling the start date with either a date string or the words Start of
 * Trading, which is why PeriodStartDate is a string. AfterSave and BeforeDelete are events with
 * explicit accessors over private delegate fields.
 */
using System;
using System.ComponentModel;
using System.Data.OleDb;

namespace BRAROZO.SME.Period
{
	/// <summary>
	/// Summary description for cVATPeriod.
	/// </summary>
	[TypedCollection(typeof(cVATPeriod))]
	public class cVATPeriod: IObject, IEditableObject 
	{
		#region Class Variables
		private string connectString;
        
        #region .net delegates
        private AfterSaveEventHandler afterSaveHandler;
        private BeforeDeleteEventHandler beforeDeleteHandler;
		private bool bCancelDelete = false;
        #endregion .net delegates
        
        private int nPeriodNo = 0;
		private string sPeriodStartDate = "";
		/// <summary>
		/// 1 January 1801 is the unset end date, the same date cVATPeriodList starts from before it
		/// has read any period.
		/// </summary>
		private DateTime dtPeriodEndDate = new DateTime(1801, 1, 1);
		private bool bPessimistic = false;
		private DateTime dtLastChange = DateTime.Now;
		private BRAROZO.SME.ExceptionQueue exQueue = new ExceptionQueue();
		#endregion

		#region Constructors and initialisation
				
		public cVATPeriod()
		{
			Initialise();
		}
		
		public cVATPeriod(string connectBroker)
		{
			connectString = connectBroker;
			Initialise();
		}
		
		public cVATPeriod(string connectBroker, BRAROZO.SME.ExceptionEnqueued target)
		{
			connectString = connectBroker;
			Initialise();
		}
		
		private void Initialise()
		{
		}

		#endregion
	
		#region Properties
		public bool Pessimistic
		{
			get{return bPessimistic;}
			set{bPessimistic = value;}
		}
		
		public DateTime LastChange
		{
			get{return dtLastChange;}
			set{dtLastChange = value;}
		}
		
		public string ConnectionBroker
		{
			get{return connectString;}
			set{connectString = value;}
		}
		
		[DisplayPropertyCollection(true)][TypedCollection(typeof(cVATPeriod))]public int PeriodNo
		{
			get{return nPeriodNo;}
			set{nPeriodNo = value;}
		}

		[DisplayPropertyCollection(true)][TypedCollection(typeof(cVATPeriod))]public string PeriodStartDate
		{
			get{return sPeriodStartDate;}
			set{sPeriodStartDate = value;}
		}

		[DisplayPropertyCollection(true)][TypedCollection(typeof(cVATPeriod))]public DateTime PeriodEndDate
		{
			get{return dtPeriodEndDate;}
			set{dtPeriodEndDate = value;}
		}
		#endregion Properties.		
	
		#region data methods

		#region Edit Routines
		public void EndEdit()
		{
		}

		public void CancelEdit()
		{
		}

		public void BeginEdit()
		{
		}
		#endregion Edit Routines
		#region Event Handlers and Methods

		#region AfterSave

		public virtual event AfterSaveEventHandler AfterSave 
		{
			add 
			{
				// Locking on the instance serialises subscribe and unsubscribe calls on the
				// delegate field; removal uses the same lock.
				lock(this)
				{
					this.afterSaveHandler += value;
				}
			}
			remove
			{
				lock(this)
				{  
					this.afterSaveHandler -= value;
				}
			}
		}

		#endregion AfterSave

		#region BeforeDelete

		public virtual event BeforeDeleteEventHandler BeforeDelete 
		{
			add 
			{
				lock(this)
				{
					this.beforeDeleteHandler += value;
				}
			}
			remove
			{
				lock(this)
				{  
					this.beforeDeleteHandler -= value;
				}
			}
		}

		public virtual bool CancelDelete
		{
			get{return bCancelDelete;}
			set{bCancelDelete = value;}
		}

		#endregion BeforeDelete

		#region Write
		public int Save()
		{
			return 0;
		}
		#endregion Write

		#region Read
		public int Refresh()
		{
			return 0;
		}
		#endregion

		#region ExceptionRelated Methods

		public virtual void AddMessage(Exception ex)
		{
			// Exceptions passed here are queued on this instance's own ExceptionQueue rather than
			// thrown.
			exQueue.Add(ex);	
		}
		#endregion ExceptionRelated Methods	
		#region Delete
		public int Delete()
		{
			return 0;
		}
		#endregion Delete		
		#region Period Methods
		/// <summary>
		/// The call uses the sConnectString argument, not the ConnectionBroker property, so the two
		/// may differ.
		/// </summary>
		public int VATPeriodEnd(string sConnectString, DateTime PeriodEndDate, bool bUseDraft)
		{//V2.01
			try
			{
				OleDbDataReader rsData;
				OleDbCommand objCommand = new OleDbCommand();

				objCommand.CommandType = System.Data.CommandType.StoredProcedure;
				// bUseDraft picks the draft procedure instead of the final one; both receive the
				// period end date and vatTransPeriod.DefaultPeriodMaxDate, in that order.
				if(bUseDraft == false)
					objCommand.CommandText = Resource.EndVATPeriod;
				else
					objCommand.CommandText = Resource.EndVATPeriodDraft;
				
				objCommand.Parameters.Add(Resource.paramVATPeriodEndDate, PeriodEndDate);
				objCommand.Parameters.Add(Resource.paramVATPeriodDefaultDate, vatTransPeriod.DefaultPeriodMaxDate);
				rsData = Core.DataAccess.dataLayer.ExecuteOLEReader(sConnectString, objCommand);

				if(rsData != null && rsData.IsClosed == false)
					rsData.Close();

				// Returns -1 once the procedure has run; any exception is swallowed and 0 is
				// returned.
				return -1;
			}
			catch
			{
				return 0;
			}			
		}
		#endregion Period Methods
		#endregion Event Handlers and Methods
		#endregion data methods
	}
}
