/*
 * Exposes the single shared ResourceCustomizer, which SR checks before its resource table when
 * customized strings are allowed.
 */
namespace Infragistics.Win.UltraWinExplorerBar
{
	public class Resources
	{
		public static Infragistics.Shared.ResourceCustomizer Customizer
		{
			get { return ResourceCustomizerLocator.Customizer; }
		}
	}
}

internal class ResourceCustomizerLocator
{
	internal static readonly Infragistics.Shared.ResourceCustomizer Customizer = new Infragistics.Shared.ResourceCustomizer();
}
