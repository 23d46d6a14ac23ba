/*
 * Three assembly-wide static Hashtable fields, each null until assigned.
 */
using System.Collections;

internal class StaticTables
{
	internal static Hashtable FirstTable;
	internal static Hashtable SecondTable;
	internal static Hashtable ThirdTable;
}
