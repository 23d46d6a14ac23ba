using System;
using System.Diagnostics;
using System.Windows.Forms;
using System.Security.Permissions;
using System.Runtime.Remoting;

using Infragistics.Win;
using Infragistics.Win.UltraWinMaskedEdit;

namespace Infragistics.Win.UltraWinEditors
{
	/// <summary>
	/// UIElement class for the UltraDateTimeEditor control
	/// </summary>
	public class UltraDateTimeEditorUIElement : ControlUIElementBase
	{
		/// <summary>
		/// Tracks hover only when no embeddable child exists; IsMouseOverElement prefers the
		/// child's hot-tracking state.
		/// </summary>
		private bool mouseOver = false;

        /// <summary>
		/// Initializes a new UltraDateTimeEditorUIElement.
		/// </summary>
		/// <param name="ultraDateTimeEditor">The control to be associated with this UIElement.</param>
		public UltraDateTimeEditorUIElement(UltraDateTimeEditor ultraDateTimeEditor) 
			: base(ultraDateTimeEditor, ultraDateTimeEditor) 
		{
		}


        /// <summary>
		/// Method for positioning and creating the element's child elements.
		/// </summary>
		protected override void PositionChildElements() 
		{
			Infragistics.Win.UltraWinEditors.UltraDateTimeEditor	control = this.Control as Infragistics.Win.UltraWinEditors.UltraDateTimeEditor;

			// If we just recreated the element, no sense in extracting it as
			// it's not gonna exist. Remember the previous collection
			// and null childElementsCollection.
			//
			// -----------------------------------------------------------------------------------------
			UIElementsCollection oldCollection = this.childElementsCollection;
			// Clearing the collection forces ChildElements to build a fresh one, while
			// oldCollection still lets the existing editor element be reused instead of recreated.
			if ( null != this.childElementsCollection )
				this.childElementsCollection = null;

			Debug.Assert( null != this.Parent && null != this.Parent.ChildElements );

			DateTimeEditorUIElement existingTextBoxElement = (DateTimeEditorUIElement)
				UIElement.ExtractExistingElement( oldCollection, typeof(DateTimeEditorUIElement), true );

		
			// The existing element is passed in so the editor can reuse it and keep its state
			// across layouts.
			DateTimeEditorUIElement dateEditorElement = control.DateTimeEditor.GetEmbeddableElement(this, control.Owner, control, true, false, true, 
				( EmbeddableUIElementBase )existingTextBoxElement) as DateTimeEditorUIElement;

			// The child fills the area inside this element's borders.
			dateEditorElement.Rect = this.RectInsideBorders;

			this.ChildElements.Add( dateEditorElement );
			// -----------------------------------------------------------------------------------------
		}

		/// <summary>
        /// Resolves the element's appearance from the owner editor control.
        /// </summary>
        protected override void InitAppearance(ref Infragistics.Win.AppearanceData appearance, ref Infragistics.Win.AppearancePropFlags requestedProps) 
		{
			UltraDateTimeEditor control = (UltraDateTimeEditor)this.Control;

			control.ResolveAppearance( ref appearance, ref requestedProps );
		}

		// Overrode OnPreMouseDown so we can activate the editor
		// this is needed when the editor is in design mode since
		// we don't have the benefit of getting focus automatically
		// when it isn't
		//
		protected override bool OnPreMouseDown( ref Infragistics.Win.MouseMessageInfo msgInfo )
		{
			// DateTime editor renders itself automatically so it
			// isn't always in edit mode.
			// Therefore put it in edit mode when it is clicked.
			//
			UltraDateTimeEditor control = this.Control as UltraDateTimeEditor;

			// A click always returns false below, so the base mouse handling still runs after edit
			// mode is entered.
			DateTimeEditorUIElement editorElement = this.GetDescendant(typeof(DateTimeEditorUIElement)) as DateTimeEditorUIElement;

			// put the editor in edit mode 
			//
			if ( editorElement != null 
				&& editorElement.Editor.IsInEditMode == false )
			{
				// EnterEditMode runs first, then the owner is notified; the owner's own
				// IsInEditMode guard then skips a second entry.
				editorElement.Editor.EnterEditMode( editorElement );

				editorElement.Owner.OnEnterEditor( editorElement.Editor );

				// Focus is set last so the control's focus handling sees the editor already in
				// edit mode.
				control.Focus();
			}

			return false;
		}

