using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing.Design;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Represents a key mapping for a key action.
	/// </summary>
	/// <seealso cref="UltraDayViewKeyActionMappings"/>
	/// <seealso cref="UltraDayViewKeyActionMappings.CopyTo(UltraDayViewKeyActionMapping[], int)"/>
	/// <seealso cref="UltraDayViewKeyActionMappings.GetEnumerator()"/>
	/// <seealso cref="UltraDayViewKeyActionMappings.LoadDefaultMappings()"/>
	public class UltraDayViewKeyActionMapping : KeyActionMappingBase
	{
		#region Constructors

		/// <summary>
		/// Creates a new strongly-typed instance of the <see cref="UltraDayViewKeyActionMapping"/> class
		/// using the supplied parameters.
		/// </summary>
		/// <seealso cref="UltraDayViewKeyActionMappings"/>
		public UltraDayViewKeyActionMapping( Keys keyCode, 
											 UltraDayViewAction actionCode, 
											 UltraDayViewState stateDisallowed, 
											 UltraDayViewState stateRequired, 
											 SpecialKeys specialKeysDisallowed, 
											 SpecialKeys specialKeysRequired ) :
			base( keyCode, actionCode, (long)stateDisallowed, (long)stateRequired, specialKeysDisallowed, specialKeysRequired )
		{
		}
		#endregion Constructors

		#region Interface Implementation

		#region Abstract Property Overrides

		#region ActionCode

		/// <summary>
		/// Gets or sets the value indicating the action to be performed when the associated key is pressed.
		/// </summary>
		/// <remarks>
		/// <p class="note">
		/// <b>Note:</b>
		/// Attempting to set this property to an undefined value will cause an exception to be thrown.
		/// </p>
		/// </remarks>
		public new UltraDayViewAction ActionCode
		{
			get	
			{	
				return (UltraDayViewAction)base.ActionCode;
			}
			set 
			{	
				// Undefined enum values are rejected because casting any long to
				// UltraDayViewAction would otherwise succeed without complaint.
				if (!Enum.IsDefined(typeof(UltraDayViewAction), value))
					throw new ArgumentException(Shared.SR.GetString("LE_ArgumentException_84"));

				base.ActionCode = value;
			}
		}
		#endregion ActionCode

		#region StateDisallowed

		/// <summary>
		/// Gets or sets the State of the UltraDayView Control that must not be true for the action to be performed.
		/// </summary>
		[ Editor( "Infragistics.Win.BitwiseEnumUITypeEditor, " + Infragistics.Shared.AssemblyRef.WIN, typeof( UITypeEditor ) )]
		public new UltraDayViewState StateDisallowed
		{
			// The base class stores states as long flags, so these casts must match the (long)
			// casts passed to the base constructor.
			get { return (UltraDayViewState)base.StateDisallowed; }
			set { base.StateDisallowed = (long)value;		     }
		}
		#endregion StateDisallowed

		#region StateRequired

		/// <summary>
		/// Gets or sets the state of the UltraDayView Control that must be true for the action to be performed.
		/// </summary>
		[ Editor( "Infragistics.Win.BitwiseEnumUITypeEditor, " + Infragistics.Shared.AssemblyRef.WIN, typeof( UITypeEditor ) )]
		public new UltraDayViewState StateRequired
		{
			get { return (UltraDayViewState)base.StateRequired; }
			set { base.StateRequired = (long)value; }
		}
		#endregion StateRequired		
		#endregion Abstract Property Overrides
		#endregion Interface Implementation
	}
}
