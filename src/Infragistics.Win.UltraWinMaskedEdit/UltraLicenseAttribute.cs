/*
 * Marks a class with a license attribute whose list of licensing products is a fixed static array,
 * built once when the type initializes. The constructor only passes the component name on to the
 * base attribute.
 */
using System;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinMaskedEdit
{
	[AttributeUsageAttribute( AttributeTargets.Class )]
	internal sealed class UltraLicenseAttribute : UltraLicenseBaseAttribute
	{		
		private static UltraProductInfoBase[] products = new UltraProductInfoBase[]
		{
			new UltraProductInfo("UltraWinGrid", "Infragistics.UltraWinGrid.NET", "3304", new Guid("{9908AACF-EEC4-4D89-951D-8D8DE6339A6C}"), true, 3, 1),
			new UltraProductInfo("NetAdvantage 2004 Vol. 1", "Infragistics.NET.Advantage", "8409", new Guid("{2353EDA0-6995-4113-807F-9EB2D7E31649}"), true, 4, 1 ),
		};

		#region Constructor
		internal UltraLicenseAttribute (string componentName) : base(componentName) {}
		#endregion //Constructor
		
		#region GetLicensedWithProducts

		/// <summary>
		/// Returns a list of product(s) which this control may be licensed with.
		/// </summary>
		public override 
		UltraProductInfoBase [] GetLicensedWithProducts() 
		{
			// Returns the shared array itself, so every caller sees the same two entries.
			return products; 
		}
		#endregion //GetLicensedWithProducts
	}
}
