/// <summary>
/// Holds the base name for this assembly's string resources.
/// </summary>
internal class AssemblyRef
{
    public const string BaseResourceName = "Infragistics.Win.UltraWinDock.strings";

    public AssemblyRef()
    {
    }
}
