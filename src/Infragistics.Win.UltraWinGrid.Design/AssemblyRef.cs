using System.Runtime.CompilerServices;
using System.Security.Permissions;

/// <summary>
/// Holds the base resource name used to look up localized strings for this assembly.
/// </summary>
internal class AssemblyRef
{
	// The the base resource name for the assembly.
	public const string BaseResourceName = "Infragistics.Win.UltraWinGrid.Design.strings";

}
