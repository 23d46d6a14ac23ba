/*
 * Holds a list of cDefaults entries and fills it either from the database, through the
 * qrySelectDefaultsAll stored procedure read with an OleDb reader, or from an XML file of
 * CompanyDefaults elements. The database load also records the default address id and stores the
 * connection string on the list. The XML load marks every entry as new and changed. Update then
 * saves the changed entries, giving any entry without its own connection the one stored on the
 * list.
 */
using System;
using System.Data;
using System.Data.OleDb;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME.Financials.Win.Events;
using System.Xml;


namespace BRAROZO.SME.Financials.BusinessLogic
{ 
  public class   cDefaultsList : cSMEBindingList
  {
    private const string qrySelectDefaultsAll = "qrySelectDefaultsAll";
    private string  m_DefaultAddressId;
        

    /// <summary>
    /// Set to "0" at the start of a database load, then to the Value of the last row with Type 5
    /// and SubType 17; the XML load leaves it untouched.
    /// </summary>
    public string defaultAddressId
    {
        get
        {
            return m_DefaultAddressId;
        }
        set
        {
            m_DefaultAddressId = value;
        }
    }
    private string connectString = "";
    
    public cDefaultsList():base(typeof(cDefaults))
    {
      
    }
    
    public void Populate(string ConnectString)
    {
      
      OleDbDataReader objDefaults;
      OleDbCommand Command = new OleDbCommand();
      
      Command.CommandType = CommandType.StoredProcedure;
      Command.CommandText = qrySelectDefaultsAll;
      
      // An empty connection string skips the query entirely, and this overload never clears the
      // list, so existing entries stay.
      if (ConnectString.Length > 0)
      {
        objDefaults = dataLayer.ExecuteOLEReader(ConnectString, Command);
        PopulateDetails(ConnectString, objDefaults);    
        if (objDefaults != null)
          if (!objDefaults.IsClosed)
            objDefaults.Close();
      }
      
    }
    
	
	public void Populate(string XmlFile, bool Defaults)
	{
		cDefaults objDefaults = new cDefaults();
		this.Clear();
		
		if(System.IO.File.Exists(XmlFile))
		{
		  XmlDocument saxDoc;
		  XmlNodeList NodeList;
			saxDoc = new XmlDocument();
			saxDoc.XmlResolver = null;
			saxDoc.Load(XmlFile);
			
			NodeList = saxDoc.GetElementsByTagName("CompanyDefaults");
			
			for(int i=0; i < NodeList.Count ; i++)
			{
			
				// Children are matched by position: the first must be Type, the second SubType and
				// the third DataValue; a name mismatch leaves that property at its default, and
				// non-numeric Type or SubType text makes int.Parse throw.
				if (NodeList.Item(i).ChildNodes.Item(0).Name == "Type")
					objDefaults.Type = int.Parse(NodeList.Item(i).ChildNodes.Item(0).InnerXml);
				
				if (NodeList.Item(i).ChildNodes.Item(1).Name == "SubType")
					objDefaults.SubType = int.Parse(NodeList.Item(i).ChildNodes.Item(1).InnerXml);

				if (NodeList.Item(i).ChildNodes.Item(2).Name == "DataValue")
					objDefaults.DefaultValue = NodeList.Item(i).ChildNodes.Item(2).InnerXml;
			
				// Flagging the entry as new and changed is what makes a later Update save it.
				objDefaults.IsNew = true;	
				objDefaults.HasChanged = true;
					
				this.Add(objDefaults);
				objDefaults = new cDefaults();
			}
		  }
		
		}
	
	
    private void PopulateDetails(string ConnectString, OleDbDataReader objDefaults)
    {
      // Kept on the list so Update can pass it to entries whose own ConnectionBroker is empty.
      base.ConnectionBroker = ConnectString;

      m_DefaultAddressId = "0";

      if (objDefaults != null)
      {
        while (objDefaults.Read())
        {
          cDefaults d = new cDefaults(ConnectString);
          d.Type = System.Int32.Parse(objDefaults["Type"].ToString());
          d.SubType = System.Int32.Parse(objDefaults["SubType"].ToString());
          d.DefaultValue = objDefaults["Value"].ToString();
          d.IsNew = false;
          
          this.Add(d);
          
          if (d.Type == 5 && d.SubType == 17)
          {
              m_DefaultAddressId = d.DefaultValue;
          }
        }
      }
      
      if (objDefaults != null)
        if (!objDefaults.IsClosed)
          objDefaults.Close();
        
    }
    
    public override void Update()
    {
      
      for (int x = 0; x < this.Count; x++)
        if (((cDefaults)this[x]).HasChanged)
        {
          // Only entries with HasChanged set are saved.
          if (((cDefaults)this[x]).ConnectionBroker == "")
            ((cDefaults)this[x]).ConnectionBroker = base.ConnectionBroker;
          ((cDefaults)this[x]).Save();
        }
      
    }


    private cDefaults currentInstance;
    public cDefaults Instance
    {
        get
        {
            // Created on first read, using connectString.
            if (currentInstance == null)
                currentInstance = new cDefaults(connectString);
            return currentInstance;
        }
        set { currentInstance = value; }
    }
    
  }
}
