/*
 * Holds a bindable list of discount codes (cPSDisc) that is filled from a database query or from
 * an XML defaults file, and writes changed entries back one at a time. Both Populate overloads
 * clear the list first. Database rows arrive marked as existing, while XML rows arrive marked new
 * and changed so that Update saves them. Update gives any entry that has no connection string the
 * list's base connection before saving it.
 */
using System.Data.OleDb;
using System.Xml;
using System.IO;

using BRAROZO.SME;
using BRAROZO.SME.Codes.Resource;

namespace BRAROZO.SME.Codes {
	#region Collections
	public class cDiscountList : cSMEBindingList
	{
		cPSDisc currentInstance;
		string connectString = "";

		public cDiscountList():base(typeof(cPSDisc))
		{
		}


		public void Populate(string connectBroker)
		{
			System.Data.OleDb.OleDbDataReader dR = QueryLibCodes.SelectDiscountCodes(connectBroker);
				
			cPSDisc objCommon = new cPSDisc(connectBroker);
			connectString = connectBroker;
			this.Clear();
			if(dR != null)
				while (dR.Read())
				{
					objCommon.Code = dR[Resource.PSDiscount.Code].ToString();
					objCommon.Percentage = float.Parse(dR[Resource.PSDiscount.Percentage].ToString());
					objCommon.Days = int.Parse(dR[Resource.PSDiscount.Days].ToString());
					objCommon.IsNew = false;

					this.Add(objCommon);	
					// A fresh object is created after each Add because the list keeps references;
					// reusing one object would make every entry show the last row.
					objCommon = new cPSDisc(connectBroker);	
				}

			if(dR != null && !dR.IsClosed)
				dR.Close(); 
		}


		public void Populate(string XmlFile, bool Defaults)
		{
			cPSDisc objCommon = new cPSDisc();
			this.Clear();
			if(File.Exists(XmlFile))
			{
				XmlDocument doc = new XmlDocument(); 
				// With no resolver set, Load does not fetch external DTDs or entities named in the
				// file.
				doc.XmlResolver = null;
				doc.Load(XmlFile); 
				XmlNodeList xmList =  doc.GetElementsByTagName("DiscountList");
				for(int i = 0; i < xmList.Count; i++)
				{
					// Children are read by position, so the first three must be Code, Percent and
					// Days in that order. A child whose name differs leaves that field at its
					// default, and fewer than three children make Item return null and the loop
					// throw.
					if(xmList.Item(i).ChildNodes.Item(0).Name == "Code")    
						objCommon.Code = xmList.Item(i).ChildNodes.Item(0).InnerXml;  
 
					if(xmList.Item(i).ChildNodes.Item(1).Name == "Percent")    
						objCommon.Percentage = float.Parse(xmList.Item(i).ChildNodes.Item(1).InnerXml);  
 
					if(xmList.Item(i).ChildNodes.Item(2).Name == "Days")    
						objCommon.Days = int.Parse(xmList.Item(i).ChildNodes.Item(2).InnerXml);  

					objCommon.IsNew = true;
					objCommon.HasChanged = true;
					this.Add(objCommon);	
					objCommon = new cPSDisc();	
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
				if(((cPSDisc)this[i]).HasChanged)
				{
					if(((cPSDisc)this[i]).ConnectionBroker=="")
						((cPSDisc)this[i]).ConnectionBroker =  base.ConnectionBroker;

					((cPSDisc)this[i]).Save();
				}

		}


		public cPSDisc Instance
		{
			get
			{	if(currentInstance == null)
				  currentInstance= new cPSDisc(connectString); 
				
				return currentInstance;
			}

			set
			{
				currentInstance = value;
			}
		}
	}
	#endregion Collections
}
