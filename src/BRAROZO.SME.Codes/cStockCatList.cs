/*
 * Holds a bindable list of stock categories, filled from the database or from an XML defaults
 * file, with its own exception queue for save failures. Both Populate overloads clear the list
 * first; database rows are marked existing, and XML rows are marked new and changed. Update checks
 * each changed entry for a duplicate code and for a blank code or category before saving it. It
 * queues any error so that the remaining entries are still tried.
 */
using System;
using System.Data.OleDb;
using System.Xml;
using System.IO;
using System.ComponentModel;
using BRAROZO.SME;
using BRAROZO.SME.Codes.Resource;


namespace BRAROZO.SME.Codes
{
	/// <summary>
	/// Summary description for StockCatList.
	/// </summary>
	/// 
	public class cStockCatList : cSMEBindingList  
	{

		cStockCategory currentInstance;
		ExceptionQueue exQueue = new ExceptionQueue();
		string connectString = "";

		public cStockCatList():base(typeof(cStockCategory))
		{
		}

			public string Message {
				get { if(exQueue.Length > 0) { return((Exception)exQueue[exQueue.Length-1]).Message;} else { return "";}}
			}


			public ExceptionQueue MessageQueue {
				get { return(exQueue);}
			}

			private void MessageEnqueued(Exception ex)
			{
				Console.WriteLine(ex.Message);
			}


			public void AddMessage(Exception ex) {
				exQueue.Add(ex); 
			}

		public void Populate(string connectBroker)
		{
			// Passes % as the code argument, where Refresh passes a single code.
			System.Data.OleDb.OleDbDataReader dR = QueryLibCodes.SelectStockCat(connectBroker, "%");
				
			cStockCategory objCommon = new cStockCategory(connectBroker);
			connectString = connectBroker;
			this.Clear();
			if(dR != null)
				while (dR.Read())
				{
					objCommon.Code = dR[Resource.Stock.CategoryCode].ToString();  
					objCommon.Category = dR[Resource.Stock.Category].ToString();  
					objCommon.NewCode = false;  
					objCommon.IsNew = false;

					this.Add(objCommon);	
					objCommon = new cStockCategory(connectBroker);	
				}

			if(dR != null && !dR.IsClosed)
				dR.Close(); 
		}

		public void Populate(string XmlFile, bool Defaults)
		{
			cStockCategory objCommon = new cStockCategory();

			this.Clear();
			if(File.Exists(XmlFile))
			{
				XmlDocument doc = new XmlDocument(); 
				doc.XmlResolver = null;
				doc.Load(XmlFile); 
				XmlNodeList xmList =  doc.GetElementsByTagName("StockCategory");
				for(int i = 0; i < xmList.Count; i++)
				{
					// Children are read by position, Code first and Category second. A misnamed
					// child leaves that field empty, and fewer than two children make Item return
					// null and the loop throw.
					if(xmList.Item(i).ChildNodes.Item(0).Name == "Code")    
						objCommon.Code = xmList.Item(i).ChildNodes.Item(0).InnerXml;  
 
					if(xmList.Item(i).ChildNodes.Item(1).Name == "Category")    
						objCommon.Category = xmList.Item(i).ChildNodes.Item(1).InnerXml;  

					objCommon.IsNew = true;
					objCommon.HasChanged = true;
					this.Add(objCommon);	
					objCommon = new cStockCategory();	
				}
			}

		}

		/// <summary>
		/// This method updates the database with the contents of the
		/// collection
		/// </summary>
		public override void Update()
		{
			for(int i = 0; i< this.Count; i++)
				if(((cStockCategory)this[i]).HasChanged)
				{
					try
					{
						int k =0;
						k = 0; 
						// This counts the entries with the same code, the entry itself included,
						// so k > 1 means another entry shares it. For codes A, B, A, the first and
						// third entries each give k = 2, so neither is saved.
						foreach(object obj in this)
						{
					
							if(((cStockCategory)this[i]).Code == ((cStockCategory)obj).Code)
								k++;
						}
						if(k>1)
							throw new Exception("Duplicate item entered");

						if(((cStockCategory)this[i]).ConnectionBroker=="")
							((cStockCategory)this[i]).ConnectionBroker =  base.ConnectionBroker;
						
						// Entries with a blank or whitespace-only code or category are skipped
						// without an error and stay marked changed.
						if(((cStockCategory)this[i]).Code.Trim().ToString().Length > 0 && ((cStockCategory)this[i]).Category.Trim().ToString().Length > 0)
							((cStockCategory)this[i]).Save();
					}
					catch(Exception exc)
					{
						this.AddMessage(exc);	
					}
					
				}

		}
	


		public cStockCategory Instance
		{
			get
			{	if(currentInstance == null)
				  currentInstance= new cStockCategory(connectString); 
				
				return currentInstance;
			}

			set
			{
				currentInstance = value;
			}
		}
	}
}
