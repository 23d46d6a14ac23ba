#region Using directives

using System;
using Infragistics.Win;

#endregion Using directives

namespace Infragistics.Win.UltraWinMaskedEdit
{
	#region Mask Event Argument Classes

	/// <summary>
	/// Provides data for the MaskChanged event.
	/// </summary>
	[CLSCompliant(false)]
	public class MaskChangedEventArgs : EventArgs
	{
		#region Member Variables
		string		inputMask	= null;
		#endregion // Member Variables

		#region Constructor
		/// <summary>
		/// The string is kept exactly as passed, so InputMask is null when the caller passes null.
		/// </summary>
		internal MaskChangedEventArgs( string inputMask )
		{
			this.inputMask = inputMask;
		}
		#endregion // Constructor

		#region Properties

		#region InputMask
		/// <summary>
		/// Gets the input mask that has changed as a string.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// <b>InputMask</b> reflects the result of the <i>effective</i> input mask, i.e. 
		/// the expanded version of the <see cref="UltraMaskedEdit.InputMask"/> property value.</p>
		/// </remarks>
		public string InputMask
		{
			get { return this.inputMask; }
		}
		#endregion InputMask
		#endregion Properties
	}

	/// <summary>
	/// Provides data for the DataTypeChanged event.
	/// </summary>
	[CLSCompliant(false)]
	public class DataTypeChangedEventArgs : EventArgs
	{
		#region Member Variables

		/// <summary>
		/// AutoSense is only the field's starting value; the constructor always overwrites it with
		/// the value passed in.
		/// </summary>
		EditAsType	autoSensedType	= EditAsType.AutoSense;
		string		inputMask		= null;
		Type		objectType		= null;

		#endregion // Member Variables

		#region Constructor
		internal DataTypeChangedEventArgs( Type objectType, EditAsType autoSensedType, string inputMask )
		{
			this.autoSensedType = autoSensedType;
			this.objectType		= objectType;
			this.inputMask		= inputMask;
		}
		#endregion // Constructor

		#region Properties
		#region AutoSensedEditAsType
		/// <summary>
		/// Gets the type of the current auto-sensed type, as an
		/// EditAsType value.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		///	The data-type sensing algorithm used by the control  
		/// determines both the AutoSensedEditAsType and <see cref="AutoSenseObjectType"/> properties during 
		/// the processing of the <see cref="UltraMaskedEdit.DataType"/> property. The value of <b>AutoSensedEditAsType</b> 
		/// is the member of the <see cref="EditAsType"/> enumeration that has identified 
		/// the input value as the given type.</p>
		/// <p class="body">
		/// Valid settings for this property are the members of the
		/// EditAsType enumeration with the exception of the AutoSense
		/// value.
		/// </p>
		/// </remarks>
		public EditAsType AutoSensedEditAsType
		{
			get { return this.autoSensedType; }
		}
		#endregion AutoSensedEditAsType

		#region AutoSenseObjectType
		/// <summary>
		/// Gets the type of the current auto-sensed type.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// The data-type sensing algorithm used by the control  
		/// determines both the <see cref="AutoSensedEditAsType"/> and AutoSenseObjectType properties during 
		/// the processing of the <see cref="UltraMaskedEdit.DataType"/> property. The value of <b>AutoSenseObjectType</b> 
		/// represents the object type that was sensed.
		/// </p>
		/// <p class="body">
		/// Valid settings for this property are a
		/// system type and not a UltraWinMaskedEdit object.
		/// </p>
		/// </remarks>
		public System.Type AutoSenseObjectType
		{
			get { return this.objectType; }
		}
		#endregion DataType

		#region InputMask
		/// <summary>
		/// Gets or sets the input mask that has changed as a string.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// <b>InputMask</b> reflects the <i>effective</i> input mask, i.e. 
		/// the expanded version of the <see cref="UltraMaskedEdit.InputMask"/> property value.</p>
		/// </remarks>
		public string InputMask
		{
			get { return this.inputMask; }
			// This is the only setter on the class, so a handler can replace the mask reported
			// here while the sensed types stay read-only.
			set { this.inputMask = value; }
		}
		#endregion InputMask
		#endregion Properties
	}

	/// <summary>
	/// Provides data for the MaskValidationError event.
	/// </summary>
	[CLSCompliant(false)]
	public class MaskValidationErrorEventArgs : EventArgs
	{
		#region Member Variables
		private string message			= null;
		/// <summary>
		/// Defaults leave the entered data in place, beep, and keep focus; a handler changes only
		/// the behaviors it wants to alter.
		/// </summary>
		private bool revert				= false;
		private bool beep				= true;
		private bool retainFocus		= true;
		#endregion // Member Variables

		#region Constructor
		/// <summary>
		/// Revert, Beep and RetainFocus are not constructor arguments; they keep their defaults
		/// until a handler sets them.
		/// </summary>
		internal MaskValidationErrorEventArgs( string message )
		{
			this.message = message;
		}
		#endregion // Constructor

		#region Properties

		#region Revert
		/// <summary>
		/// Gets/sets a value indicating whether the data
		/// in the control should be reverted to its original state.
		/// </summary>
		public bool Revert
		{
			get { return this.revert; }
			set { this.revert = value; }
		}
		#endregion Revert

		#region Beep
		/// <summary>
		/// Gets/sets a value indicating whether the control should
		/// issue a system beep.
		/// </summary>
		public bool Beep
		{
			get { return this.beep; }
			set { this.beep = value; }
		}
		#endregion Beep

		#region RetainFocus
		/// <summary>
		/// Gets/sets a value indicating whether the control should
		/// retain focus rather than lose it.
		/// </summary>
		public bool RetainFocus
		{
			get { return this.retainFocus; }
			set { this.retainFocus = value; }
		}
		#endregion RetainFocus

		#region Message
		/// <summary>
		/// Gets a value indicating the message reported.
		/// </summary>
		public string Message
		{
			get 
			{ 
				// A null message is replaced by an empty string on first read and stored, so
				// callers never have to check Message for null.
				if ( this.message == null )
					this.message = String.Empty;

				return this.message; 
			}
		}
		#endregion Message
		#endregion // Properties
	}
	#endregion Mask Event Argument Classes
}
