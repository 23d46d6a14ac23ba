#region Using directives

using System;
using System.Windows.Forms;
using Infragistics.UltraChart.Resources;
using Infragistics.UltraChart.Core.Primitives;

#endregion // Using directives

namespace Infragistics.Win.UltraWinChart
{
	/// <summary>
	/// Signature of the action a repeater calls again and again while a button stays pressed, given
	/// the hit primitive, the interaction event and the mouse arguments.
	/// </summary>
	public delegate void RepeaterHandler( Primitive p, InteractionEvent ie, MouseEventArgs e );

	#region ICalculateDelay

	/// <summary>
	/// This interface returns the amount of time to wait before the repeated
	/// "Function" is called again. The time elapsed since repeating started
	/// is passed in.
	/// </summary>
	public interface ICalculateDelay
	{
		/// <summary>
		/// The argument is the time since repeating began, so the delay may shorten as a press
		/// lasts.
		/// </summary>
		int GetDelay( double timeElapsed );
	}

	#endregion // ICalculateDelay

	#region IRepeat

	/// <summary>
	/// This interface allows a control to repeat a function while <see cref="Repeating"/> is true,
	/// using the delay given by its <see cref="ICalculateDelay"/> class.
	/// </summary>
	public interface IRepeat : IDisposable
	{	
		bool Repeating{ get; set; }
		/// <summary>
		/// Held as a plain Delegate, so the type is not checked when the value is set.
		/// </summary>
		Delegate Function { get; set; }
		object[] Parameters { get; set; }
		ICalculateDelay DelayClass { get; set; }
	}

	#endregion // IRepeat
}
