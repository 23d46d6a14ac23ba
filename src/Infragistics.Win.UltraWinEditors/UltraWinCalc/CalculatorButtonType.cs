namespace Infragistics.Win.UltraWinEditors.UltraWinCalc
{
	#region CalculatorButtonType
	/// <summary>
	/// Determines how the button will behave on click.
	/// </summary>
	public enum CalculatorButtonType
	{
		/// <summary>
		/// Will append the value of the button to the decimal count of the calculator. Will also add or subtract the values of the buttons 
		/// of any pending operator buttons and the decimal count. 
		/// </summary>
		Numeric,

		/// <summary>
		/// This button will not add the buttons value to the calculator count.  It will fire an event and take what ever action is directed
		/// in the subscribing method. 
		/// </summary>
		ActionButton,

		/// <summary>
		/// An operator directly adds or subtracts the value of its button to the calculator count.  
		/// </summary>
		Operator,

		/// <summary>
		/// This will perform the operation immediately regardless of whether an operation is pending, and clear the current value.
		/// <seealso cref="UltraWinCalc.OnCalculateImmediateEventArgs"/>
		/// </summary>
		OperatorImmediateAction,

		/// <summary>
		/// Calculate the calculations under the set operator button scenario of this button and the preceding button(s) through to 
		/// pending operations.  
		/// </summary>
		OperatorPerformImmediateThenPendingCalculations,

		/// <summary>
		/// A pending operation is waiting the addition or subtraction of new value before an immediate calculation is finalized.
		/// </summary>
		OperatorPerformPendingCalculations
	}
	#endregion CalculatorButtonType

}
