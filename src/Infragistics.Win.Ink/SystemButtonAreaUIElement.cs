using System.Drawing;
using System.Windows.Forms;
using Microsoft.Win32;

using Infragistics.Win;
using Infragistics.Shared;
using Drawing2D = System.Drawing.Drawing2D;
using Infragistics.Win.ButtonFormStyles;


namespace Infragistics.Win.Ink
{
	/// <summary>
	/// The UIElement representing the area where the Ok/Cancel buttons appear.
	/// </summary>
	public class SystemButtonAreaUIElement : UIElement
	{
		// =======
		// members
		// =======
		//
		private AccessibleObject	accessibleObject = null;



		// ============
		// constructors
		// ============
		//

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="parent"></param>
		internal SystemButtonAreaUIElement( UIElement parent ) : base( parent )
		{
		}



		// ==========================
		// overridable clipping rules
		// ==========================
		//

		/// <summary>
		/// We want to return true for this so appearance settings that clip rectangular areas  aren't automatically
		/// applied since we need to do some shaping ourselves.
		/// </summary>
		protected override bool ClipSelf { get { return true; } }



		// ===============
		// appearance style
		// ===============
		//

		/// <summary>
		/// Lets an element to provide default appearance not resolved otherwise
		/// </summary>
		/// <param name="appearance">AppearanceData object that should be initialized</param>
		/// <param name="requestedProps">A flag indicating which properities are being looked for</param>
		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			// No panel during design or detached layout; the appearance is then left as the base
			// resolved it.
			if ( this.UltraPenInputPanel == null )
				return;

			this.UltraPenInputPanel.ResolveSystemButtonAreaAppearance( ref appearance, ref requestedProps );
		}



		// ==================
		// clipping and shape
		// ==================
		//

		/// <summary>
		/// Overriden. Returns a Region for this element.
		/// </summary>
		public override Region Region
		{
			get
			{
				// exclude the rounded corner in the upper right side
				Rectangle thisRect = this.Rect ;
				
				// Builds a closed shape outlining the curved corner so it can be subtracted from
				// the rectangular region.
				Drawing2D.GraphicsPath upperRightRoundedCorner = new Drawing2D.GraphicsPath();
				
				// left
				upperRightRoundedCorner.AddLine( thisRect.X, thisRect.Y, thisRect.X, thisRect.Bottom );

				// bottom
				upperRightRoundedCorner.AddLine( thisRect.X, thisRect.Bottom,
					thisRect.X + UltraPenInputPanelBase.SYSTEMBUTTONAREA_UPPER_RADIUS + UltraPenInputPanelBase.SYSTEMBUTTONAREA_LOWER_RADIUS,
					thisRect.Bottom );

				// arc
				Rectangle arcRect = new Rectangle(
					thisRect.X + UltraPenInputPanelBase.SYSTEMBUTTONAREA_UPPER_RADIUS,
					thisRect.Bottom - ( UltraPenInputPanelBase.SYSTEMBUTTONAREA_LOWER_RADIUS * 2 ),
					UltraPenInputPanelBase.SYSTEMBUTTONAREA_LOWER_RADIUS * 2,
					UltraPenInputPanelBase.SYSTEMBUTTONAREA_LOWER_RADIUS * 2 );

				// Sweeps a quarter circle from the bottom point of the lower arc rectangle toward
				// its left point.
				upperRightRoundedCorner.AddArc( arcRect, 90, 90 );

				// right
				upperRightRoundedCorner.AddLine(
					thisRect.X + UltraPenInputPanelBase.SYSTEMBUTTONAREA_UPPER_RADIUS,
					thisRect.Bottom - UltraPenInputPanelBase.SYSTEMBUTTONAREA_LOWER_RADIUS,
					thisRect.X + UltraPenInputPanelBase.SYSTEMBUTTONAREA_UPPER_RADIUS,
					thisRect.Y + UltraPenInputPanelBase.SYSTEMBUTTONAREA_UPPER_RADIUS );

				// arc
				arcRect = new Rectangle(
					thisRect.X - UltraPenInputPanelBase.SYSTEMBUTTONAREA_UPPER_RADIUS,
					thisRect.Y - 1,
					UltraPenInputPanelBase.SYSTEMBUTTONAREA_UPPER_RADIUS * 2,
					UltraPenInputPanelBase.SYSTEMBUTTONAREA_UPPER_RADIUS * 2 );

				// A negative sweep draws this arc counter-clockwise; the rectangle starts 1 pixel
				// above the top so that no sliver is left along the top edge.
				upperRightRoundedCorner.AddArc( arcRect, 0, -90 );
 
				// base the resulting region this element's region
				Region returnValue = base.Region;

				// now, exclude the new rounded corner from the region
				returnValue.Exclude( upperRightRoundedCorner );

				// A new path and region are built on every call, and neither is disposed here.
				return returnValue;
			}
		}



		// ===============================
		// Accessibility Methods
		// ===============================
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
		// protected stuff
		// ===============
		//
		protected override void PositionChildElements()
		{
			// only create the child elements if necessary
			if ( this.ChildElements.Count > 0 )
				return;


			// Cancel is added before commit, so the child order and any hit-test or accessibility
			// order follow that sequence.
			SystemButtonUIElement systemButtonElement = new SystemButtonUIElement( this,
				this.UltraPenInputPanel.GetCancelImage(),
				new CommandButtonDescriptor( CommandButtonAction.Cancel, string.Empty, string.Empty, CommandButtonDisplayStyle.DisplayImageOnly ) );
			// Both buttons take fixed positions from the panel constants, not from this element's
			// size.
			systemButtonElement.Rect = new Rectangle( UltraPenInputPanelBase.SYSTEMBUTTON_CANCEL_LOCATION, UltraPenInputPanelBase.SYSTEMBUTTON_CANCEL_SIZE );
			this.ChildElements.Add( systemButtonElement );

			systemButtonElement = new SystemButtonUIElement( this,
				this.UltraPenInputPanel.GetCommitImage(),
				new CommandButtonDescriptor( CommandButtonAction.Commit, string.Empty, string.Empty, CommandButtonDisplayStyle.DisplayImageOnly ) );
			systemButtonElement.Rect = new Rectangle( UltraPenInputPanelBase.SYSTEMBUTTON_COMMIT_LOCATION, UltraPenInputPanelBase.SYSTEMBUTTON_COMMIT_SIZE );
			this.ChildElements.Add( systemButtonElement );
		}



		// ===============
		// internal stuff
		// ===============
		//
		internal UltraPenInputPanelBase UltraPenInputPanel	{ get { return this.Control as UltraPenInputPanelBase; } }
		
	}
}
