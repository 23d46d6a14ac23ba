using System.ComponentModel;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;

namespace Infragistics.Win.UltraWinEditors
{
	#region EditorWithTextDropDownControlUIElementBase

    /// <summary>
    /// Control-level element that hosts exactly one embeddable editor element, sized to the area
    /// inside its borders, and tracks whether the mouse is over it.
    /// </summary>
    public class EditorWithTextDropDownControlUIElementBase : Infragistics.Win.ControlUIElementBase
    {
		private bool mouseOver = false;

        /// <summary>
		/// Constructor
		/// </summary>
		/// <param name="editor"></param>
		public EditorWithTextDropDownControlUIElementBase( EditorWithTextDropDownControlBase editor ) : base( editor, editor )
		{		
		}
		
		/// <summary>
		/// Positions the child elements.
		/// </summary>
		protected override void PositionChildElements()
		{
			EditorWithTextDropDownControlBase control = this.Control as EditorWithTextDropDownControlBase;

			// Reset the cached child elements collection before extracting the existing element.
			// 
			UIElementsCollection curChildElements = this.childElementsCollection;
			if ( null != childElementsCollection ) 
				childElementsCollection = null;

            
            // The existing child is pulled out of the old collection so the editor can reuse it;
            // the collection was detached first so the lookup searches the previous children, not
            // a fresh empty list.
            EditorWithTextAndDropDownUIElementBase oldEmbeddableElement = (Infragistics.Win.EditorWithTextAndDropDownUIElementBase)UIElement.ExtractExistingElement(
                    curChildElements,
                    control.ControlEditor.GetEmbeddableElementType(), true);

			// Mouse hooks are attached only when the editor had to build a new element, so a
			// reused element is never hooked twice.
			bool newElement = ( null == oldEmbeddableElement );

            // The cast is unchecked by a null test, so the editor must return an element derived
            // from EditorWithTextAndDropDownUIElementBase or the next line throws.
            Infragistics.Win.EditorWithTextAndDropDownUIElementBase editElement = control.ControlEditor.GetEmbeddableElement(
					this, control.Owner, control, true, false, true, 
					oldEmbeddableElement ) as Infragistics.Win.EditorWithTextAndDropDownUIElementBase ;

			editElement.Rect = this.RectInsideBorders;

			this.ChildElements.Add( editElement );

			if ( newElement )
				control.HookIntoEditorMouseEvents( editElement );
			
			
			
		}

		/// <summary>
		/// Initializes the appearance.
		/// </summary>
		/// <param name="appearance">AppearanceData structure</param>
		/// <param name="requestedProps">AppearancePropFlags structure</param>
		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
						             
			// Appearance resolution is delegated wholly to the control, so this element adds no
			// defaults of its own.
			EditorWithTextDropDownControlBase control = (EditorWithTextDropDownControlBase)this.Control;

            
            control.ResolveAppearance( ref appearance, ref requestedProps );

		}

		
		/// <summary>
		/// Called when the pre mouse down is triggered.
		/// </summary>
		/// <param name="msgInfo">MouseMessageInfo structure</param>
		/// <returns></returns>
		protected override bool OnPreMouseDown( ref MouseMessageInfo msgInfo)
		{		
			EditorWithTextDropDownControlBase editor = (EditorWithTextDropDownControlBase)this.Control;
			// Returning true while the control bypasses mouse handling stops the base element from
			// processing the press.
			if ( null != editor && editor.BypassMouseHandling )
				return true;
			
			return base.OnPreMouseDown( ref msgInfo );
		}

		/// <summary>
		/// OnMouseUp.
		/// </summary>
		/// <param name="e"></param>
		/// <returns>Return boolean.</returns>
		protected override bool OnMouseUp(System.Windows.Forms.MouseEventArgs e)
		{


			EditorWithTextDropDownControlBase editor = (EditorWithTextDropDownControlBase)this.Control;
						
			// Mirrors the pre mouse down check so a bypassed press is not followed by an unhandled
			// release.
			if ( null != editor && editor.BypassMouseHandling )
				return	true;
			
			return base.OnMouseUp(e);
		}
		
