/*
 * Class-level licensing attribute: it forwards a component name to its base and reports one shared
 * product list, built once in the static constructor, as the licensed products.
 */
#region Using directives

using System;

#endregion Using directives

namespace Infragistics.Win.Ink
{

	[AttributeUsageAttribute(System.AttributeTargets.Class, AllowMultiple = false)]
	internal sealed class UltraLicenseAttribute : Infragistics.Shared.UltraLicenseBaseAttribute
	{
		#region Private Data Members

		/// <summary>
		/// Static, so all instances share one array; the static constructor fills it before first
		/// use.
		/// </summary>
		private static Infragistics.Shared.UltraProductInfoBase[] products;

		#endregion //Private Data Members

		#region Constructor

		internal UltraLicenseAttribute( string componentName ) : base ( componentName )
		{
		}
		#endregion Constructor

		#region License Related

		/// <summary>
		/// Returns all the products covered by the us licensing scheme.
		/// </summary>
		public override Infragistics.Shared.UltraProductInfoBase[] GetLicensedWithProducts()
		{
			// Hands out that shared array itself, not a copy.
			return products;
		}
		#endregion License Related

		static UltraLicenseAttribute()
		{
			products= new Infragistics.Shared.UltraProductInfoBase[] 
			{
				new Infragistics.Shared.UltraProductInfo (
				"NetAdvantage 2004 Vol. 1",
				"Infragistics.NET.Advantage",
				"8409", 
				new System.Guid("{2353EDA0-6995-4113-807F-9EB2D7E31649}"), 
				true, 
				(byte)4,
				(byte)1)
			};
		}

	}

}
