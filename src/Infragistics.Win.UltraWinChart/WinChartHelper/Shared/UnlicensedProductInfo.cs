/*
 * Product information that reports a licensed, non-expiring product needing no activation, with
 * "N/A" as expiration and empty key, company and user name. Both constructors pass the product
 * name, and optionally its type, to the base class.
 */
using System.ComponentModel;

namespace Infragistics.Win.UltraWinChart.WinChartHelper.Shared
{
	[ EditorBrowsable(EditorBrowsableState.Never) ]
	public sealed class UnlicensedProductInfo : UltraProductInfoBase
	{
		private string key = string.Empty;
		public UnlicensedProductInfo(string productName) : base(productName) { }
		public UnlicensedProductInfo(string productName, ProductType productType) : base(productName, productType) { }

		public override string Expiration
		{
			get
			{
				return "N/A";
			}
		}

		public override bool RequiresActivation
		{
			get
			{
				return false;
			}
		}

		public override LicenseStatus Status
		{
			get
			{
				return LicenseStatus.Licensed;
			}
		}

		public override string Key
		{
			get
			{
				return string.Empty;
			}
		}

		public override string CompanyName
		{
			get
			{
				return string.Empty;
			}
		}

		public override string UserName
		{
			get
			{
				return string.Empty;
			}
		}

		/// <summary>
		/// Accepts a null key or one equal to the key field, which is never reassigned after its
		/// initializer.
		/// </summary>
		protected internal override bool IsKeyValid(string key)
		{
			return key == null || key == this.key;
		}

		public override bool Expired
		{
			get
			{
				return false;
			}
		}
	}
}
