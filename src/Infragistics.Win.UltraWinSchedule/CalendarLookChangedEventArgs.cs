using System;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Event arguments used when a UltraCalendarLook is modified
	/// </summary>
	public class CalendarLookChangedEventArgs : EventArgs
	{
		#region Private Methods

        /// <summary>
        /// The region label says Methods, but this is the only field.
        /// </summary>
        private PropChangeInfo propChangeInfo;
 
        #endregion Private Methods
 
        #region Constructor
        
		/// <summary>
		/// Initializes a new instance of CalendarLookChangedEventArgs class.
		/// </summary>
		/// <param name="propChangeInfo">Identifies the properties of the object which have been changed. 
		/// This property value contains more details about the object change than can be retrieved by synthesizing individual events.</param>
        internal CalendarLookChangedEventArgs( PropChangeInfo propChangeInfo )
        {
            // Internal constructor, so only this assembly raises the event; the value is stored
            // without a null check.
            this.propChangeInfo = propChangeInfo;
        }
        #endregion Constructor
        #region Properties
        
		/// <summary>
		/// Returns the property change object for this event notification.
		/// </summary>
		public PropChangeInfo PropChangeInfo 
        {	
			get	
			{	
				// This is the same instance passed to the constructor.
				return this.propChangeInfo; 
			}
		}
 
        #endregion Properties
	}
}
