using System;
using Infragistics.Shared;
using Infragistics.Win;


namespace Infragistics.Win.UltraWinTabbedMdi
{
    /// <summary>
    /// Constructs the validator attribute for the UltraWinTabbedMdi base class.
    /// </summary>
    /// <seealso cref="Infragistics.Shared.UltraLicenseBaseAttribute"/>
    [AttributeUsage(AttributeTargets.Class)]
    internal	sealed class	UltraLicenseAttribute : UltraLicenseBaseAttribute
	{
		/// <summary>
		/// The component name is passed unchanged to the base license attribute.
		/// </summary>
		internal UltraLicenseAttribute(string componentName) : base(componentName)
		{
		}

		/// <summary>
		/// A static table that every instance of this attribute shares. Each entry holds its
		/// product data exactly as given.
		/// </summary>
		private static UltraProductInfoBase[] products = new UltraProductInfoBase[] 
		{ 
			new UltraProductInfo("UltraWinToolbars", "Infragistics.UltraWinToolbars.NET", "3703", new Guid("{44CDE099-C38C-4D95-9C60-8F735DFD41D6}"), true, 2, 1), 
			new UltraProductInfo("NetAdvantage 2004 Vol. 1", "Infragistics.NET.Advantage", "8409", new Guid("{2353EDA0-6995-4113-807F-9EB2D7E31649}"), true, 4, 1)
		};
	
		#region Base Class Overrides

		#region GetLicensedWithProducts

		/// <summary>
		/// Returns an array of <see cref="Infragistics.Shared.UltraProductInfoBase"/> for the products this licensed component is licensed with.
		/// </summary>
		/// <returns></returns>
		public override UltraProductInfoBase[] GetLicensedWithProducts()
		{
			// Returns the shared array itself, not a copy, so any change made through it affects
			// every caller.
			return products;
		}

		#endregion //GetLicensedWithProducts

		#endregion Base Class Overrides
	}
}
