#pragma warning disable 1591

namespace Infragistics.Win.UltraWinMaskedEdit
{
	using System;
	using System.ComponentModel;
	using Infragistics.Shared;

	/// <summary>
	/// Identifies the events the control raises. The members take implicit values in declaration
	/// order, so inserting or reordering one shifts every later value.
	/// </summary>
	public enum EventIds
	{
		MaskChanged,
		DataTypeChanged,
		TextChanged,
		InvalidChar,
		InvalidOperation,
		MaskValidationError,
		ValueChanged,
		/// <summary>
		/// Marks the highest id so callers can size tables by it. It must be moved whenever an
		/// event is appended after ValueChanged.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		LastEventId = ValueChanged
	}
}


namespace Infragistics.Win.UltraWinMaskedEdit
{
	using System;
	using Infragistics.Shared;

	/// <summary>
	/// Determines the data type used for display in a masked edit control when using the AutoSense 
	/// mode
	/// </summary>
	public enum EditAsType
	{
		/// <summary>
		/// [default] Indicates the Control will set display the value of the control in the same 
		/// format as the last time the Text property was set.
		/// </summary>
		AutoSense,

		/// <summary>
		/// Indicates the useage of the Mask property specified by the developer.
		/// </summary>
		UseSpecifiedMask,
		/// <summary>
		/// Indicates the display value of the control will be formatted as a Currency
		/// </summary>
		Currency,
		/// <summary>
		/// Indicates the display value of the control will be formatted as a Date
		/// </summary>
		Date,

		/// <summary>
		/// Indicates the display value of the control will be formatted as a Date and Time
		/// </summary>
		DateTime,

		/// <summary>
		/// Indicates the display value of the control will be formatted as an Integer
		/// </summary>
		Integer,

		/// <summary>
		/// Indicates the display value of the control will be formatted as a String.  This will
		/// generate a mask within the control changing numbers and letters to lowercase 'C'
		/// </summary>
		String,

		/// <summary>
		/// Indicates th display value of the control will be formatted as a Double
		/// </summary>
		Double,

		/// <summary>
		/// Indicates the display value of the control will be formatted as Time
		/// </summary>
		Time,

		/// <summary>
		/// Indicates the display value of the control will be formatted as a Long
		/// </summary>
		Long = 11
	}
}
#pragma warning restore 1591
