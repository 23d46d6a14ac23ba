namespace Infragistics.Win.UltraWinEditors.UltraWinCalc
{
    using System;
    using System.ComponentModel;
    using System.Windows.Forms;
    using Infragistics.Shared;
    using Infragistics.Win;

	/// <summary>
	/// Enum
	/// </summary>
    public enum CalcDropDownHostButtonType
    {
        /// <summary>
        /// OK
        /// </summary>
        OK,

        /// <summary>
        /// Cancel
        /// </summary>
        Cancel,
    }
    
	/// <summary>
	/// Enum
	/// </summary>
	[Browsable( false )]
	[EditorBrowsable( EditorBrowsableState.Never )]
	public enum CaclulatorDropDownStyle
    {
        /// <summary>
        /// Reset Calculator to zero
        /// </summary>
        ResetToZero = 0,

        /// <summary>
        /// Keep current value of cell in calculator when dropped down.
        /// </summary>
        KeepCurrentValue = 1
    }
}
