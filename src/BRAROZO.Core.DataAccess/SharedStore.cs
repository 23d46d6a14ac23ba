using System;
using System.Collections;

namespace BRAROZO.Core.DataAccess
{
	/// <summary>
	/// Process-wide store for lookups built once, such as the type mappings of Catalogue.GetDBType.
	/// </summary>
	internal class SharedStore
	{
		public static Hashtable SharedEntries;
	}
}
