namespace Infragistics.Win.UltraWinSchedule.DayView
{
	using System;
	using System.Security.Permissions;
	using System.Drawing;
	using System.Windows.Forms;

	using Infragistics.Win.UltraWinScrollBar;
	using Infragistics.Win.Layout;

	/// <summary>
	/// Element that defines the visual appearance of an <see cref="UltraDayView"/>
	/// </summary>
	/// <remarks>
	/// <para class="body">The <b>UltraDayViewUIElement</b> is the default UI element that provides the onscreen representation and interaction for a specified single <see cref="UltraDayView"/>. You cannot instantiate or create an instance of this class directly. Instead, it is created automatically when the first drawing initiates and any subsequent time that a drawing is initiated under certain circumstances.</para>
	/// </remarks>
	public class UltraDayViewUIElement : ControlUIElementBase
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="UltraDayViewUIElement"/> class.
		/// </summary>
		/// <param name="dayView">The <see cref="UltraDayView"/> instance that the UIElement provides the visual representation and interaction for.</param>
		internal UltraDayViewUIElement( UltraDayView dayView ) : base( dayView, dayView )
		{

		}
		/// <summary>
		/// The back colour is painted only for Solid and Dotted borders. With every other style the
		/// background is left to the child elements.
		/// </summary>
		protected override void DrawBackColor( ref UIElementDrawParams drawParams )
		{
			switch (this.BorderStyle)
			{
				case UIElementBorderStyle.Solid:
				case UIElementBorderStyle.Dotted:
					base.DrawBackColor(ref drawParams);
					break;
			}
		}

		#region DrawImageBackground

		/// <summary>
		/// Overrides the DrawImageBackground and draws nothing.  Required to avoid erasing the parent control.
		/// </summary>
		/// <param name="drawParams">Structure containing parameters to the draw method.</param>
		protected override void DrawImageBackground( ref UIElementDrawParams drawParams )
		{

		}

		#endregion // DrawImageBackground

		#region BorderStyle

		/// <summary>
		/// Returns the <see cref="UIElementBorderStyle"/> to use when drawing the 3D borders.
		/// </summary>
		public override UIElementBorderStyle BorderStyle
		{
			get
			{ 
				UIElementBorderStyle elementBorderStyle = this.UltraDayView.BorderStyle;

				if ( elementBorderStyle == UIElementBorderStyle.Default )
				{
					// Default is treated as no border, so an unset BorderStyle draws none.
					elementBorderStyle = UIElementBorderStyle.None;
				}

				return elementBorderStyle;
			}
		}

		#endregion // BorderStyle

		#region BorderSides

		/// <summary>
		/// Returns the <see cref="Border3DSide"/> on which to draw the 3D borders on.
		/// </summary>
		public override Border3DSide BorderSides
		{
			get
			{ 
				// Apply the borders always.
				return Border3DSide.All;
			}
		}

		#endregion // BorderSides

		#region ChildElementArrayCapacity

		/// <summary>
		/// Exposes a <see cref="Int32"/> that identifies the size of the array one should allocate when creating a <see cref="UIElementsCollection"/> to hold child objects for the control. 
		/// </summary>
		protected override int ChildElementArrayCapacity
		{
			get
			{
				// The initial size matches the handful of children added in PositionChildElements:
				// the main area and an optional scroll bar.
				return 6;
			}
		}

		#endregion // ChildElementArrayCapacity

		#region InitAppearance

		/// <summary>
		/// Called before drawing to initialize the Appearance to use for this UIElement.
		/// </summary>
		/// <param name="appearance">Structure containing the appearance properties to apply.</param>
		/// <param name="requestedProps">The properties to apply.</param>
		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			// Values merged from the control's Appearance win. The control colours below fill only
			// what is still unset.
			if ( this.DayView.HasAppearance )
				this.DayView.Appearance.MergeData( ref appearance, ref requestedProps );

