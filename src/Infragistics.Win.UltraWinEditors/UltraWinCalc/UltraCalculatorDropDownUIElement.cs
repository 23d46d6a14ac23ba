namespace Infragistics.Win.UltraWinEditors.UltraWinCalc
{
	using Infragistics.Win;

	/// <summary>
	/// Summary description for UltraCalculatorDropDownUIElement.
	/// </summary>
	public class UltraCalculatorDropDownUIElement : EditorWithTextDropDownControlUIElementBase
	{
		#region UltraCalculatorDropDownUIElement

		/// <summary>
		/// Initializes a new <see cref="UltraCalculatorDropDownUIElement"/>
		/// </summary>
		/// <param name="control"></param>
		public UltraCalculatorDropDownUIElement( UltraCalculatorDropDown control ) : base( control )
		{
		}

		#endregion //UltraCalculatorDropDownUIElement
	}
}
