using System;
using System.Data.OleDb;
using System.ComponentModel;

namespace BRAROZO.SME.Stock
{
	/// <summary>
	/// Warehouse storage object
	/// </summary>
	[TypedCollection(typeof(cWarehouse))]
	public class cWarehouse : IObject, IEditableObject
	{
        #region DataMembers Private

        private ExceptionQueue exQueue = new ExceptionQueue();
        #endregion

		#region DataMembers Private
		private bool	bPessimist		= false;
		/// <summary>
		/// Delete returns 0 whatever this holds.
		/// </summary>
		private bool	cancelDelete	= false;
		/// <summary>
		/// Unlike cBin, Save and Refresh leave this untouched.
		/// </summary>
		private	DateTime lastChange = System.DateTime.Now;
		private	string	connectString = "";
		private int nWarehouseID = 0;
		private string	sDesc = "";
		private cWarehouse oldWarehouse = null;
		#endregion

		#region Constructors
		///<summary>
		///Initializes a new instance of the cWarehouse object
		///</summary>
		///<exception cref="">None</exception>
		public cWarehouse()
		{
			// This constructor leaves the connection string empty and does not echo queued
			// exceptions to the console. The XML Populate in cWarehouseList uses it.
			IsNew = true;
		}
		///<summary>
		///Initializes a new instance of the cWarehouse object
		///</summary>
		///<param name='connectBroker'>A valid connection string</param>
		///<exception cref="">None</exception>
		public cWarehouse(string connectBroker)
		{
			connectString = connectBroker;
			MessageQueue.NewException += new ExceptionEnqueued(MessageEnqueued);
			IsNew = true;
		}
		///<summary>
		///Initializes a new instance of the cWarehouse storage object
		///</summary>
		///<param name='target'>The name of a method to target that has a System.Exception as a single parameter</param>
		///<exception cref="">None</exception>
		public cWarehouse(string connectBroker, ExceptionEnqueued target)
		{
			connectString = connectBroker;
			MessageQueue.NewException += new ExceptionEnqueued(MessageEnqueued);
			MessageQueue.NewException += target;
			IsNew = true;
		}
		#endregion

        #region Methods Private

        /// <summary>
        /// Gets a message associated with the most recent event
        /// </summary>
        public string Message
        {
            get
            {
                if (exQueue.Length > 0)
                    return exQueue[exQueue.Length - 1].Message;
                else
                    return "";
            }
        }

        /// <summary>
        /// Gets the <see cref="MessageQueue">ExceptionQueue</see> object
        /// </summary>
        public ExceptionQueue MessageQueue { get { return exQueue; } }

        private void MessageEnqueued(Exception ex)
        {
            System.Console.WriteLine(ex.Message);
        }

        /// <summary>
        /// Adds a message to the end of the message queue
        /// </summary>
        /// <param name="ex">An <see cref="Exception">excpetion</see> to add to the message queue.</param>
        public void AddMessage(Exception ex)
        {
            exQueue.Add(ex);
        }

        #endregion

		#region Properties Public
		public bool Pessimistic
		{
			get{return(bPessimist);}
			set{bPessimist = value;}
		}
		///<summary>
		///Gets or sets the value whether the user has the right to delete the data
		///</summary>
		public bool CancelDelete
		{
			get{return(cancelDelete);}
			set{cancelDelete = value;}
		}
		public DateTime LastChange
		{
			get{return(lastChange);}
			set{lastChange = value;}
		}
		///<summary>
		///Raised when the object is about to be deleted from the database
		///</summary>
		public event BeforeDeleteEventHandler BeforeDelete;
		///<summary>
		///Gets or sets the connection string 
		///</summary>
		public string ConnectionBroker
		{
			get{return(connectString);}
			set{connectString = value;}
		}
		///<summary>
		///Raised when the object successfully completes a save operation to the database
		///</summary>
		public event AfterSaveEventHandler AfterSave;
		///<summary>
		///Gets or sets the warehouse id of the selected warehouse object
		///</summary>
		public int WarehouseID
		{
			get{return(nWarehouseID);}
			set{nWarehouseID = value;}
		}
		///<summary>
		///Gets or sets the description of the selected warehouse object
		///</summary>
        /// <exception cref="">None</exception>
        [DisplayPropertyCollectionAttribute(true)]
		[TypedCollection(typeof(cWarehouse))]
		public string Description
		{
			get{return(sDesc);}
			set{sDesc = value;}
		}
		#endregion

