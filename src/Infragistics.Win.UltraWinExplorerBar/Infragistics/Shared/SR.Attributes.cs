namespace Infragistics.Shared
{
	using System;
	using System.ComponentModel;

	#region LocalizedCategoryAttribute class

	/// <summary>
	/// This attribute builds on the <see cref="CategoryAttribute"/>, simply forcing a lookup into the resources for 
	/// the category specified.
	/// </summary>
	[AttributeUsageAttribute(AttributeTargets.All)]
	internal sealed class LocalizedCategoryAttribute : CategoryAttribute
	{
		/// <summary>
		/// Provides a very simple implementation that force the resources to be 
		/// looked up for the specified string.
		/// </summary>
		/// <param name="category">The category name to be localized wrapped in parentheses.</param>
		public LocalizedCategoryAttribute( string category ) : base( category )
		{
		}
		
		/// <summary>
		/// Provides a very simple implementation that force the resources to be 
		/// looked up for the specified string.
		/// </summary>
		/// <param name="value">The category name, known to be wrapped in parentheses</param>
		/// <returns>The category name with its wrapping parentheses.</returns>
		protected override string GetLocalizedString( string value )
		{
			// The strings in the attributes should not be customized.
			// 
			value = SR.GetUncustomizedString( value );
			
			// The customizer is skipped, so the category shown never depends on strings customized
			// at run time.
			return value;
		}
	}

	#endregion // LocalizedCategoryAttribute class

	#region LocalizedDescriptionAttribute class

	/// <summary>
	/// This attribute builds on the <see cref="DescriptionAttribute"/>, providing a 
	/// lookup into the resource table for the appropriate value.
	/// </summary>
	[AttributeUsageAttribute(AttributeTargets.All)]
	internal sealed class LocalizedDescriptionAttribute : DescriptionAttribute		
	{
		/// <summary>
		/// The lookup runs only once, on the first read of Description. After that,
		/// DescriptionValue holds the looked-up text.
		/// </summary>
		private bool loaded = false;

		/// <summary>
		/// Constructs the LocalizedDescriptionAttribute
		/// </summary>
		/// <param name="description">The description to be localized.  This is expected to also be the resource key.</param>
		public LocalizedDescriptionAttribute( string description ) : base ( description )
		{
		}

		/// <summary>
		/// Returns the localized description attribute.
		/// </summary>
		///
		public override string Description
		{
			get 
			{
				if ( !this.loaded ) 
				{
					// The flag is set before the lookup, so the lookup is not attempted a second
					// time. A key missing from the table yields null, and that null is kept.
					this.loaded = true;

					// The strings in the attributes should not be customized.
					// 
					base.DescriptionValue = SR.GetUncustomizedString(base.Description);
				}

				// base.Description now returns the value stored in DescriptionValue rather than
				// the key.
				return base.Description;
			}
		}
	}

	#endregion // LocalizedDescriptionAttribute class

	#region LocalizedUltraPropertyPageAttribute class

	/// <summary>
	/// This attribute builds on the <see cref="UltraPropertyPageAttribute"/>, providing a 
	/// lookup into the resource table for the appropriate value for the property page caption.
	/// </summary>
	[AttributeUsageAttribute( AttributeTargets.Class, AllowMultiple=true )]
	internal sealed class LocalizedUltraPropertyPageAttribute : UltraPropertyPageAttribute
	{
		/// <summary>
		/// Constructs an UltraPropertyPageAttribute
		/// </summary>
		/// <param name="tabCaption">The localized caption of the page</param>
		/// <param name="ultraPropControlType">Type of the UltraPropPageControl displayed</param>
		public LocalizedUltraPropertyPageAttribute( string tabCaption, Type ultraPropControlType ) : base( tabCaption, ultraPropControlType )
		{
		}

		/// <summary>
		/// Constructs an UltraPropertyPageAttribute
		/// </summary>
		/// <param name="tabCaption">The localized caption of the page</param>
		/// <param name="ultraPropControlType">Fully qualified assembly name of the UltraPropPageControl displayed</param>
		public LocalizedUltraPropertyPageAttribute( string tabCaption, string ultraPropControlType ) : base( tabCaption, ultraPropControlType )
		{
		}

		/// <summary>
		/// Localized caption of the tab.
		/// </summary>
		public override string TabCaption 
		{
			get
			{
				// The strings in the attributes should not be customized.
				// 
				return SR.GetUncustomizedString( base.TabCaption );
			}
		}
	}

	#endregion // LocalizedUltraPropertyPageAttribute class
}
