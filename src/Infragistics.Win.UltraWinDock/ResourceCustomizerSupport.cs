using Infragistics.Shared;

#region ResourceCustomizerLocator Class

internal class ResourceCustomizerLocator
{
	/// <summary>
	/// One customizer is created for the whole assembly, and every access through
	/// Resources.Customizer returns this same instance.
	/// </summary>
	internal static readonly ResourceCustomizer Customizer = new ResourceCustomizer();
}

#endregion // ResourceCustomizerLocator Class

namespace Infragistics.Win.UltraWinDock
{
	#region Resources Class

	/// <summary>
	/// Provides acccess to the string resource customizer object
	/// </summary>
	/// <remarks>
	/// <p class="body">This class is used for managing the string resources. Localization, the
	/// process of customizing applications for various cultures and regions, includes translating
	/// string resources into the language of the target culture. This process is simplified by
	/// using resource files that store these strings. When your application executes, the correct
	/// resource file is automatically loaded based on the current UI culture.
	/// </p>
	/// <p class="body">This class provides access to a instance of the <see cref="Infragistics.Shared.ResourceCustomizer"/> class used to maintain string resource customizations for this
	/// assembly.</p>
	/// </remarks>
	public class Resources
	{
		/// <summary>
		/// The private constructor prevents instances, so the class only offers static access.
		/// </summary>
		private Resources() {}

		// the instance of the customizer that can be used to customize the resources of this assembly
		/// <summary>
		/// Returns a <see cref="Infragistics.Shared.ResourceCustomizer"/> instance the component author can add custom
		/// resources to that will then be in scope for the 
		/// <see cref="Infragistics.Win.DesignTimeTextProvider"/> AND the GetString calls from 
		/// within the design-time UI and component.
		/// </summary>
		public static ResourceCustomizer Customizer
		{ 
			get 
			{ 
								
				// Customizations added here are shared by every reader of this customizer, because
				// it is a single static instance.
				return ResourceCustomizerLocator.Customizer; 
			}		
		}
	}
	#endregion // Resources Class
}
