using System.Windows.Forms;

using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;

namespace Infragistics.Win.UltraWinEditors
{
	/// <summary>
	/// UI element for UltraTextEditor.
	/// <seealso cref="UltraTextEditor"/>
	/// </summary>
	public class UltraTextEditorUIElement: ControlUIElementBase
	{
		private bool mouseOver = false;

		/// <summary>
		/// Initializes a new instance of UltraTextEditorUIElement.
		/// </summary>
		public UltraTextEditorUIElement( UltraTextEditor ultraTextEditor ) : base (ultraTextEditor, ultraTextEditor)
		{
		}

		#region PositionChildElements

		/// <summary>
		/// Positions the child elements of this element.
		/// </summary>
		protected override void PositionChildElements()
		{
			UltraTextEditor ultraTextEditor = this.Control as UltraTextEditor;

			// Cache the old child elements collection so the existing editor element
			// can be reused.
			//
			UIElementsCollection oldChildElements = this.childElementsCollection;
			if ( null != this.childElementsCollection )
				this.childElementsCollection = null;

            // Reusing the existing editor element keeps its state and avoids hooking its mouse
            // events a second time.
            EditorWithTextUIElement editorWithTextElement = (EditorWithTextUIElement)UIElement.ExtractExistingElement(
				oldChildElements,
				typeof(EditorWithTextUIElement),
				true );

            bool isNewElement = null == editorWithTextElement;
            
            editorWithTextElement = ultraTextEditor.ControlEditor.GetEmbeddableElement(
                this,
                ultraTextEditor.Owner,
                ultraTextEditor,
                true, 
                true,
                true,
                editorWithTextElement ) as EditorWithTextUIElement;

			editorWithTextElement.Rect = this.RectInsideBorders;

			this.ChildElements.Add( editorWithTextElement );

            // Mouse events are hooked only for a newly created element; hooking a reused one again
            // would attach the handlers twice.
            if ( isNewElement )
            {
                ultraTextEditor.HookIntoEditorMouseEvents( editorWithTextElement );
            }
		}

		#endregion PositionChildElements

        #region InitAppearance

        /// <summary>
        /// Overridden. Initializes the appearance for the control.
        /// </summary>
        /// <param name="appearance">Appearanec object.</param>
        /// <param name="requestedProps">Appearance flags indicating which properties are required.</param>
        protected override void InitAppearance( ref Infragistics.Win.AppearanceData appearance, ref Infragistics.Win.AppearancePropFlags requestedProps )
        {
            UltraTextEditor ultraTextEditor = (UltraTextEditor)this.Control;

            ultraTextEditor.ResolveAppearance( ref appearance, ref requestedProps );
        }

        #endregion // InitAppearance

        #region OnPreMouseDown

        /// <summary>
        /// Consumes mouse down message if the control has hookOsHandlers turned off.
        /// </summary>        
        protected override bool OnPreMouseDown( ref MouseMessageInfo msgInfo )
        {
            UltraTextEditor ultraTextEditor = (UltraTextEditor)this.Control;
            // While BypassMouseHandling is set, returning true consumes the message before the
            // base handling sees it.
            if ( null != ultraTextEditor && ultraTextEditor.BypassMouseHandling )
                return true;

            return base.OnPreMouseDown( ref msgInfo );
        }

        #endregion OnPreMouseDown

        #region OnMouseUp
        
		/// <summary>
		/// Handles MouseUp messages that are received when the control has hookOsHandlers turned off.
		/// </summary>
		/// <param name="e">Event arguments</param>
		/// <returns>Returns true to indicate that the messages should stop being processed.</returns>
		protected override bool OnMouseUp(MouseEventArgs e)
		{
            UltraTextEditor ultraTextEditor = (UltraTextEditor)this.Control;
            if ( null != ultraTextEditor && ultraTextEditor.BypassMouseHandling )
                return true;

			return base.OnMouseUp( e );
		}

        #endregion OnMouseUp

		#region BorderSides

		/// <summary>
		/// Border sides to use for drawing the border.
		/// </summary>
		public override System.Windows.Forms.Border3DSide BorderSides
		{
			get
			{
				return Border3DSide.All;
			}
		}

		#endregion // BorderSides

		#region OnMouseEnter

		/// <summary>
		/// Called when the mouse enters the element.
		/// </summary>
		protected override void OnMouseEnter( ) 
		{ 			
			this.mouseOver = true;
			
			UltraTextEditor ultraTextEditor = this.Control as UltraTextEditor;
			// With AlwaysInEditMode, active drawing depends on whether the mouse is over the
			// control, so the children are dirtied to redraw on enter.
			if ( ultraTextEditor.AlwaysInEditMode )
				this.DirtyChildElements( );

			base.OnMouseEnter( );
		}
		
		#endregion // OnMouseEnter

		#region OnMouseLeave

		/// <summary>
		/// Called when the mouse leaves the element.
		/// </summary>
		protected override void OnMouseLeave( )
		{
			this.mouseOver = false;

			UltraTextEditor ultraTextEditor = this.Control as UltraTextEditor;
			// Redraws on leave so an always-in-edit-mode control can return to its inactive look.
			if ( ultraTextEditor.AlwaysInEditMode )
				this.DirtyChildElements( );
			
			base.OnMouseLeave( );
		}

		/// <summary>
		/// Returns true if the mouse appears to exist over the element
		/// </summary>
		internal bool IsMouseOverElement 
		{
			get
			{
				// When the embeddable child exists, its hot-tracking state takes precedence over
				// the enter and leave flag kept on this element.
				EmbeddableUIElementBase editorWithTextElement = this.EmbeddableElement;
				if ( null != editorWithTextElement )
					return editorWithTextElement.IsHotTracking;

				return this.mouseOver;
			}
		}

		internal EmbeddableUIElementBase EmbeddableElement
		{
			get
			{
				return this.GetDescendant( typeof( EmbeddableUIElementBase ) ) as EmbeddableUIElementBase;
			}
		}
		#endregion // OnMouseLeave
	}
}
