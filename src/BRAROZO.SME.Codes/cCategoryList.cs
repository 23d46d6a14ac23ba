/*
 * Loads a bindable list of cCategoryCode items and saves changed items back. Items come either
 * from database rows, covering all categories or one category, or from an XML defaults file. Both
 * database loads share PopulateDetails, which records the connection string that Instance later
 * uses. XML-loaded items have no connection string and are marked new and changed, so Update gives
 * them the list's ConnectionBroker and saves each one.
 */
using System;
using System.Data.OleDb;
using System.ComponentModel;
using System.Xml;
using System.IO;

namespace BRAROZO.SME.Codes
{
	public	class			cCategoryList: cSMEBindingList
	{
		private	cCategoryCode	currentInstance;
		private	string			connectString = "";

		public	cCategoryList(): base(typeof(cCategoryCode))
		{
		}
	
		//! Populate a cCategoryList from the database
		public	void		Populate(string connectBroker)
		{
			OleDbDataReader	objReaderCategory;

			objReaderCategory = QueryLibCodes.SelectCategories(connectBroker);

			PopulateDetails(connectBroker,objReaderCategory);
		}

		//! Populate a cCategoryList from the database with a passed category
		public	void		Populate(string connectBroker, string sCategory)
		{
			OleDbDataReader	objReaderCategory;

			objReaderCategory = QueryLibCodes.SelectCategories(connectBroker, sCategory);

			PopulateDetails(connectBroker,objReaderCategory);
		}

		//! Fill the collection from a data reader
		private void		PopulateDetails(string connectBroker, OleDbDataReader objReader)
		{
			cCategoryCode	objCategory;

			this.connectString	= connectBroker;
			// The list is emptied before reading, so a null reader or one with no rows leaves it
			// empty.
			Clear();

			if (objReader!=null)
			{
				objCategory = new cCategoryCode(connectBroker);
				while (objReader.Read())
				{
					objCategory.Code = objReader[Resource.Category.Code].ToString().Trim();
					objCategory.Description = objReader[Resource.Category.Description].ToString().Trim();
					objCategory.Category = objReader[Resource.Category.CategoryIndex].ToString().Trim();
					objCategory.IsNew = false;					
					Add(objCategory);
					
					// A fresh object is made after each Add so every list entry is a separate
					// instance.
					objCategory = new cCategoryCode(connectBroker);
				}	
			}
			if ((objReader != null) && (!objReader.IsClosed))
				objReader.Close();		
		}	

		//! Populate a cCategoryList from Xml file
		public	void		Populate(string XmlFile, Boolean Defaults)
		{			
			cCategoryCode	objCategory = new cCategoryCode();		
							
			Clear();
			// A missing file leaves the list empty without raising an error.
			if (File.Exists(XmlFile))
			{
				XmlDocument xmlDoc = new XmlDocument();
				xmlDoc.XmlResolver = null;
				xmlDoc.Load(XmlFile);
				XmlNodeList lstNodes = xmlDoc.GetElementsByTagName("CategoryCodes");

				for(int i = 0; i < lstNodes.Count; i++)
				{
					// Children are matched by position: the first, second and third must be named
					// Code, Description and Category, otherwise that field stays empty. An element
					// with fewer than three child nodes makes Item return null and the Name access
					// throw.
					if (lstNodes.Item(i).ChildNodes.Item(0).Name == "Code")
						objCategory.Code = lstNodes.Item(i).ChildNodes.Item(0).InnerXml;
	
					if (lstNodes.Item(i).ChildNodes.Item(1).Name == "Description")
						objCategory.Description = lstNodes.Item(i).ChildNodes.Item(1).InnerXml;

					if (lstNodes.Item(i).ChildNodes.Item(2).Name == "Category")
						objCategory.Category = lstNodes.Item(i).ChildNodes.Item(2).InnerXml;
					
					objCategory.IsNew = true;
					objCategory.HasChanged = true;
					Add(objCategory);
					objCategory = new cCategoryCode();
				}
			}
		}	

		public override void	Update()
		{
			for (int nCode=0; nCode < this.Count; nCode++)
			{
				if (((cCategoryCode)this[nCode]).HasChanged)
				{
					// Items loaded from XML have an empty ConnectionBroker, so they take the
					// list's before saving. Save's result is ignored, and failures stay in each
					// item's message queue.
					if (((cCategoryCode)this[nCode]).ConnectionBroker == "")
						((cCategoryCode)this[nCode]).ConnectionBroker = base.ConnectionBroker;
					((cCategoryCode)this[nCode]).Save();					
				}
			}
		}
		
		//! Return the current instance of CategoryCode object
		public	cCategoryCode	Instance
		{
			get  
			{
				// The instance is created once, from the connection string of the last database
				// Populate. Later Populate calls do not replace an existing instance.
				if (this.currentInstance == null)
					currentInstance = new cCategoryCode(this.connectString);

				return currentInstance;
			}
		
			set 
			{
				currentInstance = value;
			}
		}

	}
}
