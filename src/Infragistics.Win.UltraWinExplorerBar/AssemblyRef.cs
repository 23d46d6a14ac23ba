/// <summary>
/// Holds the constant base name of this assembly's string resources.
/// </summary>
internal class AssemblyRef
{
	public const string BaseResourceName = "Infragistics.Win.UltraWinExplorerBar.strings";
}
