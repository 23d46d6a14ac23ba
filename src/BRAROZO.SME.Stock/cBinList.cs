using System;
using System.Data.OleDb;
using System.IO;
using System.Xml;

namespace BRAROZO.SME.Stock
{
	/// <summary>
	/// A collection of bin items
	/// </summary>
	public class cBinList : cSMEBindingList
	{
		/// <summary>
		/// Created on first use with connectString. Only a database Populate sets connectString, so
		/// before one the instance gets an empty string.
		/// </summary>
		private cBin		currentInstance;

		private ExceptionQueue exQueue = new ExceptionQueue();
		private string	connectString = "";

		///<summary> 
		/// Initializes an empty instance of the collection
		///</summary>
		public cBinList() : base(typeof(cBin))
		{
		}

		///<summary>
		///Populates the collection with the resultant data set from the database
		///</summary>
		///<param name='connectBroker'>A valid connection string</param>
		///<exception cref="">None</exception>
		public void Populate(string connectBroker)
		{
			OleDbDataReader objReader;
			objReader = QueryLibStock.SelectBins(connectBroker);
			
			if (objReader != null)
				PopulateDetail(
					connectBroker,
					objReader);
			if (objReader != null && !objReader.IsClosed)
				objReader.Close();
		}

		/// <summary>
		/// Seeds defaults from XML. Each Bins element must have BinID, Description and WarehouseID
		/// as its first three children, in that order. A child in the wrong position is ignored,
		/// and fewer than three children throws.
		/// </summary>
		public void Populate(string XmlFile, bool Defaults)
		{
			// The bool is never read and only selects this overload. Bins made here have no
			// connection string until Update supplies the list's.
			cBin Bin = new cBin();
			this.Clear();
			if (System.IO.File.Exists(XmlFile))
			{
				XmlDocument objXmlDoc = new XmlDocument();
				// With no resolver, external entities and DTDs referenced by the file are not
				// fetched.
				objXmlDoc.XmlResolver = null;
				objXmlDoc.Load(XmlFile);
				XmlNodeList	objList = objXmlDoc.GetElementsByTagName("Bins");
				for (int nCount = 0; nCount < objList.Count; nCount++)
				{
					if (objList.Item(nCount).ChildNodes.Item(0).Name == "BinID")
						Bin.BinID = Int32.Parse(objList.Item(nCount).ChildNodes.Item(0).InnerXml);
					if (objList.Item(nCount).ChildNodes.Item(1).Name == "Description")
						Bin.Description = objList.Item(nCount).ChildNodes.Item(1).InnerXml;
					if (objList.Item(nCount).ChildNodes.Item(2).Name == "WarehouseID")
						Bin.Warehouse.WarehouseID = Int32.Parse(objList.Item(nCount).ChildNodes.Item(2).InnerXml);
					// Marked new and changed so Update saves every seeded bin.
					Bin.IsNew = true;
					Bin.HasChanged = true;
					this.Add(Bin);
					Bin = new cBin();
				}
			}
		}

		///<summary>
		///Populates the collection with the resultant data set from the database
		///</summary>
		///<param name='connectBroker'>A valid connection string</param>
		///<exception cref="">None</exception>
		public void Populate(string connectBroker, int nWarehouseID)
		{
			OleDbDataReader objReader;
			objReader = QueryLibStock.SelectBins(connectBroker, nWarehouseID);
			
			if (objReader != null)
				PopulateDetail(
							connectBroker,
							objReader);
			if (objReader != null && !objReader.IsClosed)
				objReader.Close();
		}
		private void PopulateDetail(
			string connectBroker,
			OleDbDataReader objReader)
		{
			connectString = connectBroker;
			// Bins loaded here carry the connection string. HasChanged stays false, so Update
			// skips them until they are edited.
			cBin objBin = new cBin(connectBroker);
			this.Clear();
			if (objReader != null)
			{
				while(objReader.Read())
				{
					objBin.BinID = Int32.Parse(objReader[Resource.BinID].ToString());
					objBin.Description = objReader[Resource.Description].ToString();
					objBin.Warehouse.WarehouseID = Int32.Parse(objReader[Resource.WarehouseID].ToString());
					objBin.IsNew = false;
					Add(objBin);
					objBin = new cBin(connectBroker);
				}
			}
			if (objReader != null && !objReader.IsClosed)
				objReader.Close();
		}

		///<summary>
		///Updates all edited records within the bin collection and saves records that are applicable to the database.
		///</summary>
		///<exception cref="">None</exception>
		public override void Update()
		{
			for (int nCount = 0; nCount < this.Count; nCount++)
			{
				if (((cBin)this[nCount]).HasChanged)
				{
					try
					{
						//**************************************************************
						//Check that there are no bins with the same descriptoin in the
						//same warehouse
						//**************************************************************
						
						int nBinCount = 0;
						
						// The scan includes the bin itself, so one match is normal and two or more
						// is a duplicate. Comparison is case-sensitive after Trim, so "Rack A "
						// clashes with "Rack A" but "rack a" does not. Two blank bins in one
						// warehouse also count as duplicates.
						foreach (object objBin in this)
							if (((cBin)this[nCount]).Description.Trim() == 
								((cBin)objBin).Description.Trim() &
								((cBin)this[nCount]).Warehouse.WarehouseID == 
								((cBin)objBin).Warehouse.WarehouseID )
								nBinCount++;
						//Throw exception if same occurrence is found
						if (nBinCount > 1)
							throw new Exception("Duplicate item entered");
						// Bins added without a broker, such as those from XML, take the list's
						// connection string.
						if (((cBin)this[nCount]).ConnectionBroker == "")
							((cBin)this[nCount]).ConnectionBroker = base.ConnectionBroker;
						// Bins with a blank description are not saved and keep HasChanged set.
						if(((cBin)this[nCount]).Description.Trim().Length>0)
							((cBin)this[nCount]).Save();
					}
					catch (Exception ex)
					{
						// A failure on one bin is queued and the loop goes on to the rest.
						AddMessage(ex);
					}
				}
			}
		}

        #region Properties private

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

        #endregion

        #region Methods private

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

        #region Properties
        public cBin Instance
        {
            get
            {
                if (currentInstance == null)
                    currentInstance = new cBin(connectString);
                return (currentInstance);
            }
            set { currentInstance = value; }
        }
        #endregion
    }
}
