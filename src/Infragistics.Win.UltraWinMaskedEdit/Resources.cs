using Infragistics.Shared;
using System.Runtime.InteropServices;


/// <summary>
/// Holds one customizer instance per assembly, created when the type is first used.
/// </summary>
internal class ResourceCustomizerLocator
{
	internal static readonly Infragistics.Shared.ResourceCustomizer Customizer = new Infragistics.Shared.ResourceCustomizer();
}

namespace Infragistics.Win.UltraWinMaskedEdit
{
	/// <summary>
	/// An API that allows you to customize ResourceStrings within your application
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public sealed class Resources
	{
		/// <summary>
		/// The private constructor prevents instantiation, so the class only exposes the static
		/// Customizer.
		/// </summary>
		private Resources() { }

		/// <summary>
		/// Accesses the Shared.ResourceCustomizer object for this assembly.
		/// </summary>
		public static Infragistics.Shared.ResourceCustomizer Customizer 
		{
			get 
			{
				return ResourceCustomizerLocator.Customizer;
			}
		}
	}
}