			// Override the basics with those from the control if not already merged below in the appearance.
			//
			if ( 0 != ( requestedProps & AppearancePropFlags.BackColor ) &&
				false == appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
			{
				appearance.BackColor   = this.Control.BackColor;
				// Clearing the flag marks BackColor as resolved, so later merges do not override
				// it.
				requestedProps = requestedProps & ~AppearancePropFlags.BackColor;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.ForeColor ) &&
				false == appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) )
			{
				appearance.ForeColor   = this.Control.ForeColor;
				requestedProps = requestedProps & ~AppearancePropFlags.ForeColor;
			}
		}

		#endregion // InitAppearance

		#region OnPreMouseDown

		/// <summary>
		/// Called when the left mouse button is pressed and from OnMouseDown.
		/// </summary>
		/// <param name="msgInfo">Structure containing information about the mouse event</param>
		/// <returns>True if event was handled.</returns>
		protected override bool OnPreMouseDown( ref MouseMessageInfo msgInfo )
		{
			// Request focus for the destination control.
			if ( this.DayView.Enabled && ! this.DayView.ContainsFocus )
			{
				// Unrestricted permission is required to set focus on a rich client control.                       
				try
				{
					// Only make this assertion if the user control has the win form publickey.
					if ( DisposableObject.HasSamePublicKey( this.DayView.GetType() ) )
					{
						// The assert is made only when this control type shares the assembly's
						// public key, so callers' code is not granted the permission.
						UIPermission perm = new UIPermission( UIPermissionWindow.AllWindows );
                        perm.Assert();
					}

					// Focus on the parent control. requires unrestricted permission to rich client Control since it ovverides Focus method
                    //
					this.DayView.Focus();
				}
				catch
				{
					// This will take care of security failures.
				}
			}

			// Return false to indicate that the message should be handled normally (same as if this function wasn't overridden).
			return false;
			
		}

		#endregion // OnPreMouseDown

		#region CurrentState

		/// <summary>
		/// Returns the current state of the control.
		/// </summary>
		protected override long CurrentState
		{
			get
			{
				// The state is narrowed through int before widening to long, so only 32-bit state
				// values are carried.
				return (int)this.UltraDayView.CurrentState;
			}
		}

		#endregion // CurrentState

		#region KeyActionMappings

		/// <summary>
		/// Specifies the collection of mappings between action codes and actions, and between keys and actions.
		/// </summary>
		protected override KeyActionMappingsBase KeyActionMappings
		{
			get
			{
				return this.DayView.KeyActionMappings;
			}
		}

		#endregion // KeyActionMappings

		#region PerformKeyAction
		/// <summary>
		/// Called when a mapped key action is fired.  This method provides a central location for any prepocessing before handing
		/// the action off to the PerformAction() method, which is overridden by the control and its related non-visual classes.
		/// </summary>
		/// <param name="actionCode">Key action being performed.</param>
		/// <param name="shift">Indicates if shift key was pressed.</param>
		/// <param name="control">Indicates if the control key was pressed.</param>
		/// <returns>True if the action was performed.</returns>
		protected override bool PerformKeyAction(System.Enum actionCode, bool shift, bool control)
		{
			// The cast throws if the action code is not an UltraDayViewAction.
			return this.UltraDayView.PerformKeyAction((UltraDayViewAction)actionCode, shift, control);
		}
		#endregion // PerformKeyAction

		#region PositionChildElements

		/// <summary>
		/// 	Dependent to reposition its child elements relative to one another.
		/// </summary>
		protected override void PositionChildElements()
		{
			// Rectangle variables.
			Rectangle r;

			// Old children are kept so the main and scroll bar elements can be reused after the
			// collection is reset.
			UIElementsCollection childElements = this.ChildElements;

			// Clear out our element list so it gets rebuilt
			this.childElementsCollection = null;

			MainUIElement mainElem = (MainUIElement)UltraDayViewUIElement.ExtractExistingElement( childElements, typeof( MainUIElement ), true );

			if ( null == mainElem )
			{
				mainElem = new MainUIElement( this );
			}

			// Determine the inner area of the border.
			r = this.RectInsideBorders;

			//---------------------------------------------------------
			// ScrollBar
			//---------------------------------------------------------
			r.Width = r.Width - this.DayView.ScrollBarWidth;

			// The main area always reserves the scroll bar width, even when no scroll bar is added
			// below.
			mainElem.Rect = r;

			this.ChildElements.Add( mainElem );

			// Always configure the scrollbar even if we don't need it since it gets used for some simple calculations (e.g. KeyActionMap) 
			this.DayView.ConfigureScrollBar();
			
			// To support padding, it's better to have the scroll bar exist from the parent for vertical scroll bars.
			if ( this.DayView.NeedScrollBar )
			{
				ScrollBarUIElement scrollBarUIElement = (ScrollBarUIElement)UltraDayViewUIElement.ExtractExistingElement( childElements, typeof( ScrollBarUIElement ), true );

				if ( null == scrollBarUIElement )
				{
					scrollBarUIElement = new ScrollBarUIElement( this, this.UltraDayView.ScrollBar );
				}

				// Recomputed from the full inner area, because r was narrowed above.
				r = this.RectInsideBorders;
				r.X		= r.Right - this.DayView.ScrollBarWidth;
				r.Width = this.DayView.ScrollBarWidth;

				scrollBarUIElement.Rect = r;

				this.ChildElements.Add( scrollBarUIElement );

			}
				//---------------------------------------------------------
		}

		#endregion // PositionChildElements

		#region UltraDayView

		/// <summary>
		/// the owning UltraDayView
		/// </summary>
		public UltraDayView UltraDayView
		{
			get{ return (UltraDayView)this.Control; }
		}

		#endregion // UltraDayView

		#region DayView

		internal UltraDayView DayView
		{
			get{ return (UltraDayView)this.Control; }
		} 

		#endregion // DayView
	}
}
