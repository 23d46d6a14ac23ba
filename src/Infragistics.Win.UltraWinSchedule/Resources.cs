using Infragistics.Shared;


namespace Infragistics.Win.UltraWinSchedule
{
    /// <summary>
    /// Summary description for Resources.
    /// </summary>
    public class Resources
    {
        private Resources()
        {
        }


        /// <summary>
		/// Returns the <see cref="ResourceCustomizer"/> for the scheduling controls.
        /// </summary>
		public static ResourceCustomizer Customizer 
        {
            get
            {
		        // Every caller shares the one customizer held by ResourceCustomizerLocator.
		        return ResourceCustomizerLocator.Customizer;
            }
        }
}
}


/// <summary>
/// Provides helper functionality for the ResourceCustomizer class
/// </summary>
internal class ResourceCustomizerLocator
{
	/// <summary>
	/// The singleton instance locator for the ResourceCustomizer
	/// </summary>
    internal static readonly Infragistics.Shared.ResourceCustomizer Customizer = new Infragistics.Shared.ResourceCustomizer();
}
