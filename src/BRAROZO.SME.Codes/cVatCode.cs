using System;
using System.ComponentModel;
using System.Xml;
using System.Data.OleDb;
using System.IO;

namespace BRAROZO.SME.Codes
{
    #region cVATCode
    /// <summary>
	/// Summary description for cVATCode.
	/// </summary>
	[TypedCollectionAttribute(typeof(cVATCode))]
	public class cVATCode  : cCode
	{
		/// <summary>The VAT codes whose rows are kept from editing (refVatCodes.VATCode).</summary>
		public enum enumVATCode { EXEMPT = 2, NONVAT = 5, OUTSCOPE = 9 }
		#region Class Variables
		private bool bCancelDelete;
		private bool newCode = false;
		private string sCode = "";
		private string sDesc = "";

		private double nRate = 0.0;
		private double dSumOut = 0.0;
		private double dSumIn = 0.0;
		private double dNetSumOut = 0.0;
		private double dNetSumIn = 0.0;
        private string connectString = "";
		private cVATCode oldCode = null;
		#region Events Delegates
		public  virtual event  AfterCodeSaveEvent AfterSave;
		public  virtual event  BeforeCodeDeleteEvent BeforeDelete;
		#endregion
		#endregion
		#region Class Properties
		public bool CancelDelete
		{
			get { return bCancelDelete; }
			set {bCancelDelete = value;}
		}
		public bool NewCode
		{
			get {return newCode;}
			set {newCode = value;}
		}
		
		#endregion
		#region Constructors

		#endregion
		#region Class methods
	
		public cVATCode()
		{
		}
		/// <summary>
		/// Constructor.
		/// </summary>
        public cVATCode(string connectBroker)
		{
			connectString = connectBroker;
			newCode = true;
			CurrentMode = EditingMode.CODE_NAV;
		}
		/// <summary>
		/// Constructor.
		/// </summary>
        /// <param name="editMode">Edit Mode. If this is set to Navigation the code will only have Edit rights.</param>
        public cVATCode(string connectBroker,EditingMode editMode)
		{
			connectString = connectBroker;
			newCode = true;
			CurrentMode = editMode;
		}
	
		/// <summary>
		/// ConnectBroker.
		/// </summary>
		public string ConnectionBroker
		{
			get {return connectString;}
			set {connectString = value;}
		}

		#region Class Properties

		 
		///<summary>
		///Property of the <see cref="cVATCode"/> class.
		///</summary>
		[DisplayPropertyCollectionAttribute(true)]
		[TypedCollectionAttribute(typeof(cCurrencyCode))]
		public string Code
		{
			get{return sCode;}
			set{sCode = value;}
		}

		 
		///<summary>
		///Property of the <see cref="cVATCode"/> class.
		///</summary>
		[DisplayPropertyCollectionAttribute(true)]
		[TypedCollectionAttribute(typeof(cCurrencyCode))]
		public string Description
		{
			get{return sDesc;}
			set{sDesc = value;}
		}

		 
		///<summary>
		///Property of the <see cref="cVATCode"/> class.
		///</summary>
		[DisplayPropertyCollectionAttribute(true)]
		[TypedCollectionAttribute(typeof(cCurrencyCode))]
		public double Rate
		{
			get{return nRate;}
			set{nRate = value;}
		}

		 
		///<summary>
		///Property of the <see cref="cVATCode"/> class.
		///</summary>
		[DisplayPropertyCollectionAttribute(true)]
		[TypedCollectionAttribute(typeof(cCurrencyCode))]
		public double SumOut
		{
			get{return dSumOut;}
			set{dSumOut = value;}
		}

		 
		///<summary>
		///Property of the <see cref="cVATCode"/> class.
		///</summary>
		[DisplayPropertyCollectionAttribute(true)]
		[TypedCollectionAttribute(typeof(cCurrencyCode))]
		public double SumIn
		{
			get{return dSumIn;}
			set{dSumIn = value;}
		}


		 
		///<summary>
		///Property of the <see cref="cVATCode"/> class.
		///</summary>
		[DisplayPropertyCollectionAttribute(true)]
		[TypedCollectionAttribute(typeof(cCurrencyCode))]
		public double NetSumOut
		{
			get{return dNetSumOut;}
			set{dNetSumOut = value;}
		}

		 
		///<summary>
		///Property of the <see cref="cVATCode"/> class.
		///</summary>
		[DisplayPropertyCollectionAttribute(true)]
		[TypedCollectionAttribute(typeof(cCurrencyCode))]
		public double NetSumIn
		{
			get{return dNetSumIn;}
			set{dNetSumIn = value;}
		}

