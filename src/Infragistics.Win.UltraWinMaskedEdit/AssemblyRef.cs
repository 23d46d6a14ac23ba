/// <summary>
/// Holds a single compile-time constant giving the base resource name.
/// </summary>
internal class AssemblyRef
{
	public const string BaseResourceName = "Infragistics.Win.UltraWinMaskedEdit.strings";

	public AssemblyRef()
	{
	}
}
