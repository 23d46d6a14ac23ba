using System;
using System.Collections;
using System.Xml;

namespace BRAROZO.SME.ClientSynch
{
	public partial class XMLImport
	{
		/// <summary>
		/// Fills a list from its element: each child element is rebuilt as an object of the type it
		/// names and added; a child that cannot be rebuilt is skipped.
		/// </summary>
		private object ConstructChildList(object childList, XmlNode listRoot)
		{
			foreach (XmlNode itemNode in listRoot.ChildNodes)
			{
				object item = BuildObject(itemNode, itemNode.Name);
				if (item != null)
					((IList)childList).Add(item);
			}
			return childList;
		}
	}
}
