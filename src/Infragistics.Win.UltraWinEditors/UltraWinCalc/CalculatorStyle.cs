namespace Infragistics.Win.UltraWinEditors.UltraWinCalc
{
	using System;
	using System.Windows.Forms;
	using System.Drawing.Design;
	using Infragistics.Shared;
	using Infragistics.Win.UltraWinEditors;
	using Infragistics.Win;

	#region CalculatorStyle

	/// <summary>
	/// Enum
	/// </summary>
	public enum CalculatorStyle
	{
		/// <summary>
		/// Simple General Style
		/// </summary>
		Basic

	}

	#endregion CalculatorStyle

}
