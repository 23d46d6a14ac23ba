using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinExplorerBar
{
    /// <summary>
    /// ScollButtonUIElement class for the ScrollButtons at the top and bottom of a Navigatin Pane element.
    /// </summary>
    public class ListbarScrollButtonUIElement : ScrollButtonUIElement
    {
        #region Constructors
        /// <summary>
        /// Constructor. Initializes a new instance of the ListbarScrollButtonUIElement class.
        /// </summary>
        /// <param name="parent">Parent element</param>
        /// <param name="scrollButton">ScrollButton constant that determines if this is a Up button or Down button.</param>
        public ListbarScrollButtonUIElement( UIElement parent, ScrollButton scrollButton )
            : base( parent, scrollButton )
        {
        }
        #endregion Constructors

        #region Protected/Internal Methods

        #region DrawForeground
        /// <summary>
        /// Called when the foreground of the element should be drawn.
        /// </summary>
        /// <param name="drawParams">A UIElementDrawParams structure containing various properties normally passed as methods arguments that are used during drawing.</param>
        protected override void DrawForeground( ref UIElementDrawParams drawParams )
        {
            base.DrawForeground( ref drawParams );
        }
        #endregion DrawForeground

        #region ButtonStyle
        /// <summary>
        /// Returns the current UIElementButtonStyle for this UIElement, used for proper drawing of the border of the Button.
        /// </summary>
        /// <remarks>
        /// If this UIElement does not wish to draw a border, the UIElementButtonStyle should be set to 
        /// ComponentButtonStyle.UseControlDefault and UseAppearanceBorderThickness should be set to False.  
        /// Also if this property is not overridden, the current border thickness will be attempted to be 
        /// drawn depending upon the BorderStyle used 
        /// </remarks>
        public override UIElementButtonStyle ButtonStyle
        {
            get
            {
                // Group is the control's selected group and is dereferenced without a null check,
                // so the button style is only available while the control has a selected group.
                return this.Group.SettingsResolved.HeaderButtonStyle;
            }
        }
        #endregion ButtonStyle

        #region OnMouseEnter
        /// <summary>
        /// Called when the MouseEnter event fires on this UIElement
        /// </summary>
        protected override void OnMouseEnter()
        {
            // The finally block dirties the children even if the base handler throws, so the arrow
            // image is always redrawn with the new hot state.
            try
            {
                base.OnMouseEnter();
            }
            finally
            {
                // Dirty the child elements to force a repaint
                // of the scroll arrow image.
                //
                this.DirtyChildElements(true);
            }
        }
        #endregion OnMouseEnter

        #region OnMouseLeave
        /// <summary>
        /// Called when the MouseLeave event fires on this UIElement
        /// </summary>
        protected override void OnMouseLeave()
        {
            try
            {
                base.OnMouseLeave();
            }
            finally
            {
                // Dirty the child elements to force a repaint
                // of the scroll arrow image.
                //
                this.DirtyChildElements(true);
            }
        }
        #endregion OnMouseLeave

        #region InitAppearance
        /// <summary>
        /// Initializes the passed in AppearanceData with the appropriate properties 
        /// from the object represented by the UIElement.
        /// </summary>
        /// <param name="appearance">The structure to be initialized.</param>
        /// <param name="requestedProps">The properties that are being requested</param>
        protected override void InitAppearance(
            ref AppearanceData appearance,
            ref AppearancePropFlags requestedProps)
        {
            // Without an owning explorer bar or a selected group no appearance is resolved here,
            // and the base initialization is skipped too.
            if (this.Group == null || this.ExplorerBar == null)
                return;

            this.Group.ResolveScrollButtonAppearance(
                ref appearance, 
                ref requestedProps, 
                this.IsMouseOver );

            // On a pressed XP-style listbar button with a real gradient, swapping the two back
            // colors reverses the gradient so the button looks pushed in. It runs after the group
            // resolves the appearance and before the base class fills whatever is still unset.
            if ( !this.ExplorerBar.IsExplorerBarStyle && this.ExplorerBar.IsViewStyleXP && 
                 this.IsMouseDownAndOver &&
                 appearance.BackGradientStyle != GradientStyle.None && appearance.BackGradientStyle != GradientStyle.Default )
			{
				System.Drawing.Color backColor2 = appearance.BackColor2;
				appearance.BackColor2 = appearance.BackColor;
				appearance.BackColor = backColor2;
			}

            base.InitAppearance( ref appearance, ref requestedProps );
        }
        #endregion InitAppearance

        #region DrawTheme
        /// <summary>
        /// Returns or sets a flag indicating if the element should be drawn using themes.
        /// </summary>
        /// <param name="drawParams">A UIElementDrawParams structure containing various properties normally passed as methods arguments that are used during drawing.</param>
        protected override bool DrawTheme(ref UIElementDrawParams drawParams)
        {
            if (this.ExplorerBar == null)
                return false;

            // Themed drawing is allowed only in the ExplorerBar and Office2003 view styles, and
            // even then only if the base class also agrees.
            return
                (this.ExplorerBar.IsViewStyleExplorerBar ||
                this.ExplorerBar.IsViewStyleOffice2003) &&
                base.DrawTheme(ref drawParams);
        }
        #endregion DrawTheme

        #region OnClick
        /// <summary>
        /// Called when this UIElement has been clicked.
        /// </summary>
        protected override void OnClick()
        {
            if (!this.Enabled)
                return;

            try
            {
                // Scroll up or down
                //
                bool scrollUp = ScrollButtonType == ScrollButton.Up;

                // When the down button is clicked with the last item already fully shown there is
                // nothing to scroll, so mouse capture is released and repeated clicks stop.
                if ( !scrollUp && this.Group.IsLastItemFullyVisible )
                {
                    this.ControlElement.TerminateCapture();
                    return;
                }

                ScrollEventType scrollEventType =
                    scrollUp ? ScrollEventType.SmallDecrement : ScrollEventType.SmallIncrement;

                this.Group.DoVerticalScroll_Listbar(scrollEventType);

                // Once scrolling reaches either end, capture is dropped so auto-repeat does not
                // keep firing against the limit.
                if ( ( !scrollUp && this.Group.IsLastItemFullyVisible )
                    || ( scrollUp && this.Group.ItemScrollPosition == 0 ) )
                    this.ControlElement.TerminateCapture();

                // Force a recalc outside of the paint to prevent excessive flashing.
                this.ExplorerBar.UIElement.DirtyChildElements(true);
            }
            finally
            {
                // The base click runs in the finally block, so it still happens after the early
                // return for the fully visible last item.
                base.OnClick();
            }
        }
        #endregion OnClick

        #endregion Protected/Internal Methods

        #region Public Properties

        #region ExplorerBar
        /// <summary>
        /// Returns the UltraExplorerBar control that owns this element.
        /// </summary>
        public UltraExplorerBar ExplorerBar
        {
            get
            {
                return this.Control as UltraExplorerBar;
            }
        }
        #endregion ExplorerBar

        #region Group
        /// <summary>
        /// Returns the currently selected group of the owning control.
        /// </summary>
        public UltraExplorerBarGroup Group
        {
            get
            {
                return this.ExplorerBar.SelectedGroup;
            }
        }
        #endregion Group

        #endregion Public Properties

        #region Internal/Private Methods

        #region VerifyEnabledState

        internal void VerifyEnabledState()
        {
            // A disabled group or a group with no items disables both buttons, whatever the
            // group's own up or down state says.
            if ( !this.Group.EnabledResolved )
            {
                this.Enabled = false;
                return;
            }
            
            if ( this.Group.Items.Count == 0 )
            {
                this.Enabled = false;
                return;
            }

            bool scrollUp = ScrollButtonType == ScrollButton.Up;
            if ( scrollUp )
                this.Enabled = this.Group.UpItemScrollButtonEnabledState;
            else
                this.Enabled = this.Group.DownItemScrollButtonEnabledState;

        }
        #endregion //VerifyEnabledState

        #endregion Internal/Private Methods
    }
}
