namespace Infragistics.Win.UltraWinEditors.UltraWinCalc
{
	using System.Windows.Forms;
	using Infragistics.Shared;
	using Infragistics.Win;

	#region CalculatorButtonEventHandler

	/// <summary>
	/// Delegates for CalculatorButtonEventArgs
	/// </summary>
	public delegate void CalculatorButtonEventHandler( object sender, CalculatorButtonEventArgs e );

	#endregion CalculatorButtonEventHandler

}
