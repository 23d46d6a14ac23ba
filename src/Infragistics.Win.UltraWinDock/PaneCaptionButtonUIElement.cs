using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinDock;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinDock
{
    /// <summary>
    /// Represents the caption button instance in a caption area
    /// </summary>
    public class PaneCaptionButtonUIElement : ButtonUIElementBase
    {
        /// <summary>
        /// The button type.
        /// </summary>
        private PaneButton paneButton = PaneButton.Close;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="parent">Parent element</param>
        public PaneCaptionButtonUIElement(UIElement parent) : base(parent)
        {
        }

		private DockablePaneBase Pane
		{
			get { return this.GetContext( typeof( DockablePaneBase ), true ) as DockablePaneBase; }
		}

        internal PaneButton PaneButton
        {
            get { return this.paneButton; }
            set { 
                if ( this.paneButton == value )
                    return;

                this.paneButton = value;

                if ( this.IsDrawing == false )
                    this.Invalidate();
            }
        }

		private UltraDockManager UltraDockManager
		{
			get { return this.ControlElement.UltraControl as UltraDockManager; }
		}


		/// <summary>
		/// Returns the button style
		/// </summary>
		public override UIElementButtonStyle ButtonStyle
		{
			get 
			{
                // Default to the manager's button style.
                //
                UltraDockManager dockMgr = this.UltraDockManager;
                if ( null != dockMgr )
                    return dockMgr.CaptionButtonStyleResolved;

				return base.ButtonStyle;
			}
		}

        /// <summary>
        /// Returns true if element supports OnMouseHover.
        /// </summary>
		protected override bool WantsMouseHoverNotification
		{
			get { return true; }
		}

		/// <summary>
		/// <p class="body">Overridden. Returns false if the item is disabled.</p>
		/// </summary>
		/// <remarks>
		/// <seealso cref="UIElement.GetThemeState"/>
		/// <seealso cref="UIElement.DrawElement"/>
		/// <seealso cref="UIElement.StyleResolved"/>
		/// </remarks>
		public override bool Enabled
		{
			get
			{
				if ( base.Enabled == false )
					return false;

				DockablePaneBase pane = this.Pane;
				if ( pane == null )
					return false;

				return pane.IsButtonEnabled( this.PaneButton );
			}
		}

		private ImageUIElementBase imageElement = null;
		private ImageUIElementBase ImageElement
		{
			get 
			{
				if ( null == this.imageElement )
					this.imageElement = new CaptionButtonImageUIElement( this );

				return this.imageElement; 
			}
		}

		/// <summary>
		/// Called when the element needs to be drawn in the themes window style.
		/// </summary>
		/// <param name="drawParams">UIElement draw params.</param>
		/// <returns>Should return false if themes are not supported by the element / operating system. Otherwise should return true.</returns>
		protected override bool DrawTheme( ref UIElementDrawParams drawParams ) 
		{
			// Pin has no system window button, so it is drawn with the explorer pin glyph. Every
			// other button maps to a window button type.
			if ( this.PaneButton != PaneButton.Pin )
			{
				// Get the system button type.
				//
				ThemedWindow.SystemButtonType buttonType;

				switch ( this.PaneButton )
				{
					case PaneButton.Minimize:
						// Minimize and Maximize show Restore while the pane is already in that
						// state.
						buttonType = this.Pane.Minimized
							? ThemedWindow.SystemButtonType.Restore
							: ThemedWindow.SystemButtonType.Minimize;
						break;
					case PaneButton.Maximize:
						buttonType = this.Pane.Maximized
							? ThemedWindow.SystemButtonType.Restore
							: ThemedWindow.SystemButtonType.Maximize;
						break;
					// Close and any unknown button type draw as the system Close button.
					default:
						buttonType = ThemedWindow.SystemButtonType.Close;
						break;
				}

				return XPThemes.Window.DrawButton( buttonType, this.ButtonState, false, ref drawParams, this.Rect, drawParams.InvalidRect );
			}
			else
				return XPThemes.Explorer.DrawPinButton( !Pane.IsUnpinned, this.ButtonState, ref drawParams, this.Rect, drawParams.InvalidRect, true );
		}


		/// <summary>
		/// Called when mouse cursor stops moving and hovers 'over' a UI element. Also
		/// called when the mouse starts hovering after WantsMouseHoverNotification property 
		/// is set to true.
		/// </summary>
		protected override void OnMouseHover( ) 
		{
			UltraDockManager mgr = this.UltraDockManager;
			if ( null != mgr )			
				mgr.ShowToolTip( this, ToolTipText, true );

			base.OnMouseHover();
		}

		/// <summary>
		/// Description for this button to use in tooltips, etc....
		/// </summary>
		private String ToolTipText
		{
			get
			{
				DockablePaneBase pane = this.Pane;
				if ( pane == null )
					return String.Empty;

				switch ( this.PaneButton )
				{
					case PaneButton.Close:
						return SR.GetString( "PaneButtonToolTipClose" );
					case PaneButton.Minimize:
						return pane.Minimized 
							? SR.GetString( "PaneButtonToolTipRestoreUp" ) 
							: SR.GetString( "PaneButtonToolTipMinimize" );
					case PaneButton.Maximize:
						return pane.Maximized 
							? SR.GetString( "PaneButtonToolTipRestoreDown" ) 
							: SR.GetString( "PaneButtonToolTipMaximize" );
					case PaneButton.Pin:
						// The pin tooltip names the action a click would take: pin when unpinned,
						// unpin otherwise.
						return pane.IsUnpinned 
							? SR.GetString( "PaneButtonToolTipPin" )
							: SR.GetString( "PaneButtonToolTipUnpin" ); 
					default:
						return String.Empty;
				}
			}
		}

        /// <summary>
        /// Handler to process click, designed to override in derived classes
        /// </summary>
        protected override void OnClick( ) 
        {
            // The button action runs only for a left-button click on an enabled button. Anything
            // else goes to the base click handling.
            if ( this.leftButtonDown && this.Enabled )
            {
                DockablePaneBase pane = this.Pane;

                if ( pane == null || pane.Manager == null )
                    return;

                UltraDockManager manager = pane.Manager;
                CancelablePaneButtonEventArgs e = new CancelablePaneButtonEventArgs( pane, this.PaneButton );
                manager.FireEvent( DockManagerEventIds.BeforePaneButtonClick, e );

                // If the cancel is set during the BeforePaneButtonClick event, or the pane
                // or manager got disposed, just return without processing the click.
                //
                if ( e.Cancel || pane.Disposed || manager.IsDisposing )
                    return;

                // AfterPaneButtonClick is raised only after the pane has handled the button.
                pane.ProcessButtonClick( this.PaneButton );

                PaneButtonEventArgs e2 = new PaneButtonEventArgs( pane, this.PaneButton );
                manager.FireEvent( DockManagerEventIds.AfterPaneButtonClick, e2 );
            }
            else
                base.OnClick( );
        }

		/// <summary>
		/// Positions child elements. Derived classes should overriden it and position custom
		/// child elements.
		/// </summary>
		protected override void PositionChildElements()
		{
			// Children are rebuilt on every layout; with no manager or no image the button has no
			// image child.
			this.ChildElements.Clear();

			UltraDockManager mgr = this.UltraDockManager;

			if ( mgr != null )
			{
				Image image = mgr.GetPaneButtonImage( this.PaneButton, this.Pane );

				if ( null != image )
				{
					Rectangle clientRect = this.RectInsideButtonBorders;

					Size imageSize = image.Size;
					
					// Constrain the image within the client rect.
					//
					if ( imageSize.Width > clientRect.Width )
						imageSize.Width = clientRect.Width;
					if ( imageSize.Height > clientRect.Height )
						imageSize.Height = clientRect.Height;

					// Make the image a square.
					//
					if ( imageSize.Width > imageSize.Height )
						imageSize.Width = imageSize.Height;
					else
						imageSize.Height = imageSize.Width;

					Rectangle imageRect = new Rectangle( clientRect.Location, imageSize );

					// Align the rect within the client rect.
					//
					DrawUtility.AdjustHAlign( HAlign.Center, ref imageRect, clientRect );
					DrawUtility.AdjustVAlign( VAlign.Middle, ref imageRect, clientRect );
						
					this.ImageElement.Rect = imageRect;

					this.ChildElements.Add( this.ImageElement );
				}
			}
		}

		/// <summary>
		/// Returns the button image
		/// </summary>
		/// <returns>Button image</returns>
		internal Image GetImage()
		{
			UltraDockManager mgr = this.ControlElement.UltraControl as UltraDockManager;

			if ( mgr != null )
			{
				return mgr.GetPaneButtonImage( this.PaneButton, this.Pane );
			}

			return null;
		}

		internal void Reset()
		{
			// If this element has the capture, reset state is called in the MouseUp event.
			//
			if ( false == this.HasCapture )
				this.ResetButtonState();
		}

		/// <summary>
		/// Handler when mouse leaves the element. This is only called if element has had mouse enter,
		/// can't call derived method on mouse hover and then mouse leave will be ignored
		/// </summary>
		protected override void OnMouseLeave( )
		{
			UltraDockManager dockMgr = this.UltraDockManager;

			// The tooltip is only hidden when the button is enabled.
			if ( null != dockMgr && this.Enabled )
				dockMgr.HideToolTip( );

			base.OnMouseLeave( );
		}

		/// <summary>
		/// Initializes the appearance.
		/// </summary>
		/// <param name="appearance">Appearance object to intiailize.</param>
		/// <param name="requestedProps">Requested appearance props.</param>
		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps ) 
		{
			// Borderless3DOffice2K buttons at rest default to a transparent background and border
			// and a fixed caption text colour. Each of these applies only when it was requested
			// and not already set, and is then removed from requestedProps so later resolution
			// skips it.
			if ( UIElementButtonStyle.Borderless3DOffice2K == this.UltraDockManager.CaptionButtonStyleResolved &&
				 this.IsMouseDown == false && this.IsMouseOver == false )
			{
				if ( (int)( requestedProps & AppearancePropFlags.BackColor ) == (int)AppearancePropFlags.BackColor
					 && false == appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
				{
					appearance.BackColor = Color.Transparent;
					requestedProps =  requestedProps & ~AppearancePropFlags.BackColor;
				}
			   
				if ( (int)( requestedProps & AppearancePropFlags.BackColorAlpha) == (int)AppearancePropFlags.BackColorAlpha
					&& false == appearance.HasPropertyBeenSet( AppearancePropFlags.BackColorAlpha ) )
				{
					// The BackColorAlpha flag sets BackColor2 here, not an alpha value.
					appearance.BackColor2 = Color.Transparent;
					requestedProps =  requestedProps & ~AppearancePropFlags.BackColorAlpha;
				}

				if ( (int)( requestedProps & AppearancePropFlags.ForeColor ) == (int)AppearancePropFlags.ForeColor
					&& false == appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) )
				{
					appearance.ForeColor = Office2003Colors.FloatingToolbarCaptionText;
					requestedProps =  requestedProps & ~AppearancePropFlags.ForeColor;
				}

				if ( (int)( requestedProps & AppearancePropFlags.BorderColor ) == (int)AppearancePropFlags.BorderColor
					&& false == appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor ) )
				{
					appearance.BorderColor = Color.Transparent;
					requestedProps =  requestedProps & ~AppearancePropFlags.BorderColor;
				}
			}
            
			base.InitAppearance( ref appearance, ref requestedProps );
		}

		/// <summary>
		/// Processes left button down action for this element.
		/// </summary>
		/// <param name="e">The MouseEventArgs instance containing the event data</param>
		/// <param name="adjustableArea">True if the mouse cursor is in the adjustable area on the cell scrollbar or splitter.</param>
		/// <param name="captureMouseForElement">Out. Element to capture mouse for.</param>
		/// <returns>Return false if event should not be handled any further by ProcessMouseMove of the item's mouse down chain.</returns>
		protected override bool OnMouseDown( System.Windows.Forms.MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement ) 
		{
            DockablePaneBase pane = this.Pane;

			// Pressing a button activates its pane before normal button handling.
			if ( pane != null )
				pane.Activate();

			return base.OnMouseDown( e, adjustableArea, ref captureMouseForElement );
		}

		/// <summary>
		/// Gets the appearance to use by default.
		/// </summary>
		/// <param name="appearanceData">Appearance object to resolve appearance into</param>
		/// <param name="requestedProps">Appearance properties not explicitly set on Border element's appearance and the associated styles.</param>
		protected override void InitializeDefaultAppearance( ref AppearanceData appearanceData, ref AppearancePropFlags requestedProps )
		{
			UltraDockManager mgr = this.UltraDockManager;

			if ( null != mgr )
				mgr.ResolveCaptionButtonAppearance( ref appearanceData, ref requestedProps );
		}
    }
    
    /// <summary>
    /// Represents the image inside a pane caption button.
    /// </summary>
    public class CaptionButtonImageUIElement : ImageUIElementBase
    {
        private PaneCaptionButtonUIElement captionElement = null;
        
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="parent">Parent element</param>
        public CaptionButtonImageUIElement(PaneCaptionButtonUIElement parent) : base(parent)
        {
			this.captionElement = parent;
			// Scaled is set so the image follows the element's scaling.
			this.Scaled = true;
        }

		/// <summary>
		/// Return the image from our UIElement. Cannot be set
		/// </summary>
		public override System.Drawing.Image Image
		{
			get { return this.captionElement.GetImage(); }
			// The image always comes from the owning button through GetImage, so assigning it is
			// not supported.
			set { throw new NotSupportedException( SR.GetString("LE_V2_Exception_37") ); }
		}

		/// <summary>
		/// True if element wants to clip its drawing.
		/// </summary>
		protected override bool ClipSelf
		{
			get { return false; }
		}

		/// <summary>
		/// Indicates whether the element can draw grayed out images
		/// </summary>
		protected override bool CanRenderDisabled
		{
			get { return false; }
		}

        /// <summary>
        /// Called when the element needs to draw its foreground in the themes window
        /// style.  (If it doesn't support themes draw normally and return false.)
        /// </summary>
        /// <param name="drawParams">UIElement draw params.</param>
        /// <returns>Always true.</returns>
        protected override bool DrawTheme( ref UIElementDrawParams drawParams )
        {
            // The themed button draws the image, so nothing is drawn here.
            return true;
        }

        /// <summary>
        /// When overridden, scales and offsets the image rect. Available in Image10Percent and Default border styles. 
        /// </summary>
        protected override void AdjustImageDisplayRect( ref Rectangle displayRect )
        {
            // Offset the image according to the caption button's state and style.
            // 
            Size imageOffset = DrawCache.GetButtonImageOffset( this.captionElement.ButtonState, this.captionElement.ButtonStyle, this.captionElement.ButtonType, false );
            

            // The offset shifts the image, for example for a pressed look, depending on the
            // button's state and style.
            if ( !imageOffset.IsEmpty )
                displayRect.Offset( imageOffset.Width, imageOffset.Height );
        }

		/// <summary>
		/// When overridden in a derived class, returns an ImageAttributes object to use when
		/// drawing the element's image.
		/// </summary>
		/// <param name="drawParams">UIElement draw params.</param>
		protected override ImageAttributes GetImageAttributes( ref UIElementDrawParams drawParams )
		{
			ImageAttributes imageAttr = base.GetImageAttributes( ref drawParams );
            
			if ( null != imageAttr )
			{
				// Black pixels in the button image are drawn in the resolved fore colour, so one
				// black glyph can follow the appearance. No remap is applied when the base returns
				// no attributes.
				ColorMap cm = new ColorMap();
				cm.OldColor = Color.Black;
				cm.NewColor = drawParams.AppearanceData.GetForeColor( this.Enabled );
                
				imageAttr.SetRemapTable( new ColorMap[]{ cm } );
			}

			return imageAttr;
		}
    }

    /// <summary>
    /// Represents caption bar element of a pane.
    /// </summary>
    public class PaneCaptionUIElement : UIElement
    {
        private ImageAndTextUIElementEx imageAndTextElement = null;

        private bool leftButtonDown = false;

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="parent">Parent UIElement instance.</param>
		public PaneCaptionUIElement( UIElement parent ) : base( parent )
		{
		}
        
        private DockablePaneBase Pane
        {
            get { return this.GetContext( typeof( DockablePaneBase ), true ) as DockablePaneBase; }
        }

		

		/// <summary>
		/// Gets the border style for the element.
		/// </summary>
		public override UIElementBorderStyle BorderStyle
		{
			get 
            {
                DockablePaneBase pane = this.Pane;
                if ( null != pane )
                    return pane.SettingsResolved.BorderStyleCaption;

                return UIElementBorderStyle.FloatingToolWindowCaption;			
            }
		}

		/// <summary>
		/// Returns the ImageAndTextUIElement inside this caption element.
		/// </summary>
		protected internal ImageAndTextUIElementEx ImageAndTextElement
		{
			get
			{
				if ( null == this.imageAndTextElement )
				{
					this.imageAndTextElement = new PaneCaptionTextAreaUIElement( this );
				}

				return this.imageAndTextElement;
			}
		}

		private UltraDockManager DockManager
		{
			get { return this.ControlElement.UltraControl as UltraDockManager; }
		}

		/// <summary>
		/// Returns or sets a value indicating which parts of the element are to be clipped if the ClipChildren property is True.
		/// </summary>
		protected override Rectangle ClipRectChildren
		{
			get { return this.RectInsideBorders; }
		}

		/// <summary>
		/// Returns or sets a value indicating whether the element clips its children (including both artificial and normal children) that fall outside of the element's Rect.
		/// </summary>
		protected override bool ClipChildren
		{
			// If there's a system button, we need to clip our children so the
			// ImageAndTextElement doesn't draw over the buttons.  See the PositionChildElements()
			// method.
			get { return true; }
		}

        /// <summary>
        /// Allows derived classes to customize initialization of the appearance.
        /// </summary>
        /// <param name="appearance">Appearance object to intiailize.</param>
        /// <param name="requestedProps">Requested appearance props.</param>
        protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps ) 
        {
			DockablePaneBase pane = this.Pane;

			if ( pane != null )
			{
				// we need to set the image and text, but only do so if something has
				// changed. that way we aren't constantly invalidating as we don't know
				// when the element uses the value
				//
				if ( string.Compare( pane.Text, this.ImageAndTextElement.Text, false, System.Globalization.CultureInfo.CurrentCulture ) != 0 )
					this.ImageAndTextElement.Text = pane.Text;

				// get our settings
				//
				pane.SettingsResolved.ResolveCaptionAppearance( ref appearance, ref requestedProps );
			}

            base.InitAppearance( ref appearance, ref requestedProps );
        }

        /// <summary>
        /// Positions child elements. Derived classes should overriden it and position custom
        /// child elements.
        /// </summary>
        protected override void PositionChildElements()
        {
            UIElementsCollection oldElements = this.ChildElements;
            // Detach the old collection so existing button elements can be pulled from it and
            // reused. Anything not extracted is dropped when the new collection is filled.
            this.childElementsCollection = null;

            DockablePaneBase pane = this.Pane;
            
            // With no pane or manager the caption keeps an empty child collection, because the old
            // one was already detached.
            if ( pane == null 
				|| pane.Manager == null )
                return;

            Rectangle workRect = this.RectInsideBorders;
            Location location = pane.CaptionLocation;

            // Add the buttons before we do text etc ( caption will use whats left ).
            AddButton( PaneButton.Close, pane, location, ref workRect, oldElements );
            AddButton( PaneButton.Pin, pane, location, ref workRect, oldElements );
            AddButton( PaneButton.Maximize, pane, location, ref workRect, oldElements );
            AddButton( PaneButton.Minimize, pane, location, ref workRect, oldElements );

            // Every visible button may have used up the whole area; then the text element is left
            // out rather than given an empty or negative rect.
            if ( workRect.Width <= 0 || workRect.Height <= 0 )
                    return;

			// Image scaling settings are taken from the manager on each layout, before alignment
			// is resolved.
			ImageAndTextElement.ScaledImageSize = pane.Manager.ImageSizeCaptionResolved;
			ImageAndTextElement.ScaleImage = pane.Manager.ScaleImages;

			AppearanceData appData = new AppearanceData( );
            AppearancePropFlags flags;
            // Only the alignment flags are requested, so the resolve fills just these four values.
            flags = AppearancePropFlags.ImageHAlign | AppearancePropFlags.ImageVAlign | AppearancePropFlags.TextHAlign | AppearancePropFlags.TextVAlign;

            pane.SettingsResolved.ResolveCaptionAppearance( ref appData, ref flags );

            ImageAndTextElement.ImageHAlign = appData.ImageHAlign;
            ImageAndTextElement.ImageVAlign = appData.ImageVAlign;
            ImageAndTextElement.TextHAlign = appData.TextHAlign;
            ImageAndTextElement.TextVAlign = appData.TextVAlign;

            ImageAndTextElement.Rect = workRect;
            this.ChildElements.Add( ImageAndTextElement );
        }

        private void AddButton( PaneButton btn, DockablePaneBase pane, Location location, ref Rectangle workRect, UIElementsCollection oldElements )
        {
            // If it's not visible, don't add it
            if ( pane.ShowButton( btn ) == false )
                return;

            if ( workRect.Width <= 0 || workRect.Height <= 0 )
                return;
            
            // For left or right captions the bar is vertical, so a button's side length comes from
            // the width and buttons stack along the height.
            bool horizontal = ( location == Location.Left || location == Location.Right );
            int size = horizontal ? workRect.Width : workRect.Height;
            
            // Make the buttons square, but make them slightly smaller so they are
            // easier to click.
            //
            size--;

            // A bar one pixel thick or less gives a size of zero, so no button is added.
            if ( size <= 0 )
                return;

            Size btnSize = new Size( size, size );
            Point btnPos;

			if ( horizontal )
			{
				// Add a border on each side of the button.
				//
                if ( pane.Manager.CaptionButtonAlignment == CaptionButtonAlignment.Near )
                {
                    // Near alignment on a vertical bar puts buttons at the bottom and shrinks the
                    // text area from below. Each button uses its size plus a 2 pixel gap.
                    btnPos = new Point( workRect.Left + 1, workRect.Bottom - btnSize.Height - 2 );
                    workRect.Height -= btnSize.Height + 2;
                }
                else
                {
                    // Far alignment on a vertical bar puts buttons at the top, so the text area
                    // moves down as well as shrinking.
                    btnPos = new Point( workRect.Left + 1, workRect.Top + 2 );
                    workRect.Height -= btnSize.Height + 2;
                    workRect.Y += btnSize.Height + 2;
                }
			}
			else 
			{
				// Add a border on each side of the button.
				//
                if ( pane.Manager.CaptionButtonAlignment == CaptionButtonAlignment.Near )
                {
                    // Near alignment on a horizontal bar puts buttons at the left and pushes the
                    // text area right. For example, a 15 pixel button moves X by 17.
                    btnPos = new Point( workRect.Left + 2, workRect.Top + 1 );
                    workRect.X += btnSize.Width + 2;
                    workRect.Width -= btnSize.Width + 2;
                }
                else
                {
                    // Far alignment puts buttons at the right edge with a 2 pixel margin; only the
                    // width of the text area shrinks.
                    btnPos = new Point( workRect.Right - btnSize.Width - 2, workRect.Top + 1 );
                    workRect.Width -= btnSize.Width + 2;
                }
			}

            // Reuse an existing button element when one is left in the old collection, so its
            // state survives a re-layout.
            PaneCaptionButtonUIElement e = UIElement.ExtractExistingElement( oldElements, typeof( PaneCaptionButtonUIElement ), true ) as PaneCaptionButtonUIElement;

            if ( null == e )
                e = new PaneCaptionButtonUIElement( this );
            else
                e.Reset();

            e.PaneButton = btn;

            // The desired button size is the element's desired size. The parent container will take care of
            // adjusting the desired size according to minimum rect size.
			e.Rect = new Rectangle( btnPos, btnSize );
			
			this.ChildElements.Add( e );
		}

		/// <summary>
		/// Called when left mouse button is pressed. Overridden.
		/// </summary>
		/// <param name="e">An object containing event information.</param>
		/// <param name="adjustableArea">True if mouse cursor is in the adjustable area (i.e. row splitter adjustment area, scrollbar adjustment area). Physical size of 
		/// adjustable area is the same as the SystemInformation.DragSize</param>
		/// <param name="captureMouseForElement">Out. UIElement to capture mouse for. Only effectual when a non-null value is assigned and an element is not captured already.</param>
		/// <returns>Returning false will cause the mouse event to propogate down to all the children elements</returns>
		protected override bool OnMouseDown( System.Windows.Forms.MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement ) 
		{
			DockablePaneBase pane = this.Pane;
			
			if ( pane != null )
			{
				// activate the pane
                //
				pane.Activate();

				if ( ( (int) System.Windows.Forms.MouseButtons.Left & (int) e.Button ) == (int) System.Windows.Forms.MouseButtons.Left )
				{
					this.leftButtonDown = true;

					// we don't need to do anything fancy for unpinned panes, as the entire
					// tab is a drag/click area
					//
					if ( false == pane.IsUnpinned )
					{
						// A drag started here returns true so the base handler does not process
						// the press further. Unpinned panes skip this because the whole tab is
						// their drag area.
						if ( this.DockManager.DragManager.ProcessMouseDown( this, e ) )
						{
							// return true to stop processing
							// so when we are unpinned and slide out
							// our drag operation is not cancelled
							return true;
						}
					}
				}
				else
					this.leftButtonDown = false;
			}

			return base.OnMouseDown( e, adjustableArea, ref captureMouseForElement );
		}

		/// <summary>
		/// Called when left mouse button is released. Overridden.
		/// </summary>
		/// <param name="e">An object containing event information.</param>
		/// <returns>Returning true will cause the mouse event to propogate down to all the children elements</returns>
		protected override bool OnMouseUp( MouseEventArgs e )
		{
			// Non-short-circuit '&' here; both sides are simple reads, so the result matches '&&'.
			if ( this.leftButtonDown & 
				( (int) System.Windows.Forms.MouseButtons.Left & (int) e.Button ) != 0 )
				this.leftButtonDown = false;

			return base.OnMouseUp( e );
		}

		/// <summary>
		/// Handler for capture aborted
		/// </summary>
		protected override void OnCaptureAborted( ) 
		{
			base.OnCaptureAborted( );
		}

        /// <summary>
        /// Called when themes are to be used to draw the element's background, if supported.
        /// </summary>
        /// <param name="drawParams">UIElement draw params.</param>
        /// <remarks>
        /// <p class="body">If this method returns true, the element don't need to draw its background itself.</p>
        /// </remarks>
        /// <returns>False when themes are not supported, otherwise true.</returns>
        protected override bool DrawTheme( ref UIElementDrawParams drawParams )
        {
            DockablePaneBase pane = this.Pane;

            Rectangle rect = this.Rect;

			UltraDockManager dockMgr = this.DockManager;
			if ( dockMgr.IsFloatingDockAreaCaption( pane ) )
			{
				// Floating dock area captions are drawn grown by the frame border on all sides
				// except the bottom, so the themed caption covers the window frame.
				Size sz = SystemInformation.FrameBorderSize;
				rect.Inflate( sz );
				rect.Height -= sz.Height;
			}

			ThemedWindow.WindowEnabledState enabled;

			// A disabled element draws as disabled whatever the pane's active state. Otherwise
			// active and inactive panes draw differently.
			if ( false == this.Enabled )
				enabled = ThemedWindow.WindowEnabledState.Disabled;
			else
				enabled = pane.IsActive ? ThemedWindow.WindowEnabledState.NormalEnabled : ThemedWindow.WindowEnabledState.InactiveEnabled;

            return XPThemes.Window.DrawWindowCaption( true, ThemedWindow.WindowState.ActiveNormal, enabled, ref drawParams, rect, drawParams.InvalidRect );
        }
		
		/// <summary>
		/// Called after element got clicked. NOTE: This method might not get called on every mouse click 
		/// if the element has captured the mouse. This method is called only when the mouse is released 
		/// inside the element. If you need to keep track of every mouse button down and up events, do not 
		/// use this method; use ProcessMouseDown and ProcessMouseUp overrides.
		/// </summary>
		/// <remarks>
		/// <seealso cref="UIElement.ProcessMouseDown"/>
		/// <seealso cref="UIElement.ProcessMouseUp"/>
		/// </remarks>
		protected override void OnClick() 
		{
			base.OnClick();

            DockablePaneBase pane = this.Pane;

            // if we have a pane see if we should make this pane active
            if ( pane != null 
				&&   pane.Activate( ) )
            {
				// dirty our child elements so they appear pressed initially
				//
				this.DirtyChildElements();
            }
		}

		/// <summary>
		/// Called when element is double clicked. NOTE: This method might not get called on every mouse click 
		/// if mouse is captured by a different element.
		/// </summary>
		/// <param name="adjustableArea">True if mouse is in adjustable area</param>
		protected override void OnDoubleClick( bool adjustableArea )
		{
            DockablePaneBase pane = this.Pane;

            // Only a double click that began with the left button toggles the docked state.
            if ( this.leftButtonDown 
				&& pane != null 
				// Don't toggle the docked state when unpinned.
				//
                && !pane.IsUnpinned )
            {
				// If a tabbed pane is the child style of the parent pane, then use the parent pane's settings
				// to determine action for double clicking on the caption.
				//
				DockableGroupPane parentPane = pane.Parent;
				// A pane inside a group takes its style from the parent's ChildPaneStyle, not its
				// own PaneStyle.
				ChildPaneStyle paneStyle = null != parentPane ? parentPane.ChildPaneStyle : pane.PaneStyle;

				// The parentPane null test covers both style tests, since the body reads
				// parentPane.SettingsResolved.
				if ( null != parentPane && ( ChildPaneStyle.TabGroup == paneStyle
					|| ChildPaneStyle.SlidingGroup == paneStyle ) )
				{
					if ( PaneDoubleClickAction.ToggleDockedState == parentPane.SettingsResolved.DoubleClickAction )
						parentPane.ToggleDockState();
				}
				else
				{
					if ( PaneDoubleClickAction.ToggleDockedState == pane.SettingsResolved.DoubleClickAction )
						pane.ToggleDockState();
				}
            }

			base.OnDoubleClick( adjustableArea );
		}

		/// <summary>
		/// Draws element's child elements.
		/// </summary>
		/// <param name="drawParams">Contains information for drawing the element.</param>
		protected override void DrawChildElements( ref UIElementDrawParams drawParams )
		{
			base.DrawChildElements( ref drawParams );

            // VC6 lines are only drawn for non-themed drawing, after the children so they sit on
            // top.
            if( drawParams.UsesThemes )
				return;
            
			UltraDockManager manager = this.DockManager;
			if ( null == manager || null == this.Pane )
				return;

			if ( manager.IsFloatingDockAreaCaption( this.Pane ) )
				return;

			switch ( manager.CaptionStyleResolved )
			{
				case CaptionStyle.Default:
				case CaptionStyle.VSNet:
				case CaptionStyle.Windows:
					return;
				case CaptionStyle.VC6:
                {
                    Color color = drawParams.GetAlphaBlendColor( drawParams.AppearanceData.BorderColor3DBase );
                    bool isVertical = this.Pane.HasVerticalCaption;

                    Rectangle drawRect = this.ImageAndTextElement.Rect;
					
					// The lines are inset 2 pixels at both ends along the caption's length.
					if ( isVertical )					
						drawRect.Inflate( 0, -2 );					
					else
						drawRect.Inflate( -2 , 0 );
						
                    Utilities.DrawVC6Lines( drawParams.Graphics, drawRect, color, isVertical );

					break;
                }
				default:
					break;
			}
		}


    }

    /// <summary>
    /// Represents text area of a pane's caption bar element.
    /// </summary>
    public class PaneCaptionTextAreaUIElement : ImageAndTextUIElementEx
    {
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="parent">Parent PaneCaptionUIElement.</param>
		public PaneCaptionTextAreaUIElement( PaneCaptionUIElement parent ) : base( parent )
        {
            // Tracking rendered characters lets hover detect clipped text.
            this.TextElement.TrackCharactersRendered = true;
        }

		private UltraDockManager DockManager
		{
			get { return this.ControlElement.UltraControl as UltraDockManager; }
		}

		/// <summary>
		/// Returns true if element supports OnMouseHover.
		/// </summary>
		protected override bool WantsMouseHoverNotification
		{
			get { return true; }
		}

		private DockablePaneBase Pane
		{
			get { return this.GetContext( typeof( DockablePaneBase ), true ) as DockablePaneBase; }
		}


        
			

		/// <summary>
		/// Called when mouse cursor stops moving and hovers 'over' a UI element. Also
		/// called when the mouse starts hovering after WantsMouseHoverNotification property 
		/// is set to true.
		/// </summary>
		protected override void OnMouseHover( ) 
		{
			UltraDockManager dockMgr = this.DockManager;

			DockablePaneBase pane = this.Pane;

			if ( null != dockMgr && null != pane )
			{
				String toolTipText = pane.ToolTipCaption;

				// An explicit ToolTipCaption wins. Otherwise the full text is shown only when
				// fewer characters were drawn than the text holds, that is, when it was cut off.
				if ( ( null == toolTipText || toolTipText.Length == 0 )
					&&   this.TextElement.Text != null &&
					this.TextElement.Text.Length > this.TextElement.CharactersRendered )
				{
					toolTipText = this.TextElement.Text;
				}
            
				// Always override whatever tooltip may be showing.
				dockMgr.ShowToolTip( this, toolTipText, true );
			}
			
			base.OnMouseHover();
		}
		
		/// <summary>
		/// Handler when mouse leaves the element. This is only called if element has had mouse enter,
		/// can't call derived method on mouse hover and then mouse leave will be ignored
		/// </summary>
		protected override void OnMouseLeave( )
		{
			UltraDockManager dockMgr = this.DockManager;

			if ( null != dockMgr )
				dockMgr.HideToolTip( );

			base.OnMouseLeave( );
		}

		/// <summary>
		/// Draws element's child elements.
		/// </summary>
		/// <param name="drawParams">Contains information for drawing the element.</param>
		protected override void DrawChildElements( ref UIElementDrawParams drawParams )
		{
			if ( null != this.DockManager )
			{
				UltraDockManager manager = this.DockManager;

				// The manager can suppress the caption image and text for this pane; the element
				// itself still exists.
				if ( false == manager.DrawCaptionImageAndText( this.Pane ) )
					return;
			}

			base.DrawChildElements( ref drawParams );
		}


    }
}
