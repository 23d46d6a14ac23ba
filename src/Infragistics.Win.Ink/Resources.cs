namespace Infragistics.Win.Ink
{
	/// <summary>
	/// Class containing runtime strings.
	/// </summary>
	/// <remarks>
	/// <p class="body">This class is provided for use with the ResourceCustomizer class to allow you to customize some or all the runtime strings that are used in the user interface.</p>
	/// <p class="body"></b>NOTE</b> The ResourceCustomizer class does not support error messages.</p>
	/// </remarks>
	/// <seealso cref="ResourceCustomizer"/>
	public class Resources
	{
		/// <summary>
		/// The Resource customizer from the shared resources file.
		/// </summary>
		public static Infragistics.Shared.ResourceCustomizer Customizer { get { return global::ResourceCustomizerLocator.Customizer; } }
	}
}
