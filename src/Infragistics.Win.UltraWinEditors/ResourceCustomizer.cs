using System.Drawing.Design;
using System.Resources;
using System.Windows.Forms;
using System.Security;
using System.Security.Permissions;
using Infragistics.Shared;


// This resource customizer is marked as internal so it won't get
// added to the designtime.
//
internal class ResourceCustomizerLocator
{
    /// <summary>
    /// One customizer instance per assembly. SR.GetStringHelper checks it before the embedded
    /// resources, so any string registered here overrides the shipped text for every caller.
    /// </summary>
    internal static readonly Infragistics.Shared.ResourceCustomizer Customizer = new Infragistics.Shared.ResourceCustomizer();
}

namespace Infragistics.Win.UltraWinEditors
{
    /// <summary>
    /// Exposes the shared ResourceCustomizer instance.
    /// </summary>
    /// <remarks>
    /// <p class="body">
    /// The <see cref="Infragistics.Shared.ResourceCustomizer"/> class allows you to specfy different strings contained within the assembly. Each 
    /// assembly's resource has a single ResourceCustomizer instance that can be returned using this property. 
    /// </p>
    /// </remarks>
    /// <seealso cref="Infragistics.Shared.ResourceCustomizer"/>
    public class Resources
    {
        /// <summary>
        /// Private constructor: the class only exposes the static Customizer and is never
        /// instantiated.
        /// </summary>
        private Resources()
        {
        }

        #region Customizer

        /// <summary>
        /// Returns the shared <see cref="Infragistics.Shared.ResourceCustomizer"/> instance for the assembly.
        /// </summary>
        /// <remarks>
        /// <p class="body">
        /// The <see cref="Infragistics.Shared.ResourceCustomizer"/> class has a collection of <see cref="System.Resources.ResourceManager"/> instances 
        /// that contain the desired string for a given key. When retrieving a string, it is passed to each ResourceManager instance in the Managers collection 
        /// in the order they were added until it finds one that contains the desired string.
        /// </p>
        /// </remarks>
        /// <seealso cref="Infragistics.Shared.ResourceCustomizer"/>        
        public static Infragistics.Shared.ResourceCustomizer Customizer
        {
            get
            {
                // Returns the same instance SR consults, so changes made through this property
                // affect all later GetString calls in the assembly.
                return ResourceCustomizerLocator.Customizer;
            }
        }

        #endregion //Customizer
    }
}
