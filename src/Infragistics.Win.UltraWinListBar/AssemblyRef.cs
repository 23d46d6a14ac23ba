/// <summary>
/// Holds the base name under which this assembly's localized string resources are looked up.
/// </summary>
internal class AssemblyRef
{
	public const string BaseResourceName = "Infragistics.Win.UltraWinListBar.strings";
}
