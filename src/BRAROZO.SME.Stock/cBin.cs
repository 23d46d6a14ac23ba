using System;
using System.Data.OleDb;
using System.ComponentModel;
using BRAROZO.SME;

namespace BRAROZO.SME.Stock
{
	/// <summary>
	/// Storage object for Bin equipment.
	/// </summary>
	[TypedCollection(typeof(cBin))]
	public class cBin : IObject, IEditableObject
	{
		#region Events Privates
		private ExceptionQueue exQueue = new ExceptionQueue();
		private cBin oldBin = null;
		private int nBinID = 0;
		private string sDesc = "";
		private cWarehouse wareHouse = null;
		private string connectString = "";
		private DateTime dtLastChange = System.DateTime.Now;
		private bool bPessimist = false;
        /// <summary>
        /// Stock levels held in this bin. Save writes each one after the bin itself, and Refresh
        /// reloads them by BinID.
        /// </summary>
        private cStockLevelList objLines = new cStockLevelList();
		#endregion

		public event AfterSaveEventHandler AfterSave;

        public event BeforeDeleteEventHandler BeforeDelete;

		/// <summary>
		/// A BeforeDelete handler sets this to stop Delete. Nothing here resets it, so it stays set
		/// for later Delete calls.
		/// </summary>
		private bool bCancelDelete;
		public bool CancelDelete{get{return(bCancelDelete);}set{bCancelDelete = value;}}

		#region Constructors
		///<summary>
		///Initializes a new instance of the bin storage object
		///</summary>
		///<exception cref="">None</exception>
		public cBin()
		{
			
		}

		///<summary>
		///Initializes a new instance of the bin storage object
		///</summary>
		///<param name='connectBroker'>A valid connection string</param>
		///<exception cref="">None</exception>
		public cBin(string connectBroker)
		{
			connectString = connectBroker;
			// Echoes queued exceptions to the console. The parameterless constructor skips this
			// and leaves the connection string empty.
			MessageQueue.NewException += new ExceptionEnqueued(MessageEnqueued);
			IsNew = true;
		}

		///<summary>
		///Initializes a new instance of the bin storage object
		///</summary>
		///<param name='connectBroker'>A valid connection string</param>
		///<param name='target'>The name of a method to target that has a System.Exception as a single parameter</param>
		///<exception cref="">None</exception>
		public cBin(string connectBroker, ExceptionEnqueued target)
		{
			connectString = connectBroker;
			MessageQueue.NewException += new ExceptionEnqueued(MessageEnqueued);
			// The caller's target is added after the console echo, so it runs second for each
			// queued exception.
			MessageQueue.NewException += target;
			IsNew = true;
		}
		#endregion

