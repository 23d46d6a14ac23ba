/*
 * Assembly-level license attribute that names the single product this assembly is licensed with,
 * passing the component name to its base class.
 */
using System;
using System.Security.Cryptography;
using System.Runtime.InteropServices;
using Infragistics.Win.UltraWinChart.WinChartHelper.Shared;

namespace Infragistics.Win.UltraWinChart.WinChartHelper {
	[ System.AttributeUsage(AttributeTargets.Assembly, AllowMultiple= false ) ]
	internal sealed class UltraWinChartLicenseAttribute : UltraLicenseBaseAttribute 
	{
		/// <summary>
		/// One shared array, created once and returned as is by LicensedWithProducts.
		/// </summary>
		private static UltraProductInfoBase[] products = new UltraProductInfoBase[] 
			{
				new UltraProductInfo( "NetAdvantage Suite", "Infragistics.NET.Advantage", "8409", new Guid("{2353EDA0-6995-4113-807F-9EB2D7E31649}"), true, ProductType.WinFormsComponent, 4, 1 ) 
			};

		
		
		internal UltraWinChartLicenseAttribute(string componentName) : base(componentName) 
		{ 

		}

		public override Infragistics.Win.UltraWinChart.WinChartHelper.Shared.UltraProductInfoBase[] LicensedWithProducts
		{
			get
			{
				return products;
			}
		}

	}
}
