namespace Infragistics.Win.UltraWinEditors.UltraWinCalc
{
	using System;
	using System.Windows.Forms;
	using Infragistics.Shared;
	using Infragistics.Win;


	#region BeforeButtonClickedEventHandler

	/// <summary>
	/// Delegate for OnBeforeButtonClickedEventArgs
	/// </summary>
	public delegate void BeforeButtonClickedEventHandler( object sender, OnBeforeButtonClickedEventArgs e );

	#endregion BeforeButtonClickedEventHandler

	#region BeforeCalculateImmediateEventHandler
	/// <summary>
	/// Delegate for OnCalculateImmediateEventArgs
	/// </summary>
	public delegate void BeforeCalculateImmediateEventHandler( object sender, OnCalculateImmediateEventArgs e );

	#endregion BeforeCalculateImmediateEventHandler

	#region BeforeCalculatePendingEventHandler

	/// <summary>
	/// Delegate for OnCalculatePendingEventArgs
	/// </summary>
	public delegate void BeforeCalculatePendingEventHandler( object sender, OnCalculatePendingEventArgs e );

	#endregion BeforeCalculatePendingEventHandler

	#region BeforeDefaultCalculationFailEventHandler

	/// <summary>
	/// Delegate for OnDefaultCalculationFailEventArgs
	/// </summary>
	public delegate void BeforeDefaultCalculationFailEventHandler( object sender, OnDefaultCalculationFailEventArgs e );

	#endregion BeforeDefaultCalculationFailEventHandler

}
