namespace Infragistics.Win.UltraWinEditors.UltraWinCalc
{
    using System;

	#region CalculatorDropDownStyle

	/// <summary>
	/// Enum
	/// </summary>
	public enum CalculatorDropDownStyle
	{
		/// <summary>
		/// Reset to zero
		/// </summary>
		ResetToZero = 0,

		/// <summary>
		/// keep current value of cell in calculator when dropped down
		/// </summary>
		KeepCurrentValue = 1
	}

	#endregion CalculatorDropDownStyle
}
