using System.ComponentModel;


namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// This class extends ComponentConverter and reports that properties are not supported.
	/// </summary>
	[System.ComponentModel.EditorBrowsable( System.ComponentModel.EditorBrowsableState.Never )]
	public class CalendarLookConverter : ComponentConverter
	{
		#region CalendarLookConverter

		/// <summary>
		/// Constructs a new instance of the CalendarLookConverter class for the given type info.
		/// </summary>
		public CalendarLookConverter( ) : base( typeof( Infragistics.Win.UltraWinSchedule.UltraCalendarLook ) ) { }

		/// <summary>
		/// Returns whether this object supports properties, using the specified context.
		/// </summary>
		public override bool GetPropertiesSupported( ITypeDescriptorContext context )
		{
			// Returning false hides the look's properties from the designer's expandable property
			// grid, so the converter still names the type but exposes no sub-properties.
			return false;
		}

		#endregion // CalendarLookConverter
	}
}
