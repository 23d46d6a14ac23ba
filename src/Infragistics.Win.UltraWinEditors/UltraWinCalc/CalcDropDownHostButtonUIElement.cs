using Infragistics.Win;
namespace Infragistics.Win.UltraWinEditors.UltraWinCalc
{
	/// <summary>
	/// Calc drop down host control ui element.
	/// </summary>
	public class CalcDropDownHostButtonUIElement : ButtonUIElement
	{
		/// <summary>
		/// Defaults to OK, but the constructor always overwrites it with the type it is given.
		/// </summary>
		private CalcDropDownHostButtonType dropDownHostButtonType = CalcDropDownHostButtonType.OK;

		/// <summary>
		/// Initializes a new instance of the <see cref="CalcDropDownHostButtonUIElement"/> class.
		/// </summary>
		/// <param name="element">Parent ui element.</param>
		/// <param name="type">Button type</param>
		public CalcDropDownHostButtonUIElement(CalcDropDownHostUIElement element, CalcDropDownHostButtonType type)
			: base(element)
		{
			this.dropDownHostButtonType = type;
		}

		#region InitAppearance

		/// <summary>
		/// Initializes the calc dropdown host control appearance
		/// </summary>
		/// <param name="appearance">the appearance of the calc dropdown host control</param>
		/// <param name="requestedProps">specifies which properties should be resolved.</param>
		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			// OK and Cancel take their appearance from the host control's per-button settings; any
			// other type falls through to the base button appearance.
			if (this.dropDownHostButtonType == CalcDropDownHostButtonType.OK)
			{
				this.CalcDropDownHostUIElement.CalcDropDownHost.ResolveOkButtonAppearance(ref appearance, ref requestedProps);
				return;
			}

			if (this.dropDownHostButtonType == CalcDropDownHostButtonType.Cancel)
			{
				this.CalcDropDownHostUIElement.CalcDropDownHost.ResolveCancelButtonAppearance(ref appearance, ref requestedProps);
				return;
			}

			base.InitAppearance(ref appearance, ref requestedProps);
		}

		#endregion // InitAppearance

		#region Privates

		/// <summary>
		/// returns the calc drop down host ui element for this class.
		/// </summary>
		private CalcDropDownHostUIElement CalcDropDownHostUIElement
		{
			get
			{
				// Null if the parent element is not a CalcDropDownHostUIElement, in which case
				// InitAppearance throws for OK and Cancel buttons.
				return this.parentElement as CalcDropDownHostUIElement;
			}
		}

		#endregion Privates
	}
}