		/// <summary>
		/// Called when the mouse moves into the bounds of the element, or a child element.
		/// </summary>
		protected override void OnMouseEnter( ) 
		{
			mouseOver = true;

			UltraDateTimeEditor control = this.Control as UltraDateTimeEditor;

			// We need to mark the child elements as dirty if we are
			// drawing the spinner or dropdown button on mouse enter.
			//
			if (
				// If the dropdown button is turned on, then we need to dirty 
				// so that gets drawn once the mouse moves over us.
				control.DropDownButtonDisplayStyle == ButtonDisplayStyle.OnMouseEnter ||

				// Same for the spinner
				control.SpinButtonDisplayStyle == ButtonDisplayStyle.OnMouseEnter ||

				// Same for Virtual Editors
				control.AlwaysInEditMode)
			{
				// Child elements are dirtied so the buttons and virtual editor are drawn once the
				// mouse is over the control.
				this.DirtyChildElements();
			}
   

			base.OnMouseEnter ();
		}

		/// <summary>
		/// Called when the mouse has moved out of the bounds of the element, or a child element.
		/// </summary>
		protected override void OnMouseLeave( ) 
		{
			// The flag is cleared before dirtying so the repaint sees the mouse as gone and hides
			// OnMouseEnter buttons.
			mouseOver = false;

			UltraDateTimeEditor control = this.Control as UltraDateTimeEditor;       

			// We need to mark the child elements as dirty if we are
			// drawing the spinner or dropdown button on mouse enter.
			//
			if (
				// If the dropdown button is turned on, then we need to dirty 
				// so that gets turned off once the mouse moves away.
				control.DropDownButtonDisplayStyle == ButtonDisplayStyle.OnMouseEnter ||

				// Same for the spinner
				control.SpinButtonDisplayStyle == ButtonDisplayStyle.OnMouseEnter ||

				// Same for Virtual Editors
				control.AlwaysInEditMode)
			{
				this.DirtyChildElements();
			}

			base.OnMouseLeave ();
		}

		/// <summary>
        /// The border style of the element.  If this value is UIElementBorderStyle.Default, then the
        /// element will automatically resolve the best border style to use, through GetBorderStyle.
        /// </summary>   
        public override UIElementBorderStyle BorderStyle 
		{
			get 
			{
				// BorderStyle is always None, while BorderSides still lists all sides, so this
				// element itself draws no frame.
				return UIElementBorderStyle.None;
			}
		}

		/// <summary>
        /// The BorderSides of the element.
        /// </summary>        
        public override System.Windows.Forms.Border3DSide BorderSides 
		{
			get 
			{
				return Border3DSide.Top		|
					Border3DSide.Left		|
					Border3DSide.Right		|
					// Include the bottom side.
					//
					Border3DSide.Bottom		|
					Border3DSide.Middle;	
			}
		}

		internal bool ShouldDisplayDropdown
		{
			get
			{
				UltraDateTimeEditor control = this.Control as UltraDateTimeEditor;

				// Get the dropdown button display style from the editor
				//
				if (control.DropDownButtonDisplayStyle == ButtonDisplayStyle.Always)
					return true;
			
				if ( control.DropDownButtonDisplayStyle == ButtonDisplayStyle.Never )
					return false;

				// Need to use the IsDesignMode property because there are spots 
				// in our code which use a virtual control.
				//
				return  ( control.DropDownButtonDisplayStyle == ButtonDisplayStyle.OnMouseEnter
					&& ( this.IsMouseOverElement || control.DateTimeEditor.IsInEditMode || control.IsDesignMode));
			}
		}

		internal bool ShouldDisplaySpinButtons
		{
			get
			{
				UltraDateTimeEditor control = this.Control as UltraDateTimeEditor;

				// Get the spinbutton display style from the editor
				//
				if (control.SpinButtonDisplayStyle == ButtonDisplayStyle.Always)
					return true;
			
				if ( control.SpinButtonDisplayStyle == ButtonDisplayStyle.Never )
					return false;

				// Need to use the IsDesignMode property because there are spots 
				// in our code which use a virtual control.
				//
				return  ( control.SpinButtonDisplayStyle == ButtonDisplayStyle.OnMouseEnter
					&& ( this.IsMouseOverElement || control.DateTimeEditor.IsInEditMode || control.IsDesignMode));
			}
		}

		/// <summary>
		/// Hover is read from the embeddable child when it exists, because the mouse is usually
		/// over that child.
		/// </summary>
		internal bool IsMouseOverElement
		{
			get
			{
				if ( this.EmbeddableElement != null )
					return this.EmbeddableElement.IsHotTracking;

				return this.mouseOver;
			}
		}
        
		internal EmbeddableUIElementBase EmbeddableElement
		{
			get
			{
				// Returns null until PositionChildElements has created the child element.
				return this.GetDescendant(typeof(EmbeddableUIElementBase)) as EmbeddableUIElementBase;
			}
		}
    }
}
