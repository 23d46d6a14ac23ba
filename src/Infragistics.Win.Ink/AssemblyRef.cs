/*
 * Declares an internal class whose only member is a constant resource base name.
 */
using Infragistics.Shared;
using Infragistics.Win;

internal class AssemblyRef
{		
	public const string BaseResourceName =	"Infragistics.Win.Ink.strings";
}
