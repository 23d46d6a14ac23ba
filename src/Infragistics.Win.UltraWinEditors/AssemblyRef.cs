/// <summary>
/// Holds one constant, the base name of a string resource set.
/// </summary>
internal class AssemblyRef
{
	public const string BaseResourceName = "Infragistics.Win.UltraWinEditors.strings";
}
