/*
 * Loads a bindable list of cCurrencyCode items from an XML defaults file or from the database, and
 * saves the changed ones. Database loading records the connection string that Instance uses for
 * its lazily created item. XML-loaded items have no connection string and are marked new and
 * changed, so Update gives them the list's ConnectionBroker before saving.
 */
using System;
using System.Data.OleDb;
using System.ComponentModel;
using System.Xml;
using System.IO;

namespace BRAROZO.SME.Codes
{
	public	class			cCurrencyList: cSMEBindingList
	{
		private	cCurrencyCode	currentInstance;
		private	string			connectString = "";

		public	cCurrencyList(): base(typeof(cCurrencyCode))
		{
		}
	
		//! Populate a cCurrencyList from Xml file
		public	void Populate(string XmlFile, Boolean Defaults)
		{			
			cCurrencyCode	objCurrency = new cCurrencyCode();		
							
			Clear();
			if (File.Exists(XmlFile))
			{
				XmlDocument xmlDoc = new XmlDocument();
				xmlDoc.XmlResolver = null;
				xmlDoc.Load(XmlFile);
				XmlNodeList lstNodes = xmlDoc.GetElementsByTagName("CurrencyCode");

				for(int i = 0; i < lstNodes.Count; i++)
				{
					// Children are matched by position in the order Country, Description, CCode,
					// and a misnamed child leaves that field empty. An element with fewer than
					// three child nodes makes Item return null and the Name access throw.
					if (lstNodes.Item(i).ChildNodes.Item(0).Name == "Country")
						objCurrency.Country = lstNodes.Item(i).ChildNodes.Item(0).InnerXml;
	
					if (lstNodes.Item(i).ChildNodes.Item(1).Name == "Description")
						objCurrency.Description = lstNodes.Item(i).ChildNodes.Item(1).InnerXml;

					if (lstNodes.Item(i).ChildNodes.Item(2).Name == "CCode")
						objCurrency.CurrencyCode = lstNodes.Item(i).ChildNodes.Item(2).InnerXml;
					
					objCurrency.IsNew = true;
					objCurrency.HasChanged = true;
					Add(objCurrency);
					objCurrency = new cCurrencyCode();
				}
		    }
		}	

		//! Populate a cCurrencyList from the database
		public	void Populate(string connectBroker)
		{
			OleDbDataReader	objReaderCurrencies;
			cCurrencyCode	objCurrency;
		
			objReaderCurrencies = QueryLibCodes.SelectCurrencyCodes(connectBroker);
			connectString		= connectBroker;
			// The list is emptied after the query, so a null reader or no rows leaves it empty.
			Clear();

			if (objReaderCurrencies!=null)
			{
				objCurrency = new cCurrencyCode(connectBroker);
				while (objReaderCurrencies.Read())
				{
					// Values are stored untrimmed, unlike in the category list.
					objCurrency.CurrencyCode = objReaderCurrencies[Resource.CurrCode.Code].ToString();
					objCurrency.Description = objReaderCurrencies[Resource.CurrCode.Description].ToString();
					objCurrency.Country = objReaderCurrencies[Resource.CurrCode.Country].ToString();					
					objCurrency.IsNew = false;
					Add(objCurrency);					
					// A new object for each row keeps the list entries distinct.
					objCurrency = new cCurrencyCode(connectBroker);
				}	
			}
			if ((objReaderCurrencies != null) && (!objReaderCurrencies.IsClosed))
				objReaderCurrencies.Close();		
		}	

		public override void	Update()
		{
			for (int nCurrencyCode=0; nCurrencyCode < this.Count; nCurrencyCode++)
			{
				if (((cCurrencyCode)this[nCurrencyCode]).HasChanged)
				{
					// Save's return value is ignored; failures are recorded only in each item's
					// message queue.
					if (((cCurrencyCode)this[nCurrencyCode]).ConnectionBroker == "")
						((cCurrencyCode)this[nCurrencyCode]).ConnectionBroker = base.ConnectionBroker;
					((cCurrencyCode)this[nCurrencyCode]).Save();					
				}
			}
		}
		
		//! Return the current instance of CurrencyCode object
		public	cCurrencyCode	Instance
		{
			get  
			{
				if (this.currentInstance == null)
					currentInstance = new cCurrencyCode(this.connectString);

				return currentInstance;
			}
		
			set 
			{
				currentInstance = value;
			}
		}

	}
}
