using System.Collections;
using System.Windows.Forms;


namespace Infragistics.Win.Ink
{
	/// <summary>
	/// Represents a group of buttons such that only one can be in the down state at a time.
	/// </summary>
	public class StateButtonGroup
	{
		// =======
		// members
		// =======
		//
		private bool			allowAllUp			= false;
		/// <summary>
		/// Created lazily by the Buttons property, so IsMemberOfGroup and SyncButtons throw if they
		/// run before Buttons has been read.
		/// </summary>
		private ArrayList		buttons				= null;
		/// <summary>
		/// Set only while SyncButtons is changing other buttons, so state change handlers can tell
		/// a sync-driven uncheck from a user click.
		/// </summary>
		private bool			buttonSyncInProgress	= false;



		// ============
		// constructors
		// ============
		//

		/// <summary>
		/// Public constructor
		/// </summary>
		public StateButtonGroup()
		{
			// Assigns the field to itself, so the default constructor leaves allowAllUp false.
			allowAllUp = this.allowAllUp;
		}

		/// <summary>
		/// Public constructor
		/// </summary>
		/// <param name="allowAllUp"></param>
		public StateButtonGroup( bool allowAllUp )
		{
			this.allowAllUp = allowAllUp;
		}



		// ===============
		// internal stuff
		// ===============
		//
		internal bool AllowAllUp		{ get { return this.allowAllUp; }
												set { this.allowAllUp = value; }  }
		internal ArrayList Buttons
		{
			get
			{
				if ( this.buttons == null )
				{
					this.buttons = new ArrayList(3);
				}

				return this.buttons;
			}
		}
		internal bool ButtonSyncInProgress { get { return this.buttonSyncInProgress; } }

		internal bool CanClickButton( ButtonUIElementBase buttonElementClicked )
		{		
			// Buttons outside the group are never clickable through this check.
			if ( IsMemberOfGroup(buttonElementClicked) == false )
				return false;

            // The checked button in this group cannot be toggled off by clicking it
            // unless all buttons are allowed to be up.
            if ( buttonElementClicked.CheckState == CheckState.Checked && false == this.allowAllUp )
                return false;

			return true;
		}

		internal bool IsMemberOfGroup( ButtonUIElementBase buttonElement )
		{
			// search for the buttonElement in the buttons collection
			for ( int i = 0; i < this.buttons.Count; i++ )
			{
				ButtonUIElementBase aButtonElement = this.buttons[ i ] as ButtonUIElementBase;

				if ( aButtonElement == buttonElement )
				{
					return true;
				}
			}

			return false;
		}

		internal void SyncButtons( ButtonUIElementBase buttonElementClicked )
		{		
			// check to see if the elementBeingClicked is a part of this group
			if ( IsMemberOfGroup( buttonElementClicked ) == false )
				return;


			// flag that a sync is in progress while the other buttons are updated
			try
			{
				// The flag is reset in finally so an exception from a CheckState setter cannot
				// leave it stuck on.
				this.buttonSyncInProgress = true;


				// Set the state of all other buttons to unchecked, so that only one button state can ever
				// be in a 'Down' state.
				for ( int i = 0; i < this.buttons.Count; i++ )
				{
					ButtonUIElementBase aButtonElement = this.buttons[ i ] as ButtonUIElementBase;

					if ( aButtonElement != null &&
						aButtonElement != buttonElementClicked &&
						aButtonElement.CheckState == CheckState.Checked )
					{
						aButtonElement.CheckState = CheckState.Unchecked;
						// Stops after the first checked button it finds, so the group relies on at
						// most one button being checked at a time.
						break;
					}
				}
			}
			finally
			{
				this.buttonSyncInProgress = false;
			}
		}
	}
}
