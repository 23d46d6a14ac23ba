#region Specified using directives.

using System;
using Infragistics.Shared;

#endregion Specified using directives.

namespace Infragistics.Win.UltraWinDock
{
    #region UltraLicenseAttribute

    /// <summary>
    /// Internal class you can add to your componenets to allow them to be validated
    /// </summary>
    /// <remarks>
    /// <para class="body">Basically, this will tell which products/namespaces and file
    /// names are used to validate the product licensing</para>
    /// </remarks>
    [AttributeUsageAttribute(AttributeTargets.Class)]
    internal sealed class UltraLicenseAttribute : Infragistics.Shared.UltraLicenseBaseAttribute
	{
		/// <summary>
		/// Built once in the static constructor and shared by every instance of the attribute.
		/// </summary>
		private static Infragistics.Shared.UltraProductInfoBase[] products;

		static UltraLicenseAttribute()
		{
			products = new Infragistics.Shared.UltraProductInfoBase[] 
			{
					new UltraProductInfo("UltraWinToolbars",
						System.String.Concat("Infragistics.UltraWinToolbars.NET"),
						"3703",
						new System.Guid("{44CDE099-C38C-4D95-9C60-8F735DFD41D6}"),
						true,
						(byte)2,
						(byte)1),

					new UltraProductInfo("NetAdvantage 2004 Vol. 1",
						System.String.Concat("Infragistics.NET.Advantage"),
						"8409",
						new System.Guid("{2353EDA0-6995-4113-807F-9EB2D7E31649}"),
						true,
						(byte)4,
						(byte)1),

			};
		
		}
    
        internal UltraLicenseAttribute( string componentName )
            : base( componentName )
        {
        }
    
        /// <summary>
        /// Returns the products this component is licensed with.
        /// </summary>
        /// <returns></returns>
        public override UltraProductInfoBase[] GetLicensedWithProducts()
        {
            // The same shared array is returned each time, so callers see one common instance.
            return products;
        }

    }
    #endregion
}
