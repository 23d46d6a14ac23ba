/*
 * Keeps a bindable list of stock units that is filled from the database or from an XML file.
 * Update saves the changed items after checking for duplicate names. Exceptions go into an
 * ExceptionQueue, and Message shows the most recent one. Instance hands out a lazily created unit
 * that shares the list's connection string.
 */
using System;
using System.Xml;
using System.Data.OleDb;
using System.IO;

namespace BRAROZO.SME.Codes
{
	public class cStockUnitList : cSMEBindingList
	{

		cStockUnit currentInstance;

		ExceptionQueue exQueue = new ExceptionQueue();
		string connectString = "";

		public cStockUnitList():base(typeof(cStockUnit)){}

		public string Message
		{
			get
			{
				// Gives the message of the last queued exception, or "" when the queue is empty.
				if(exQueue.Length>0)
					return exQueue[exQueue.Length-1].Message;
				return "";
			}
		}

		public ExceptionQueue MessageQueue
		{
			get{return exQueue;}
		}

		void MessageEnqueued(Exception ex)
		{
			Console.WriteLine(ex.Message);
		}

		public void AddMessage(Exception ex)
		{
			exQueue.Add(ex);
		}

		public void Populate(string connectBroker)
		{
			OleDbDataReader reader = QueryLibCodes.SelectStockUnits(connectBroker);
			cStockUnit code = new cStockUnit(connectBroker);
			connectString = connectBroker;

			Clear();

			if (reader != null)
				while (reader.Read())
				{
					code.Code = int.Parse(reader[Codes.Resource.Stock.UnitCode].ToString());
					code.Unit = reader[Resource.Stock.Unit].ToString();

					code.NewCode = false;

					code.IsNew = false;

					Add(code);
					code = new cStockUnit(connectBroker);
				}

			if (reader != null && !reader.IsClosed)
				reader.Close();
		}

		public void Populate(string XmlFile, bool Defaults)
		{

			cStockUnit code = new cStockUnit();
			Clear();

			if (File.Exists(XmlFile))
			{
				XmlDocument xmldoc = new XmlDocument();
				xmldoc.Load(XmlFile);

				// Each StockUnits element becomes one new, changed unit with code 0. Unit is read
				// only from the element's second child and only when that child is named Unit;
				// otherwise it stays "".
				XmlNodeList nodes = xmldoc.GetElementsByTagName("StockUnits");

				for (int i=0;i<nodes.Count;i++)
				{
					code.Code = 0;
					if(nodes.Item(i).ChildNodes.Item(1).Name == "Unit")
						code.Unit = nodes.Item(i).ChildNodes.Item(1).InnerXml;
					code.IsNew = true;
					code.HasChanged = true;
					Add(code);
					code = new cStockUnit();
				}
			}
		}

		public override void Update()
		{
			for (int i=0; i<this.Count; i++)
			{
				if (((cStockUnit)this[i]).HasChanged)
				{
					try
					{
						int nCount = 0;
						nCount = 0;

						foreach (object item in this)
						{
							// The item counts itself, so a count above 1 means another item has
							// the same trimmed name. For example, "Box" and " Box " give 2, and
							// the error is queued instead of saving.
							if (((cStockUnit)this[i]).Unit.Trim() == ((cStockUnit)item).Unit.Trim())
								nCount++;
						}

						if (nCount > 1)
							throw new Exception("Duplicate item entered");

						// Items built without a connection string, such as XML-loaded ones, take
						// the list's base ConnectionBroker.
						if (((cStockUnit)this[i]).ConnectionBroker == "")
							((cStockUnit)this[i]).ConnectionBroker = base.ConnectionBroker;

						// Blank units are skipped, and their HasChanged flag stays set.
						if (((cStockUnit)this[i]).Unit.Trim().Length > 0)
							((cStockUnit)this[i]).Save();
					}
					catch (Exception e)
					{
						AddMessage(e);
					}
				}
			}
		}

		public cStockUnit Instance
		{
			get
			{
				if(currentInstance == null)
					currentInstance = new cStockUnit(connectString);
				return currentInstance;
			}
			set
			{
				currentInstance = value;
			}
		}
	}
}
