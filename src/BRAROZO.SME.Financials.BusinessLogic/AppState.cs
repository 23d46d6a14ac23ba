/*
 * Holds two static hashtables shared across the assembly; they stay null until some code assigns
 * them.
 */
using System.Collections;

internal class AppState
{
	internal static System.Collections.Hashtable Registry;
	internal static System.Collections.Hashtable Lookup;
}