		/// <summary>
		/// True for the standard-rated code, VAT code 1.
		/// </summary>
		public bool IsStandard
		{
			get{return sCode == "1";}
		}
		#endregion

		#region Base class methods
		 

		/// <summary>
		/// Saves the VAT.
		/// </summary>
		public virtual int Save()
		{
			// Add record to Ledger Account Table
			try
			{
				QueryLibCodes.SaveVATCode(connectString,IsNew ,sCode,sDesc,nRate,dSumOut,dSumIn,dNetSumOut,dNetSumIn);
			}
			catch(Exception ex)
			{
				// The source is stamped with the time and the method so the queued exception shows
				// where it came from.
				ex.Source = DateTime.Now.ToShortDateString()  + " " + DateTime.Now.ToShortTimeString()  + " : BRAROZO.SME.Codes.cVatCode.Save()"; 
				this.AddMessage(ex);
				return -1;
			}
			// These flags are cleared and AfterSave fires only when the save succeeded. Save always
			// returns -1, so a failure shows only in the message queue.
			IsNew = false;
			HasChanged = false;
			if (AfterSave != null)
				AfterSave(this);
			return -1;
		}
	

		/// <summary>
		/// Refreshes.
		/// </summary>
		public virtual int Refresh()
		{
			return this.Refresh(null,null);
		}

		 
		/// <summary>
		/// Refreshes.
		/// </summary>
		public virtual int Refresh(OleDbConnection oleConnection,OleDbTransaction oleTransaction)
		{
			OleDbDataReader objReader;
			// The row is looked up by the current Code, so Code must be set before refreshing.
			objReader = QueryLibCodes.SelectVatCodes(connectString,oleConnection,oleTransaction,sCode);
			if (objReader != null)
			{
				// Only the first row is read. With no row, every field and IsNew keep their
				// values.
				if(objReader.Read())
				{
					sCode =objReader[Resource.Ledger.VatCode].ToString();
					sDesc = objReader[Resource.Ledger.Description].ToString();
					// double.Parse uses the current culture, and a DBNull column gives an empty
					// string, which throws.
					nRate = double.Parse(objReader[Resource.Ledger.Rate].ToString());
					dSumOut = double.Parse(objReader[Resource.Ledger.SumOut].ToString());
					dSumIn  =double.Parse(objReader[Resource.Ledger.SumIn].ToString());
					dNetSumOut = double.Parse(objReader[Resource.Ledger.NetSumOut].ToString());
					dNetSumIn = double.Parse(objReader[Resource.Ledger.NetSumIn].ToString());
					IsNew = false;
				}
				
			}
			if (objReader!=null && objReader.IsClosed == false)
				objReader.Close();
			return -1;
		}
	

		/// <summary>
		/// Deletes the VAT.
		/// </summary>
		public virtual int Delete()
		{
			// A BeforeDelete handler can set CancelDelete to veto the delete, which then returns
			// 0. This class never resets the flag, so it also vetoes later calls.
			if(BeforeDelete!= null)
				BeforeDelete(this);
			
			if (!bCancelDelete)
				return QueryLibCodes.DeleteVatCode(ConnectionBroker,Code);
			else
				return 0;
		}
		#endregion
		#region Interface Implementation
		 


		///<summary>
		///Implemetation of IEditableObject methods to <see cref="cVATCode"> cVATCode</see> class.
		///</summary>
		public override void EndEdit()
		{
			IsEditing = false;
			HasChanged = true;
		}

		 
		///<summary>
		///Implemetation of IEditableObject methods to <see cref="cVATCode"> cVATCode</see> class.
		///</summary>
		public override void CancelEdit()
		{
			// BeginEdit must have run first, or oldCode is null and this throws. Only Code,
			// Description and Rate are restored; the four sums keep any edited values.
			Code = oldCode.Code;
			Description = oldCode.Description;
			Rate = oldCode.Rate;
			IsEditing = false;
		}

		 
		///<summary>
		///Implemetation of IEditableObject methods to <see cref="cVATCode"> cVATCode</see> class.
		///</summary>
		public override void BeginEdit()
		{
			oldCode = new cVATCode();
			oldCode.Code = this.Code;
			oldCode.Description = this.Description;
			oldCode.Rate = this.Rate;
			IsEditing = true;
			// HasChanged is set as soon as editing begins, so even a cancelled edit is saved by
			// the list's Update.
			HasChanged = true;
		}

		#endregion 
		#endregion
	}


	#endregion

    #region cVATCodeList

    public class cVatCodeList : cSMEBindingList
	{
		#region Class Variables

