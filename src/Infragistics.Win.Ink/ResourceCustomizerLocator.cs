using Infragistics.Shared;

#region ResourceCustomizerLocator -- Class used to avoid problems with security restrictions on static constructors
/// <summary>
/// Class used to avoid problems with security restrictions on static constructors.
/// </summary>
class ResourceCustomizerLocator
{
	/// <summary>
	/// The ResourceCustomizer instance for this instance.
	/// </summary>
	internal static readonly ResourceCustomizer Customizer = new ResourceCustomizer( );
}
#endregion ResourceCustomizerLocator -- Class used to avoid problems with security restrictions on static constructors
