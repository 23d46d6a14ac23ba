using System;
using Infragistics.Shared; 
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Infragistics.Win;
using System.Globalization;
using Infragistics.Win.UltraWinEditors;

namespace Infragistics.Win.UltraWinEditors.UltraWinCalc
{
	/// <summary>
	/// Owner for the editor used by the UltraCalculatorDropDown control.
	/// </summary>
	public class UltraCalculatorDropDownOwnerInfo : EditorWithTextDropDownControlOwnerBase
	{
		private UltraCalculatorDropDown owner = null;

		/// <summary>
		/// Initializes a new UltraWinCalc.UltraCalculatorDropDownOwnerInfo
		/// </summary>
		/// <param name="owner"></param>
		public UltraCalculatorDropDownOwnerInfo( UltraCalculatorDropDown owner ) : base( owner )
		{
			this.owner = owner;
		} 

		/// <summary>
		/// Method returns the format used for the get/SetText methods during edit mode.
		/// </summary>
		/// <param name="ownerContext">Context passed to the owner during context calls.</param>
		/// <param name="format">Format used during get/set text to determine the string format.</param>
		/// <param name="provider">Format provider used during get/set text to determine the 
		/// Culture specific formatting.</param>
		public override void GetFormatInfo( object ownerContext,
			out string format, 
			out IFormatProvider provider )
		{
			format = null;
			provider = null;

			UltraCalculatorDropDown calc = this.owner;    
			// When both symbols are auto-detected, a null provider leaves formatting to the
			// default culture handling.
			if (calc.AutoDetectDecimalSymbol && calc.AutoDetectGroupSymbol)
			{
				provider = null;
				return;
			}
			else
			{
				// If the chosen symbols already match the current culture, the current culture is
				// used as it is and no copy is made.
				if( 
					( calc.DecimalSymbol == CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator ) &&
					( calc.GroupSymbol == CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator ) )
				{
					provider = CultureInfo.CurrentCulture;
					return;
				}
					//Group or Decimal differ from the current culture settings
				else
				{
					// A new CultureInfo built from the name is writable, so its separators can be
					// changed here without touching CultureInfo.CurrentCulture.
					IFormatProvider fProvider = new CultureInfo( CultureInfo.CurrentCulture.Name );
					if( !calc.AutoDetectDecimalSymbol || !calc.AutoDetectGroupSymbol )
					{
						NumberFormatInfo nfi = fProvider.GetFormat( typeof( NumberFormatInfo ) ) as NumberFormatInfo;
						// Only the symbols that are not auto-detected are overridden. The other
						// separator keeps the culture's value.
						if( nfi != null && !calc.AutoDetectDecimalSymbol )
							nfi.NumberDecimalSeparator = calc.DecimalSymbol;
						if( nfi != null && !calc.AutoDetectGroupSymbol )
							nfi.NumberGroupSeparator = calc.GroupSymbol;
					}
					provider = fProvider;
				}
			}
		}
	}
}