		private cVATCode currentInstance;
		private string connectString  ="";
		#endregion
		#region Constructors
		public cVatCodeList() : base(typeof(cVATCode))
		{}
	
		#endregion
		#region Methods

		/// <summary>
		/// Populate this instance.
		/// </summary>
        public void Populate(bool SpareCodes,string connectBroker)
		{
			OleDbDataReader objReader;
			objReader = QueryLibCodes.SelectVATCodes(connectBroker,SpareCodes);
			// A fresh instance follows each Add, so list entries never share one object.
			cVATCode newVATCode = new cVATCode(connectBroker);
			connectString = connectBroker;
			// The list is emptied even when the query returns no reader.
			this.Clear();
			if(objReader != null)
			{
				while(objReader.Read())
				{
					newVATCode.Code = objReader[Resource.Ledger.VatCode].ToString();
					newVATCode.Description = objReader[Resource.Ledger.Description].ToString();
					newVATCode.Rate = double.Parse(objReader[Resource.Ledger.Rate].ToString());
					newVATCode.SumOut =double.Parse(objReader[Resource.Ledger.SumOut].ToString());
					newVATCode.SumIn = double.Parse(objReader[Resource.Ledger.SumIn].ToString());
					newVATCode.NetSumOut =double.Parse(objReader[Resource.Ledger.NetSumOut].ToString());
					newVATCode.NetSumIn = double.Parse(objReader[Resource.Ledger.NetSumIn].ToString());
					// Database rows are marked not new but changed, so a later Update saves every
					// loaded code back as an existing record.
					newVATCode.IsNew  = false;
					newVATCode.HasChanged  = true;
					this.Add(newVATCode);
					newVATCode = new cVATCode(connectBroker);
				}
			}
			if(objReader != null)
				if(objReader.IsClosed == false)
					objReader.Close();
		}

		/// <summary>
		/// Populate this instance.
		/// </summary>
		/// <param name="XmlFile">XmlFile.</param>
		public void Populate(string XmlFile,bool Defaults)
		{
			cVATCode newVATCode = new cVATCode();
			this.Clear();
			XmlNodeList nodes;
			string path = XmlFile;
			int nodeCount;
			if(File.Exists(path))
			{
				XmlDocument doc = new XmlDocument();
				// Resources referenced by the file, such as an external DTD, are not fetched.
				doc.XmlResolver = null;
				doc.Load(path);
				// Matches VATCode elements at any depth in the document.
				nodes = doc.GetElementsByTagName("VATCode");
				for (nodeCount=0; nodeCount<nodes.Count;nodeCount++)
				{
					newVATCode.SumOut = 0;
					newVATCode.SumIn = 0;

					newVATCode.IsNew = false;
					// Children are matched by position, not by name: Code first, Description
					// second, Rate third. A child whose name doesn't match leaves that field at
					// its default. With fewer than three child nodes, Item returns null and the
					// Name access throws. XML comments count as child nodes.
					if (nodes.Item(nodeCount).ChildNodes.Item(0).Name == "Code")
						newVATCode.Code = nodes.Item(nodeCount).ChildNodes.Item(0).InnerXml;
					
					if (nodes.Item(nodeCount).ChildNodes.Item(1).Name == "Description")
						newVATCode.Description = nodes.Item(nodeCount).ChildNodes.Item(1).InnerXml;

					if(nodes.Item(nodeCount).ChildNodes.Item(2).Name =="Rate")
						newVATCode.Rate = double.Parse(nodes.Item(nodeCount).ChildNodes.Item(2).InnerXml.ToString());
					
					// Each default ends up new and changed, so Update inserts every one.
					newVATCode.IsNew  = true;
					newVATCode.HasChanged  = true;
					this.Add(newVATCode);
					newVATCode = new cVATCode();
				}
			}
		}

		///<summary>
		/// Updates the instance.
		/// </summary>
		public override void Update()
		{
			// Each failure is caught inside that code's Save and queued on it, so the loop goes on
			// to the rest.
			for(int i = 0; i < this.Count;i++)
			{
				if(((cVATCode)this[i]).HasChanged)
				{
					if(((cVATCode)this[i]).ConnectionBroker =="")
						((cVATCode)this[i]).ConnectionBroker = this.ConnectionBroker;
					((cVATCode)this[i]).Save();
				}
			}
		}
		#endregion
		#region Class Properties
		public cVATCode Instance
		{
			get
			{
				// Built on first read with the connect string of the last database Populate, which
				// is empty before that.
				if(currentInstance == null)
					currentInstance = new cVATCode(connectString);

				return currentInstance;
			}
			set
			{
				currentInstance = value;
			}
		}
		#endregion

    }

    #endregion

}
