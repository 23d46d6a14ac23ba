using System;

namespace Infragistics.Win.Ink
{
	#region Delegates

	/// <summary>
	/// Delegate for handling the event that occurs before the PenInputPanel window is displayed.
	/// </summary>
	public delegate void PenInputPanelDroppingDownEventHandler(object sender, PenInputPanelDroppingDownEventArgs e);

	/// <summary>
	/// Delegate for handling the event that occurs after the PenInputPanel window is closed.
	/// </summary>
	public delegate void PenInputPanelClosedUpEventHandler(object sender, PenInputPanelClosedUpEventArgs e);

	#endregion // Delegates
}

namespace Infragistics.Win.Ink.PenInput
{

	#region PenInputPanelDroppingDownEventArgs

	/// <summary>
	/// Event arguments for the <see cref="PenInputPanelDroppingDownEventHandler"/> delegate.
	/// </summary>
	public class PenInputPanelDroppingDownEventArgs : EventArgs
	{
		#region Private Members

		/// <summary>
		/// Stored in screen coordinates, not relative to the edited control.
		/// </summary>
		private System.Drawing.Point location;

		#endregion // Private Members

		#region Constructor

		/// <summary>
		/// Initializes a new instance of <see cref="PenInputPanelDroppingDownEventArgs"/>.
		/// </summary>
		/// <param name="location">The location of where the PenInputPanel window is about to be displayed.</param>
		public PenInputPanelDroppingDownEventArgs( System.Drawing.Point location )
		{
			// Point is a value type, so the caller's later changes to its own variable do not
			// reach this instance.
			this.location = location;
		}

		#endregion // Constructor

		#region Location

		/// <summary>
		/// The drop location of the PenInputPanel window in screen co-ordinates.
		/// </summary>
		public System.Drawing.Point Location
		{
			get
			{
				return this.location;
			}
			// Settable so a handler can move the panel before it appears; the raiser must read
			// Location back after the event returns for a change to take effect.
			set
			{
				this.location = value;
			}
		}
		#endregion // Location
	}
	
	#endregion // PenInputPanelDroppingDownEventArgs

	#region PenInputPanelClosedUpEventArgs

	/// <summary>
	/// Event arguments for the <see cref="PenInputPanelClosedUpEventHandler"/> delegate.
	/// </summary>
	public class PenInputPanelClosedUpEventArgs : EventArgs
	{
		#region Constructor

		/// <summary>
		/// Initializes a new instance of <see cref="PenInputPanelClosedUpEventArgs"/>.
		/// </summary>
		public PenInputPanelClosedUpEventArgs()
		{
		}

		#endregion // Constructor
	}

	#endregion // PenInputPanelClosedUpEventArgs
}