		/// <summary>
		/// Invoked when the mouse enters the control.
		/// </summary>
		protected override void  OnMouseEnter()
		{
            // The flag is set before the children are dirtied so the rebuild sees the mouse as
            // over the control.
            mouseOver = true;

			EditorWithTextDropDownControlBase edControl = this.Control as EditorWithTextDropDownControlBase;
			
			// Only the OnMouseEnter style changes the button's visibility on hover, so other
			// styles skip the redraw.
			if ( edControl.DropDownButtonDisplayStyle == ButtonDisplayStyle.OnMouseEnter )
				this.DirtyChildElements( true );
			
			base.OnMouseEnter ();
            
		}

		/// <summary>
		/// Invoked when the mouse leaves the control.
		/// </summary>
		protected override void  OnMouseLeave()
		{
            mouseOver = false;

			
			EditorWithTextDropDownControlBase edControl = this.Control as EditorWithTextDropDownControlBase;

			// Always-in-edit-mode controls are also redrawn on leave, unlike on enter.
			if ( edControl.DropDownButtonDisplayStyle == ButtonDisplayStyle.OnMouseEnter || edControl.AlwaysInEditMode )
				this.DirtyChildElements( true );

			base.OnMouseLeave ();
            
		}

		#region BorderSides

		/// <summary>
		/// Keep the border uniform to the way it is in the embeddable calc element.
		/// </summary>
		public override System.Windows.Forms.Border3DSide BorderSides
		{
			get 
			{
				// Every side plus the middle is drawn, so the control border matches the
				// embeddable element.
				return Border3DSide.Left | Border3DSide.Bottom | Border3DSide.Top | Border3DSide.Right | Border3DSide.Middle ;
			}
		}

		#endregion // BorderSides

	

		internal bool ShouldDisplayDropdown
		{
			get 
			{                
				EditorWithTextDropDownControlBase control = this.Control as EditorWithTextDropDownControlBase;

				// In design mode the button shows for every style except Never, including
				// OnMouseEnter.
				if ( control.IsDesignMode && control.DropDownButtonDisplayStyle != ButtonDisplayStyle.Never )
					return true;

				if ( control.DropDownButtonDisplayStyle == ButtonDisplayStyle.Always )
					return true;
				
				if ( control.DropDownButtonDisplayStyle == ButtonDisplayStyle.Never )
					return false;

				if ( control.DropDownButtonDisplayStyle == ButtonDisplayStyle.OnMouseEnter )
				{
					// With an embeddable element, edit mode rather than control focus keeps the
					// button visible after the mouse leaves.
					EditorWithTextAndDropDownUIElementBase embeddableElement = this.GetDescendant( typeof( EditorWithTextAndDropDownUIElementBase ) ) as EditorWithTextAndDropDownUIElementBase ;                    
					
					if ( null != embeddableElement )
						return this.mouseOver || embeddableElement.Editor.IsInEditMode;
					else
						return this.mouseOver || this.Control.ContainsFocus;
				} 
				else
					// OnFocus means dropdown should always be there, even in design mode. This is to be in line with the behavior
					// of the existing editors.
					// 
					return true;
			}
		}

		#region IsMouseOverElement

		internal bool IsMouseOverElement
		{
			get
			{
				// When an embeddable element exists its hot tracking wins over this element's own
				// flag.
				if ( null != EmbeddableElement )
					return EmbeddableElement.IsHotTracking;

				return this.mouseOver;
			}
		}

		#endregion // IsMouseOverElement

		#region EmbeddableElement

		// A convenience property to get to the embeddable element.
		// 
		internal EmbeddableUIElementBase EmbeddableElement
		{
			get
			{
				return GetDescendant( typeof( EmbeddableUIElementBase ) ) as EmbeddableUIElementBase;
			}
		}
		
		#endregion // EmbeddableElement
	}

	#endregion 

}
