/*
 * Holds cTransaction objects in a binding list. Update saves each item whose HasChanged is true,
 * first giving any item with an empty ConnectionBroker the list's own connection string.
 */
using System.Data.OleDb;

namespace BRAROZO.SME.Invoice
{
	public class cTransactionList : cSMEBindingList
	{
		private string connectString = ""; 

		public cTransactionList() :base(typeof(cTransaction))
		{
		}

		public void Update()
		{
			for (int i = 0;i < this.Count;i++)
				if (((cTransaction)this[i]).HasChanged)
				{
					if (((cTransaction)this[i]).ConnectionBroker == "")
						((cTransaction)this[i]).ConnectionBroker = connectString;
					((cTransaction)this[i]).Save();
				}
		}
		public string ConnectionBroker 
		{
			get{return connectString;}
			set{connectString = value;}
		}

		private cTransaction currentInstance = null;
		public cTransaction Instance
		{
			get { return currentInstance; }
			set { currentInstance = value; }
		}

	}
}
