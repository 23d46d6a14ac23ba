using System;
using System.Data.OleDb;
using System.IO;
using System.Xml;

namespace BRAROZO.SME.Stock
{
	/// <summary>
	/// A collection of Warehouse items
	/// </summary>
	public class cWarehouseList : cSMEBindingList
	{
		private cWarehouse	currentInstance;
		private	string	connectString = "";
		///<summary> 
		/// Initializes an empty instance of the collection
		///</summary>
		public cWarehouseList() : base(typeof(cWarehouse))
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
			objReader = QueryLibStock.SelectWarehouse(connectBroker);
			// Kept for Instance. Unlike cBinList, the list is not cleared first, so a second call
			// adds every warehouse again.
			connectString = connectBroker;
			if (objReader != null)
				while(objReader.Read())
				{
					// Loaded warehouses keep HasChanged false, so Update skips them until edited.
					cWarehouse objWarehouse = new cWarehouse(connectBroker);
					objWarehouse.WarehouseID = Int32.Parse(objReader[Resource.WarehouseID].ToString());
					objWarehouse.Description = objReader[Resource.Description].ToString();
					Add(objWarehouse);
				}
			if (objReader != null && !objReader.IsClosed)
				objReader.Close();
		}

		public void Populate(string XmlFile, bool Defaults)
		{
			// The bool is never read and only selects this overload.
			cWarehouse warehouse = new cWarehouse();
			this.Clear();
			if (System.IO.File.Exists(XmlFile))
			{
				XmlDocument objXmlDoc = new XmlDocument();
				objXmlDoc.XmlResolver = null;
				objXmlDoc.Load(XmlFile);
				// Each Warehouse element must have WarehouseID then Description as its first two
				// children. Other orders are ignored, a missing child throws, and non-numeric IDs
				// throw from Int32.Parse.
				XmlNodeList	objList = objXmlDoc.GetElementsByTagName("Warehouse");
				for (int nCount = 0; nCount < objList.Count; nCount++)
				{
					if (objList.Item(nCount).ChildNodes.Item(0).Name == "WarehouseID")
						warehouse.WarehouseID = Int32.Parse(objList.Item(nCount).ChildNodes.Item(0).InnerXml);
					if (objList.Item(nCount).ChildNodes.Item(1).Name == "Description")
						warehouse.Description = objList.Item(nCount).ChildNodes.Item(1).InnerXml;
					warehouse.IsNew = true;
					warehouse.HasChanged = true;
					this.Add(warehouse);
					warehouse = new cWarehouse();
				}
			}
		}

		///<summary>
		///Updates all edited records within the warehouse collection and saves records that are applicable to the database.
		///</summary>
		///<exception cref="">None</exception>
		public override void Update()
		{
			for (int nCount = 0; nCount < this.Count; nCount++)
			{
				if (((cWarehouse)this[nCount]).HasChanged)
				{
						// There is no duplicate check or try/catch here. Save queues its own
						// errors, so the loop still reaches every warehouse.
						if (((cWarehouse)this[nCount]).ConnectionBroker == "")
							((cWarehouse)this[nCount]).ConnectionBroker = base.ConnectionBroker;
						((cWarehouse)this[nCount]).Save();
				}
			}
		}


		#region Properties
		public cWarehouse Instance
		{
			get
			{
				if (currentInstance == null)
					currentInstance = new cWarehouse(connectString);
				return(currentInstance);
			}
			set{currentInstance = value;}
		}
		#endregion

	}
}
