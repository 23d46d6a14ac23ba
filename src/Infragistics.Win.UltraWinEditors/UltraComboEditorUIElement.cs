using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing.Design;

namespace Infragistics.Win.UltraWinEditors
{
	/// <summary>
	/// Control specific ui element for an UltraComboEditor.
	/// </summary>
	public class UltraComboEditorUIElement : ControlUIElementBase
	{
        private bool mouseOver = false;

	    /// <summary>
        /// The <see cref="UltraComboEditorUIElement"/> class constructor.
        /// </summary>
        /// <param name="ultraComboEditor">Parent control.</param>
		public UltraComboEditorUIElement(UltraComboEditor ultraComboEditor ) :
			base( ( System.Windows.Forms.Control ) ultraComboEditor, ( IUltraControl )ultraComboEditor )
		{
		}

		/// <summary>
		/// Positions its child elements.
		/// </summary>
		protected override void PositionChildElements()
		{
			UltraComboEditor combo = this.Control as UltraComboEditor;

			// if the child array has already been initialized then null it 
			// out so that new child elements can then be added as necessary
			//
			UIElementsCollection savedChildElements = this.childElementsCollection;
			// Clearing the collection lets the existing editor element be reused through
			// ExtractExistingElement instead of rebuilding it on every layout.
			if ( null != this.childElementsCollection )
				this.childElementsCollection = null;

            EditorWithComboUIElement editUIElement = (EditorWithComboUIElement)UIElement.ExtractExistingElement(savedChildElements, typeof(EditorWithComboUIElement), true);
			bool newElement = editUIElement == null;

			// The extracted element is passed back in so the editor can reuse it; the result is
			// assumed to be an EditorWithComboUIElement.
			editUIElement = combo.EditorWithCombo.GetEmbeddableElement(this, combo.Owner, combo, true, false, true, editUIElement) as EditorWithComboUIElement;

			// The editor element fills the whole area inside the borders.
			editUIElement.Rect = this.RectInsideBorders;

			// add the edit sub-object
			this.ChildElements.Add(editUIElement);

			// Mouse events are hooked only for a newly created element, so a reused element is
			// never subscribed twice.
			if (newElement)
				combo.HookIntoEditorMouseEvents(editUIElement); 
		}

		/// <summary>
		/// Resolves the appearance object for the element.  Overrideables must ensure
		/// that they clean up after themselves.
		/// </summary>
		/// <param name="appearance">Reference to an AppearanceData object that will have its properties populated.</param>
		/// <param name="requestedProps">Specifies the properties that are being requested from the appearance.</param>
		protected override void InitAppearance(ref Infragistics.Win.AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			UltraComboEditor owner = (UltraComboEditor)this.Control;
			owner.ResolveAppearance( ref appearance, ref requestedProps );
		}

		/// <summary>
		/// preprocess mouse-down. false can be returned to indicate that the base class
		/// should not be called..
		/// </summary>
		/// <param name="msgInfo">ref MouseMessageInfo struct</param>
		/// <returns>a bool indicating whether to continue the base-class implementation or not.</returns>
		protected override bool OnPreMouseDown( ref Infragistics.Win.MouseMessageInfo msgInfo )
		{
			UltraComboEditor ultraComboEditor = ( UltraComboEditor ) this.Control;

			// When the control asks to bypass mouse handling, true is returned without calling the
			// base handler.
			if ( null != ultraComboEditor
				&& ultraComboEditor.BypassMouseHandling )
				return true;

            return base.OnPreMouseDown(ref msgInfo);
        }

		/// <summary>
		/// Called when the left mouse button is released. If false is returned
		/// base class is not called.
		/// </summary>
		/// <param name="e">Event arguments</param>
		/// <returns>False if the base class should be called.</returns>
		protected override bool OnMouseUp( System.Windows.Forms.MouseEventArgs e )
		{
			UltraComboEditor ultraComboEditor = ( UltraComboEditor ) this.Control;

			if ( null != ultraComboEditor
				&& ultraComboEditor.BypassMouseHandling )
				return true;

			return base.OnMouseUp( e );
		}

		/// <summary>
		/// Called when the mouse enters the UI element.
		/// </summary>
		protected override void OnMouseEnter()
		{
			this.mouseOver = true;

			UltraComboEditor ultraComboEditor = this.Control as UltraComboEditor;
			
			// Button visibility depends on hover in this mode, so children are re-laid out to show
			// the button.
			if ( ultraComboEditor.DropDownButtonDisplayStyle == ButtonDisplayStyle.OnMouseEnter )
				this.DirtyChildElements( true );
			
			base.OnMouseEnter ();
		}

		/// <summary>
		/// Called when the mouse leaves the UI element.
		/// </summary>
		protected override void OnMouseLeave()
		{
			this.mouseOver = false;

			UltraComboEditor ultraComboEditor = this.Control as UltraComboEditor;
			
			// Leaving also re-lays out when AlwaysInEditMode is set, because DrawAsActive depends
			// on hover in that case.
			if ( ultraComboEditor.DropDownButtonDisplayStyle == ButtonDisplayStyle.OnMouseEnter
				|| ultraComboEditor.AlwaysInEditMode )
				this.DirtyChildElements( true );
			
			base.OnMouseLeave ();
		}

		/// <summary>
		/// Specified the indented border sides.
		/// </summary>
		public override System.Windows.Forms.Border3DSide BorderSides 
		{
			get
			{
				return Border3DSide.Left |
					Border3DSide.Top | 
					Border3DSide.Bottom |
					Border3DSide.Right |
					Border3DSide.Middle;
			}
		}

		/// <summary>
		/// Returns true if the drop down button should be displayed.
		/// </summary>
		internal bool ShouldDisplayDropdown
		{
			get
			{
				UltraComboEditor ultraComboEditor = this.Control as UltraComboEditor;
				// In the designer the button is shown unless it is set to Never, so the layout
				// stays visible.
				if ( ultraComboEditor.IsDesignMode
					&& ultraComboEditor.DropDownButtonDisplayStyle != ButtonDisplayStyle.Never )
					return true;

				if (  ultraComboEditor.DropDownButtonDisplayStyle == ButtonDisplayStyle.Always )
					return true;

				if (  ultraComboEditor.DropDownButtonDisplayStyle == ButtonDisplayStyle.Never )
					return false;

				if (  ultraComboEditor.DropDownButtonDisplayStyle == ButtonDisplayStyle.OnMouseEnter )
				{
					// When an editor child exists its edit mode keeps the button visible;
					// otherwise control focus is used.
					EditorWithComboUIElement element = this.GetDescendant(typeof(EditorWithComboUIElement)) as EditorWithComboUIElement;
					if ( element != null )
						return this.mouseOver || element.Editor.IsInEditMode;

					return this.mouseOver || ultraComboEditor.ContainsFocus;
				}    
				
				// Any other display style shows the button.
				return true;
			}
		}
        
		/// <summary>
		/// Returns true if the mouse is hot tracking the element.
		/// </summary>
		internal bool IsMouseOverElement
		{
			get
			{
				// Hot tracking of the embeddable child takes priority over this element's own
				// enter and leave state.
				if ( null != this.EmbeddableElement )
					return this.EmbeddableElement.IsHotTracking;
		
				return this.mouseOver;
			}
		}

		/// <summary>
		/// Returns the embeddable editor child element (if present).
		/// </summary>
		internal EmbeddableUIElementBase EmbeddableElement
		{
			get
			{
				return this.GetDescendant(typeof(EmbeddableUIElementBase)) as EmbeddableUIElementBase;
			}
		}
	}
}
