/*
 * An attribute for classes that passes a component name to its base and reports a fixed list of
 * two product-info entries. The static constructor fills one shared array before any instance is
 * used, and GetLicensedWithProducts hands that same array to every caller.
 */
#region Using directives

using System;
using Infragistics.Shared;
using System.Security;
using System.Runtime.InteropServices;

#endregion // Using directives

namespace Infragistics.Win.UltraWinGrid.ExcelExport
{
    /// <summary>
	/// Custom license attribute, which has to be defined by
	/// all dynamically-notified components.  The constructor
	/// has to call the base class constructor passing in a
	/// unique version string for the component type.
	/// </summary>
	[AttributeUsage( AttributeTargets.Class )]
	internal sealed class UltraLicenseAttribute : UltraLicenseBaseAttribute
	{
        #region Static Fields

        /// <summary>
        /// One array is shared by every instance. It is set once in the static constructor, so all
        /// attributes return the same reference.
        /// </summary>
        private static UltraProductInfoBase[] products;

        #endregion Static Fields
		#region Constructor

        /// <summary>
        /// The component name goes unchanged to the base constructor, and no other state is set
        /// here.
        /// </summary>
        internal UltraLicenseAttribute(string componentName)
            : base(componentName)
        {

        }

		#endregion Constructor

        public override UltraProductInfoBase[] GetLicensedWithProducts()
        {
            // This returns the shared array itself rather than a copy, so changes a caller makes
            // would be seen by all instances.
            return UltraLicenseAttribute.products;
        }

        #region Static Constructor

        /// <summary>
        /// The runtime runs this once before the type is first used, so products is already filled
        /// when any instance method reads it.
        /// </summary>
        static UltraLicenseAttribute()
        {
            UltraLicenseAttribute.products = new UltraProductInfoBase[] {
                        new UltraProductInfo("UltraWinGrid", 
                                             "Infragistics.UltraWinGrid.NET",
                                             "3304", 
                                             new Guid("9908AACF-EEC4-4D89-951D-8D8DE6339A6C"), 
                                             true, 
                                             3, 
                                             1),
                        new UltraProductInfo("NetAdvantage 2004 Vol. 1", 
                                             "Infragistics.NET.Advantage",  
                                             "8409", 
                                             new Guid("2353EDA0-6995-4113-807F-9EB2D7E31649"), 
                                             true, 
                                             4, 
                                             1), };
        }

        #endregion Static Constructor
	}
}