		#region Methods Public overrides
		///<summary>
		///Deleting a warehouse is not supported
		///</summary>
		///<returns>Always 0</returns>
		///<exception cref="">None</exception>
		public int Delete()
		{
			// Never touches the database or raises BeforeDelete. It always returns 0, the same
			// value cBin.Delete uses for a cancelled delete.
			return(0);
		}
		
		///<summary>
		///Refreshes the warehouse item with values from the database
		///</summary>
		///<returns>An integer value representing the warehouse ID</returns>
		///<exception cref="">None</exception>
		public int Refresh()
		{
			try
			{
				// Only the first row is read. With no row, the ID and description stay as they
				// were.
				OleDbDataReader objReader = QueryLibStock.SelectWarehouse(connectString, nWarehouseID);
				if (objReader != null && objReader.Read())
				{
					nWarehouseID = Int32.Parse(objReader[Resource.WarehouseID].ToString());
					sDesc = objReader[Resource.Description].ToString();
				}
				if (objReader != null && !objReader.IsClosed)
					objReader.Close();
			}
			catch(Exception ex)
			{
				ex.Source = DateTime.Now.ToShortDateString() + " " + 
					DateTime.Now.ToShortTimeString() + 
					" : BRAROZO.SME.Stock.cWarehouse.Refresh()";
				// Errors are queued, not thrown, so the returned ID is the one held before the
				// call.
				AddMessage(ex);
			}
			return(nWarehouseID);
		}

		///<summary>
		///Saves the changes made to a warehouse item
		///</summary>
		///<returns>An integer value representing the warehouse ID</returns>
		///<exception cref="">None</exception>
		public int Save()
		{
			try
			{
				// The returned value replaces the stored ID. HasChanged is not cleared here, so
				// every cWarehouseList.Update saves this warehouse again until something resets
				// it.
				nWarehouseID = QueryLibStock.SaveWarehouse(connectString, nWarehouseID, sDesc);
			}
			catch(Exception ex)
			{
				ex.Source = DateTime.Now.ToShortDateString() + " " + 
					DateTime.Now.ToShortTimeString() + 
					" : BRAROZO.SME.Stock.cWarehouse.Save()";
				AddMessage(ex);
			}

			return(nWarehouseID);
		}
		#endregion

		#region IEditableObject Members

		///<summary>
		///Ends the edit operation on the warehouse
		///</summary>
		///<exception cref="">None</exception>
		public void EndEdit()
		{
		}
		///<summary>
		///Cancels the edit operation on the warehouse
		///</summary>
		///<exception cref="">None</exception>
		public void CancelEdit()
		{
			WarehouseID = oldWarehouse.WarehouseID;
			Description = oldWarehouse.Description;
			HasChanged = false;
		}
		///<summary>
		///Starts the edit operation on the warehouse
		///</summary>
		///<exception cref="">None</exception>
		public void BeginEdit()
		{
			oldWarehouse = (cWarehouse)this.MemberwiseClone();
			// EndEdit leaves this flag set, so any warehouse opened for editing is saved by the
			// next cWarehouseList.Update.
			HasChanged = true;
		}

		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets the value of IsNew 
		/// </summary>
		private bool boolIsNew = true;
		public bool IsNew 
		{
			get { return boolIsNew;} 
			set { boolIsNew = value;}
		}

		/// <summary>
		/// Gets or sets the value of IsEditing 
		/// </summary>
		private bool boolIsEditing = false;
		public bool IsEditing 
		{
			get { return boolIsEditing;} 
			set { boolIsEditing = value;}
		}

		/// <summary>
		/// Gets or sets the value of HasChanged 
		/// </summary>
		private bool hasChanged = false;
		public bool HasChanged 
		{
			get { return hasChanged;} 
			set { hasChanged = value;}
		}
		#endregion
	}
}