		#region Properties Private
        /// <summary>
        /// Gets a message associated with the most recent event
        /// </summary>
        public string Message
        {
            get
            {
                // Returns only the latest queued message. Earlier ones stay in MessageQueue.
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
		#endregion

		#region Events Protected
        private void MessageEnqueued(Exception ex)
        {
            System.Console.WriteLine(ex.Message);
        }

        #endregion

		#region Methods Public
        /// <summary>
        /// Adds a message to the end of the message queue
        /// </summary>
        /// <param name="ex">An <see cref="Exception">excpetion</see> to add to the message queue.</param>
        public void AddMessage(Exception ex)
        {
            exQueue.Add(ex);
        }

		#region IEditableObject Members

		///<summary>
		///Ends the edit operation on the bin
		///</summary>
		///<exception cref="">None</exception>
		public void EndEdit()
		{
            IsEditing = false;
		}
		///<summary>
		///Cancels the edit operation on the bin
		///</summary>
		///<exception cref="">None</exception>
		public void CancelEdit()
		{
			BinID = oldBin.BinID;
			Warehouse = oldBin.Warehouse;
			Description = oldBin.Description;
            Lines = oldBin.Lines;
			IsEditing = false;
			HasChanged = false;
		}
		///<summary>
		///Starts the edit operation on the bin
		///</summary>
		///<exception cref="">None</exception>
		public void BeginEdit()
		{
			oldBin = (cBin)this.MemberwiseClone();
			IsEditing = true;
			// The bin is marked changed as soon as editing starts. cBinList.Update therefore saves
			// any bin opened for editing, even if nothing was altered.
			HasChanged = true;
		}

		#endregion

        #endregion

		#region Properties Public
		public DateTime LastChange
		{
			get
			{
				return(dtLastChange);
			}
			set
			{
				dtLastChange = value;
			}
		}
		public bool Pessimistic
		{
			get
			{
				return(bPessimist);
			}
			set
			{
				bPessimist = value;
			}
		}
		/// <summary>
		/// String representing connection broker that returns a connection string i.e. BRAROZO.SME.DataBase
		/// </summary>
		public string ConnectionBroker
		{
			get
			{
				return(connectString);
			}
			set
			{
				connectString = value;
			}

		}
        /// <summary>
        /// Gets the bin id of the object
        /// </summary>
        [DisplayPropertyCollectionAttribute(true)]
		[TypedCollection(typeof(cBin))]
		public int BinID
		{
			get
			{
				return(nBinID);
			}
			set
			{
				nBinID = value;
			}

		}
		/// <summary>
		/// Gets the description of the bin
		/// </summary>
        [DisplayPropertyCollectionAttribute(true)]
		[TypedCollection(typeof(cBin))]
		public string Description
		{
			get
			{
				return(sDesc);
			}
			set
			{
				sDesc = value;
			}
		}
		///<summary>
		///Gets or sets the <see cref="warehouse">cWarehouse</see> object
		///</summary>
        [DisplayPropertyCollectionAttribute(true)]
		[TypedCollection(typeof(cBin))]
		public cWarehouse Warehouse
		{
			get
			{
				// Created on first read, so Warehouse never returns null. A bin with no warehouse
				// set reports WarehouseID 0.
				if (wareHouse == null)
					wareHouse = new cWarehouse(connectString);
				return(wareHouse);
			}
			set
			{
				wareHouse = value;
			}
		}
        /// <summary>
        /// Gets or sets the <see cref="line">cStockLevelList</see> object
        /// </summary>
        public cStockLevelList Lines
        {
            get{return(this.objLines);}
            set { objLines = value; }
        }
		#endregion

		#region Methods Public overrides
		///<summary>
		///Saves the changes made to a bin
		///</summary>
		///<returns>An integer value representing the bin ID, or 0 when the save failed</returns>
		///<exception cref="">None</exception>
		public int Save()
		{
            cStockLevel cLine;
			int nWarehouseID = 0;
			// Reads the field rather than the property, so a save never creates a warehouse
			// object. With none set, warehouse ID 0 is sent.
			if (wareHouse != null)
				nWarehouseID = wareHouse.WarehouseID;
			try
			{
				// Runs before the write, so its exception stops the save. It also marks a bin with
				// ID 0 as new.
				CheckForNewer();
				LastChange = System.DateTime.Now;
				// For a new bin this returns the assigned ID. That ID must be in place before the
				// lines below are saved, because each line takes this bin as its owner.
				nBinID = QueryLibStock.SaveBin(connectString, nBinID, sDesc, nWarehouseID);
                for (int nCount = 0; nCount < Lines.Count; nCount++)
                {
                    cLine = (cStockLevel)Lines[nCount];
                    cLine.Bin = this;
                    cLine.Save();
                }
			}
			catch(Exception ex)
			{
				ex.Source = DateTime.Now.ToShortDateString() + " " + 
					DateTime.Now.ToShortTimeString() + 
					" : BRAROZO.SME.Stock.cBin.Save()";
				AddMessage(ex);
				return 0;
			}
			// AfterSave and the flag reset below run only after a save that did not throw; a failed
			// bin stays changed, so the next cBinList.Update saves it again.
			if (AfterSave != null)
				AfterSave(this);
			HasChanged = false;
			IsNew = false;
			return(nBinID);
		}

		///<summary>
		///Refreshes the bin item with values from the database
		///</summary>
		///<returns>An integer value representing the bin ID</returns>
		///<exception cref="">None</exception>
		public int Refresh()
		{
			try
			{
				OleDbDataReader objReader = QueryLibStock.SelectBin(connectString, nBinID);
				if (wareHouse == null)
					wareHouse = new cWarehouse(connectString);
				if (objReader != null)
				{
					// If several rows come back, the last one wins. If none come back, the current
					// values and ID are kept.
					while(objReader.Read())
					{
						nBinID = Int32.Parse(objReader[Resource.BinID].ToString());
						// Only the warehouse ID is loaded. The warehouse description is not read
						// here.
						wareHouse.WarehouseID = Int32.Parse(objReader[Resource.WarehouseID].ToString());
						sDesc = objReader[Resource.Description].ToString();
					}
				}
				if (objReader != null && !objReader.IsClosed)
					objReader.Close();
                // Stock levels are reloaded even when no bin row was found.
                Lines.PopulateByBin(connectString, BinID);
			}
			catch(Exception ex)
			{
				ex.Source = DateTime.Now.ToShortDateString() + " " + 
					DateTime.Now.ToShortTimeString() + 
					" : BRAROZO.SME.Stock.cBin.Refresh()";
				AddMessage(ex);
			}
			// The flags are cleared even when the refresh failed and its exception was queued.
			HasChanged = false;
			IsNew = false;
			return(nBinID);
		}
        public bool CheckForStockItemsInBin(string connectionString, int nBinID)
        {
            OleDbDataReader objReader;
            bool boolReturn = false;
            try
            {
                objReader = QueryLibStock.SelectStockItemPresenceByBinID(connectString, nBinID);
                if (objReader != null && objReader.Read())
                    boolReturn = true;
                if (objReader != null && !objReader.IsClosed)
                    objReader.Close();
            }
            catch (Exception ex)
            {
                System.Console.WriteLine(ex.Message);
            }
            return (boolReturn);
        }

		///<summary>
		///Deletes the selected bin
		///</summary>
		///<returns>Returns -1 when the bin was deleted, 0 when the deletion was cancelled.</returns>
		///<exception cref="">None</exception>
		public virtual int Delete()
		{
			// Handlers may set CancelDelete to stop the deletion.
			if (BeforeDelete != null)
				BeforeDelete(this);
			if (!bCancelDelete)
			{
				nBinID = QueryLibStock.DeleteBin(connectString, nBinID);
				nBinID = 0;
				// The ID is cleared, so a later Save sends ID 0 and marks the bin as new.
				return(-1);
			}
			return(0);
		}
		#endregion

		#region Methods Private
		private void CheckForNewer()
		{
			if (BinID == 0)
			{
				IsNew = true;
			}
			else if (Pessimistic)
			{
				// In pessimistic mode a second copy of the bin is loaded from the database before
				// writing.
				cBin objTest = new cBin(ConnectionBroker);
				objTest.BinID = BinID;
				objTest.ConnectionBroker = ConnectionBroker;
				objTest.Refresh();
				if (objTest.LastChange.CompareTo(DateTime.Now)  > 0)
					throw new Exception("A newer version of this bin exists in database");

			}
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
