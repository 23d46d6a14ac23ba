using System;
using System.Text;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.Win32;

using Infragistics.Win;
using Infragistics.Shared;
using Infragistics.Win.ButtonFormStyles;


namespace Infragistics.Win.Ink
{
	/// <summary>
	/// The UIElement used to represent the system buttons (i.e., the 'Ok' or 'Cancel' buttons).
	/// </summary>
	public class SystemButtonUIElement : ImageUIElement
	{
		// =======
		// members
		// =======
		//
		private AccessibleObject accessibleObject = null;



		// ============
		// constructors
		// ============
		//
		internal SystemButtonUIElement( UIElement parent, Image image, CommandButtonDescriptor commandButtonDescriptor )
			: base( parent, image )
		{
			// The descriptor goes in PrimaryContext; CommandButtonDescriptor casts it back and the
			// click handler relies on its Action.
			this.PrimaryContext = commandButtonDescriptor;
			// The panel supplies the tooltip text, and WantsMouseHoverNotification below is what
			// triggers it.
			this.ToolTipItem = this.UltraPenInputPanel;
		}



		// ================
		// public accessors
		// ================
		//

		/// <summary>
		/// Returns whether the system button is enabled or not.
		/// </summary>
		public override bool Enabled
		{
			// Commit follows the editor state on every read, so it enables and disables without
			// being invalidated here.
			get
			{
				// the 'Commit' button is only enabled when the edit area isn't empty
				if ( this.CommandButtonDescriptor.Action == CommandButtonAction.Commit )
					return this.UltraPenInputPanel.TextEditorBase.IsOkToCommitChanges;
				
				
				// Any action other than Commit, such as Cancel, uses the base enabled state.
				return base.Enabled;
			}
		}



		// ================
		// event overrides
		// ================
		//


		/// <summary>
		/// Overriden. Notifies the parent UltraPenInputPanel to take some action based on a
		/// button click.
		/// <para><b>Note:</b> The UltraPenInputPanel will determine what to do based on the CommandButtonAction property
		/// of the CommandButtonDescriptor (which is stored in the PrimaryContext).</para>
		/// </summary>
		protected override void OnClick()
		{
			// process the button only if it is enabled
			if ( this.Enabled )
				this.UltraPenInputPanel.ProcessButtonClick( this.CommandButtonDescriptor );
		}

		/// <summary>
		/// Overriden. The system button wants mouse hover notification in order to activate tooltips.
		/// </summary>
		protected override bool WantsMouseHoverNotification
		{
			get
			{
				return true;
			}
		}



		// ==============================
		// IsAccessibleElement Methods
		//===============================
		//
		/// <summary>
		/// Determines whether or not this element supports accessibility.
		/// </summary>
		public override bool IsAccessibleElement
		{
			get
			{ 
				// a descendent class could actually return false if it wished to do something unusual
				return true;
			}
		}

		/// <summary>
		/// Retrieves the AccessibleObject associated with this element
		/// </summary>
		public override AccessibleObject AccessibilityInstance
		{
			get
			{
				if ( this.accessibleObject == null )
				{
					// create the default accessible object
					// because this control supports accessibility
					this.accessibleObject = this.UltraPenInputPanel.CreateAccessibilityInstance( this );
				}

				// return the accessible object.
				// fxcop is complaining about returning an implementation
				// of AccessibleObject because its scared that someone else
				// may subsequently derive from it. instead this should
				// return AccessibleObject, but that won't work because the
				// AccessibleObject doesn't hook up the AccessibleChildren and other
				// methods for us, so we need to be able to implement these in
				// subsequently derived classes. we can safely ignore this fxcop error
				return this.accessibleObject;
			}
		}



		// ===============
		// internal stuff
		// ===============
		//
		internal CommandButtonDescriptor CommandButtonDescriptor { get { return this.PrimaryContext as CommandButtonDescriptor; } }
		/// <summary>
		/// Null when the owning control is not an UltraPenInputPanelBase; Enabled, OnClick and the
		/// constructor dereference it.
		/// </summary>
		internal UltraPenInputPanelBase UltraPenInputPanel { get { return this.Control as UltraPenInputPanelBase; } }



		// =========================
		// SystemButtonAccessibleObject
		// =========================
		//
		/// <summary>
		/// Encapsulates the accessibility information for the UltraPenInputPanel
		/// system buttons (i.e., 'Ok' and 'Cancel) of the control.
		/// </summary>
		protected internal class SystemButtonAccessibleObject : UIElementAccessibleObject
		{
			/// <summary>
			/// Constructor.
			/// </summary>
			/// <param name="element"></param>
			public SystemButtonAccessibleObject( SystemButtonUIElement element )
				: base( element, AccessibleRole.PushButton, ( element.CommandButtonDescriptor.Action == CommandButtonAction.Commit ) ? SR.GetString("AccessibleNameSystemButtonCommit") : SR.GetString("AccessibleNameSystemButtonCancel") )
			{
			}

			/// <summary>
			/// Overriden. Returns the name of the default action the button offers.
			/// </summary>
			public override string DefaultAction
			{
				// Both system buttons report the same push action name.
				get
				{
					return SR.GetString("AccessibleActionPush");
				}
			}

			/// <summary>
			/// Behaves as if the user had clicked on the button.
			/// </summary>
			public override void DoDefaultAction()
			{
				( (SystemButtonUIElement)this.UIElement ).OnClick();
			}

		}// EOF SystemButtonAccessibleObject

	}
}
