namespace Infragistics.Win.UltraWinSchedule
{
	using System;
	using Infragistics.Shared;

	/// <summary>
	/// The UltraLicenseAttribute class.
	/// </summary>
	// This attribute is specified on each class.
	//
	[AttributeUsage( AttributeTargets.Class )]
	internal sealed class UltraLicenseAttribute : Infragistics.Shared.UltraLicenseBaseAttribute
	{
		/// <summary>
		/// Constructor for the UltraLicenseAttribute
		/// </summary>
		/// <param name="componentName">UltraLicenseAttribute instance is declared for.</param>
		internal UltraLicenseAttribute( string componentName ):base( componentName )
		{
		}

		/// <summary>
		/// Built once per type and shared by every attribute instance.
		/// </summary>
		private static Infragistics.Shared.UltraProductInfoBase [] products  = new Infragistics.Shared.UltraProductInfoBase [] { 
								//prod.name       assembly name prod code key                                        isUlt beta,final
								new Infragistics.Shared.UltraProductInfo ( "UltraWinSchedule",    "Infragistics.UltraWinSchedule.NET", "3402", new Guid("{5E65D127-6EB7-48B4-AB37-B42C3434B771}"), true,  1, 1 ),
								new Infragistics.Shared.UltraProductInfo ( "NetAdvantage 2004 Vol. 1",    "Infragistics.NET.Advantage", "8409", new Guid("{2353EDA0-6995-4113-807F-9EB2D7E31649}"), true,  4, 1 ),
							};
		/// <summary>
		/// Returns the products this component is licensed with.
		/// </summary>
		/// <returns>Array of products that are licensed.</returns>
		public override UltraProductInfoBase[] GetLicensedWithProducts()
		{
			// Returns the shared static array itself, so any change a caller makes to it affects
			// all later calls.
			return products;
		}
	}
}
