/*
 * Holds one default setting, identified by a Type and SubType pair, with its value as a string.
 * Refresh loads the value for the current pair through qrySelectDefault. Save inserts through
 * qryInsertIntoDefaults while IsNew is true and updates through qryUpdateDefault after that.
 * Failures are not thrown but added to the exception queue, and Message returns the latest one.
 * BeginEdit, CancelEdit and EndEdit keep a snapshot so that a bound editor can undo changes to the
 * three values.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.ComponentModel;
using BRAROZO.Core.DataAccess;

namespace BRAROZO.SME.Financials.BusinessLogic
{
	[TypedCollection(typeof(cDefaults))]
	public class cDefaults:IObject, IEditableObject
	{
		#region | Private Data Members |
		
		const string	qrySelectDefault = "qrySelectDefault";
		const string	qryInsertIntoDefaults = "qryInsertIntoDefaults";
		const string	qryUpdateDefault = "qryUpdateDefault";

		private ExceptionQueue	exQueue = new ExceptionQueue();
		private bool	bCancelDelete = false;
		private AfterSaveEventHandler afterSave;
		private BeforeDeleteEventHandler	c;
		private int type = 0 ;
		private int subType = 0 ;
		private string defaultValue = "";
		private	DateTime dtLastChange;
		private bool newCode = false;
		private	bool	bPessimist = false;
		private string connectString = "";
		/// <summary>
		/// The snapshot taken by BeginEdit and read by CancelEdit; it stays null until BeginEdit is
		/// first called.
		/// </summary>
		private cDefaults oldDefault = null;

		#region | Interface Variables |
		private	bool boolIsNew = true;
		private bool boolIsEditing = false;
		private	bool hasChanged = false;
	
		#endregion	// Interface Variables
		#endregion	// Private Data Members

		#region | Constructors |

		/// <summary>
		/// Leaves the connection string empty and does not hook the console logger, so
		/// ConnectionBroker must be set before Save or Refresh.
		/// </summary>
		public cDefaults()
		{
			this.IsNew = true;
		}
		
		public cDefaults(string connectBroker)
		{
			this.connectString = connectBroker;
			this.MessageQueue.NewException += new ExceptionEnqueued(MessageEnqueued);
			this.IsNew = true;
		}

		/// <summary>
		/// target is subscribed in addition to the console logger, so each queued exception reaches
		/// both handlers.
		/// </summary>
		public cDefaults(string connectBroker, ExceptionEnqueued target)
		{
			this.connectString = connectBroker;
			this.MessageQueue.NewException += new ExceptionEnqueued(MessageEnqueued);
			this.MessageQueue.NewException += target;
			this.IsNew = true;
		}


		#endregion	// Constructors

#region | Interface Functions |

		/// <summary>
		/// Returns the message of the newest queued exception, or an empty string when nothing has
		/// been queued. Older messages stay in the queue.
		/// </summary>
		public string Message
		{
			get
			{
				if (exQueue.Length > 0)
					return exQueue[exQueue.Length -1].Message;
				else 
					return "";
			}
		}

		public ExceptionQueue MessageQueue
		{
			get{return exQueue;}
		}

		private void MessageEnqueued(Exception ex)
		{
			System.Console.WriteLine(ex.Message);
		}

		public void AddMessage(System.Exception ex)
		{
			exQueue.Add(ex); 
		}

		/// <summary>
		/// MethodImplOptions.Synchronized makes each add and remove lock the instance, so handlers
		/// can be attached from several threads without losing one.
		/// </summary>
		public virtual event AfterSaveEventHandler AfterSave 
		{
			[System.Runtime.CompilerServices.MethodImpl ( System.Runtime.CompilerServices.MethodImplOptions.Synchronized ) ]
			add
			{
				afterSave += value; 
			} 
			[System.Runtime.CompilerServices.MethodImpl ( System.Runtime.CompilerServices.MethodImplOptions.Synchronized ) ]
			remove 
			{
				afterSave -= value; 
			} 
		}
		
		public virtual event BeforeDeleteEventHandler BeforeDelete 
		{
			[System.Runtime.CompilerServices.MethodImpl ( System.Runtime.CompilerServices.MethodImplOptions.Synchronized ) ]
			add 
			{
				c += value; 
			} 
			[System.Runtime.CompilerServices.MethodImpl ( System.Runtime.CompilerServices.MethodImplOptions.Synchronized ) ]
			remove 
			{
				c -= value; 
			} 
		}

		public bool CancelDelete 
		{
			get {return bCancelDelete;}
			set {this.bCancelDelete = value;}
		}

		#endregion Interface

#region | Properties |

		public int Type
		{
			get{return this.type;}
			set{this.type=value; }
		}

		public int SubType
		{
			get{return this.subType;}
			set{this.subType=value; }
		}

		public bool NewCode
		{
			get{return this.newCode; }
			set{this.newCode = value; }
		}

		public DateTime LastChange 
		{
			get{return this.dtLastChange; }
			set{this.dtLastChange=value; }
		}

		public bool Pessimistic
		{
			get{return bPessimist; }
			set{this.bPessimist = value; }
		}

		public string ConnectionBroker
		{
			get{return this.connectString;}
			set{this.connectString = value;}
		}

		[TypedCollection(typeof(cDefaults))]
		[DisplayPropertyCollection(true)]
		public string DefaultValue
		{
			get{ return this.defaultValue; }
			set{				this.defaultValue = value;		}
		}
#endregion 

#region | Methods |

		public virtual int Save()
		{
			int		nType;
			int		nSubType;
			string	sValue;

			// Only the null check changes anything: a null DefaultValue is sent as an empty
			// string, while Type and SubType go through unchanged.
			if (type == 0) {nType = 0;}else{nType = type;}
			if (subType == 0) {nSubType = 0;}else{nSubType = subType;}
            if(defaultValue == null) {sValue = "";}else{sValue = defaultValue;}

			try 
			{
				OleDbCommand objCommand = new OleDbCommand();
				objCommand.CommandType = System.Data.CommandType.StoredProcedure;

				// Parameters bind by position, so the insert sends type, subtype, value and the
				// update sends value, type, subtype. Each order must stay in line with the
				// parameters of its own procedure.
				if (this.IsNew)
				{
					objCommand.Parameters.Add("pnType",nType);
					objCommand.Parameters.Add("pnSubType",nSubType);
					objCommand.Parameters.Add("psValue",sValue);
	
					objCommand.CommandText = cDefaults.qryInsertIntoDefaults;
				}
				else
				{
					objCommand.Parameters.Add("psValue",sValue);
					objCommand.Parameters.Add("pnType",nType);
					objCommand.Parameters.Add("pnSubType",nSubType);

					objCommand.CommandText = cDefaults.qryUpdateDefault;
				}

				OleDbDataReader objReader = dataLayer.ExecuteOLEReader(this.ConnectionBroker,objCommand);
				if (objReader != null && !objReader.IsClosed) {objReader.Close();}
			} 
			catch (Exception ex) 
			{
				// The exception is queued with AddMessage and Save returns without marking the
				// object as saved.
				ex.Source = System.DateTime.Now.ToShortDateString() + " " + System.DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Stock.cStock.Save()";
				AddMessage(ex);
				return -1;
			}

			// This runs only when the procedure succeeded. AfterSave fires, and the object is
			// then marked as saved and no longer new.
			if (afterSave != null) {afterSave(this);}

			this.HasChanged = false;
			this.IsNew = false;
            
			// The return value is -1 on success and failure alike. Callers tell the two apart by
			// IsNew and HasChanged, which only success resets, or by a new Message.
			return -1;
		}

		/// <summary>
		/// Looks up the row for the current Type and SubType; if none comes back, the fields stay
		/// as they were. IsNew is not changed, so a loaded default still saves through the insert
		/// procedure until IsNew is set to false.
		/// </summary>
		public virtual int Refresh()
		{
			try
			{
				OleDbCommand objCommand = new OleDbCommand();
				objCommand.CommandType = System.Data.CommandType.StoredProcedure;
				objCommand.Parameters.Add("pnType",this.type);
				objCommand.Parameters.Add("pnSubType",this.subType);
				objCommand.CommandText = cDefaults.qrySelectDefault;

				OleDbDataReader objReader = dataLayer.ExecuteOLEReader(this.connectString,objCommand);

				if (objReader != null && objReader.Read())
				{
					this.type = int.Parse(objReader["Type"].ToString());
					this.subType = int.Parse(objReader["SubType"].ToString());
					this.defaultValue = (objReader["Value"].ToString());
				}
				
				if (objReader != null && !objReader.IsClosed) {objReader.Close();}
			} 
			catch (System.Exception ex) 
			{
				ex.Source = System.DateTime.Now.ToShortDateString() + " " + System.DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Stock.cStock.Refresh()";
				AddMessage(ex);
			}

			return -1;
		}

		public virtual int Delete()
		{
			return -1;
		}

		#endregion
#region | IEditableObject Members |

        /// <summary>
        /// Marks the object as changed whether or not any value actually differs from the snapshot.
        /// </summary>
        public virtual void EndEdit() 
		{ 
			this.hasChanged = true;
			this.IsEditing = false;
		}
	
		/// <summary>
		/// Needs a prior BeginEdit, since oldDefault is null before it. Only Type, SubType and
		/// DefaultValue are restored; LastChange, NewCode and the flags keep their current values.
		/// </summary>
		public virtual void CancelEdit() 
		{ 
			this.Type = oldDefault.Type;
			this.SubType = oldDefault.SubType;
			this.DefaultValue = oldDefault.DefaultValue;

			this.IsEditing = false;
		}

		public virtual void BeginEdit() 
		{ 
			// MemberwiseClone makes a shallow copy, so the snapshot shares the exception queue and
			// the handlers. The three restored values are two ints and a string that is never
			// modified in place, so this copy is enough to restore them.
			oldDefault = (cDefaults)this.MemberwiseClone();
			this.IsEditing = true;
		}

		#endregion	// IEditableObject Members

#region | IBindingObject Members |
		
		/// <summary>
		/// Property IsNew
		/// 
		/// </summary>
		public bool IsNew 
		{ 
			get { return boolIsNew; } 
			set { boolIsNew = value; }
		}
		
		/// <summary>
		/// Property IsEditing
		/// 
		/// </summary>		
		public bool IsEditing 
		{ 
			get { return boolIsEditing; } 
			set { boolIsEditing = value; }
		}
		
		/// <summary>
		/// Property HasChanged
		/// 
		/// </summary>
		public bool HasChanged 
		{ 
			get { return hasChanged; } 
			set {  hasChanged = value; }
		}
#endregion 
	
	}
}
