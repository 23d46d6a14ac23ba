/// <summary>
/// Static tables shared across the process; XMLImport fills TypeCodeLookup on first use with
/// entries that map type names to codes.
/// </summary>
internal class LookupTables
{
	internal static System.Collections.Hashtable CacheTableOne;
	internal static System.Collections.Hashtable CacheTableTwo;
	internal static System.Collections.Hashtable TypeCodeLookup;
}
