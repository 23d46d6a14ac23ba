/*
 * Loads a bindable list of cECCode items from the database or from an XML defaults file, saves
 * changed items in Update and offers a lazily created current item through Instance. Database
 * loading stores the connection string that Instance uses. XML-loaded items are marked new and
 * changed, and they get the list's ConnectionBroker when Update saves them.
 */
using System;
using System.Data.OleDb;
using System.Xml;
using System.IO;

namespace BRAROZO.SME.Codes
{
	public	class			cECList: cSMEBindingList
	{
		private	cECCode		currentInstance;
		private	string		connectString = "";
		
		public	cECList(): base(typeof(cECCode))
		{
		}
		/// <summary>
		/// Typed overload that passes the item to the base list's Remove.
		/// </summary>
		public void Remove(cECCode removeItem)
		{
			base.Remove(removeItem);
		}


		//! Populate a cECList from the database
		public	void Populate(string connectBroker)
		{
			OleDbDataReader	objReaderEC;
			cECCode			objEC;

			objReaderEC		= QueryLibCodes.SelectECCode(connectBroker);
			objEC			= new cECCode(connectBroker);
			connectString	= connectBroker;
			Clear();

			if (objReaderEC!=null)
			{
				while (objReaderEC.Read())
				{
					objEC.Code = objReaderEC[Resource.ECCodes.Code].ToString();
					objEC.Country = objReaderEC[Resource.ECCodes.Country].ToString();
					objEC.IsNew = false;
					Add(objEC);

					// A new object is made after each Add so the list entries are separate
					// instances.
					objEC = new cECCode(connectBroker);
				}	
			}
			if ((objReaderEC != null) && (!objReaderEC.IsClosed))
				objReaderEC.Close();		
		}	

		//! Populate a cECList from Xml file
		public	void Populate(string XmlFile, Boolean Defaults)
		{			
			cECCode		objEC = new cECCode();		
							
			Clear();
			if (File.Exists(XmlFile))
			{
				XmlDocument xmlDoc = new XmlDocument();
				xmlDoc.XmlResolver = null;
				xmlDoc.Load(XmlFile);
				XmlNodeList lstNodes = xmlDoc.GetElementsByTagName("EECCode");

				for(int i = 0; i < lstNodes.Count; i++)
				{
					// The first two children must be named Code and Country to be copied. An
					// element with fewer than two child nodes makes Item return null and the Name
					// access throw.
					if (lstNodes.Item(i).ChildNodes.Item(0).Name == "Code")
						objEC.Code = lstNodes.Item(i).ChildNodes.Item(0).InnerXml;
	
					if (lstNodes.Item(i).ChildNodes.Item(1).Name == "Country")
						objEC.Country = lstNodes.Item(i).ChildNodes.Item(1).InnerXml;
					
					objEC.IsNew = true;
					objEC.HasChanged = true;
					Add(objEC);
					objEC = new cECCode();
				}
		    }
		}
		
		public override void Update()
		{
			for (int nCode=0; nCode < this.Count; nCode++)
			{
				if (((cECCode)this[nCode]).HasChanged)
				{
					if (((cECCode)this[nCode]).ConnectionBroker == "")
						((cECCode)this[nCode]).ConnectionBroker = base.ConnectionBroker;
					((cECCode)this[nCode]).Save();					
				}
			}
		}
		
		//! Returns the current instance of EC Code
		public	cECCode	Instance
		{
			get  
			{
				if (this.currentInstance == null)
					currentInstance = new cECCode(this.connectString);

				return currentInstance;
			}
		
			set 
			{
				currentInstance = value;
			}
		}
	}
}
