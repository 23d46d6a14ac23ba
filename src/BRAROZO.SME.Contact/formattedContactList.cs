/*
 * Holds formattedContact objects and finds them by ContactID or by code, using a linear scan that
 * returns the first match. A successful lookup also becomes Instance; a miss returns null and
 * leaves Instance unchanged.
 */
using System.Data.OleDb;

namespace BRAROZO.SME.Contact
{
	/// <summary>
	/// Summary description for formattedContactList.
	/// </summary>
	public class formattedContactList:cSMEBindingList
	{
		private string connectString = "";
		private formattedContact currentInstance = new formattedContact("", null);
		
		
		public formattedContactList() : base(typeof(formattedContact))
		{
		}

		public void Add(formattedContact obj)
		{
			// The cast routes the call to the Add(object) overload instead of back into this
			// method.
			this.Add((object)obj);
		}

		public formattedContact Items(int ContactID)
		{
			for (int i=0; i<this.Count; i++)
				if (((formattedContact)this[i]).ContactID == ContactID)
				{
					currentInstance = (formattedContact)this[i];
					return (formattedContact)this[i];
				}
			return null;
		}
		
		public formattedContact this[string ContactCode]
		{
			get
			{
				for (int i=0; i<this.Count; i++)
					if (((formattedContact)this[i]).Code == ContactCode)
					{
						currentInstance = (formattedContact)this[i];
						return (formattedContact)this[i];
					}
				return null;
			}
		}

		public formattedContact Instance
		{
			set { currentInstance = value; }
			get { return currentInstance; }
		}
	}
}
