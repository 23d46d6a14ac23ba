using System;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinSchedule.MonthViewSingle
{
    #region KeyActionMapping Class

    /// <summary>
    /// Encapsulates key-action mappings for an <see cref="UltraMonthViewSingle"/> control.
    /// </summary>
    public class KeyActionMapping : KeyActionMappingBase
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="KeyActionMapping"/> class.
        /// </summary>
        /// <param name="keyCode">Keyboard key code.</param>
        /// <param name="actionCode">Control action code.</param>
        /// <param name="stateDisallowed">Mask representing a disallowed state.</param>
        /// <param name="stateRequired">Mask representing a required state.</param>
        /// <param name="specialKeysDisallowed">Mask representing a disallowed special keys combination.</param>
        /// <param name="specialKeysRequired">Mask representing a required special keys combination.</param>
        public KeyActionMapping( Keys						keyCode, 
			                     UltraMonthViewSingleAction actionCode,
			                     UltraMonthViewSingleState  stateDisallowed,
			                     UltraMonthViewSingleState  stateRequired,
			                     SpecialKeys				specialKeysDisallowed, 
			                     SpecialKeys				specialKeysRequired) : base( keyCode, actionCode, (long)stateDisallowed, (long)stateRequired, specialKeysDisallowed, specialKeysRequired)
		{
		}

        /// <summary>
        /// Gets or sets the control action associated with the key code represented by this instance.
        /// </summary>
        /// <exception cref="ArgumentException">
        /// <b>Set:</b> If the supplied value is not of the proper enumeration.
        /// </exception>
        public UltraMonthViewSingleAction ActionCode
        {
            get { return (UltraMonthViewSingleAction)base.ActionCode; }
            set 
            {
                // Values outside the enum are rejected here; the base setter is never reached with
                // an undefined action.
                if (!Enum.IsDefined(typeof(UltraMonthViewSingleAction), value))
                    throw new ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_98"));

                base.ActionCode = value; 
            }
        }

        /// <summary>
        /// Gets or sets a mask representing a state of the control in which the
        /// action represented by this intance is not allowed to occur.
        /// </summary>
        public UltraMonthViewSingleState StateDisallowed
        {
            // StateDisallowed and StateRequired are stored as long in the base, so every state
            // flag must fit in a 64-bit mask.
            get { return (UltraMonthViewSingleState) base.StateDisallowed; }
            set { base.StateDisallowed = (long)value; }
        }

        /// <summary>
        /// Gets or sets a mask representing a state of the control in which the
        /// action represented by this intance is required to occur.
        /// </summary>
        public UltraMonthViewSingleState StateRequired
        {
            get { return (UltraMonthViewSingleState) base.StateRequired; }
            set { base.StateRequired = (long)value; }
        }
    }

    #endregion // KeyActionMapping Class
}
