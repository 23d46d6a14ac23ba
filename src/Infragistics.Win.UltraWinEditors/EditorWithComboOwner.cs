using System;

using Infragistics.Win.UltraWinMaskedEdit;  

namespace Infragistics.Win.UltraWinEditors
{
	/// <summary>
	/// The owner context that provides the UltraComboEditor class
	/// as the context to the embeddable editors
	/// </summary>
	public class EditorWithComboOwner : TextEditorControlOwnerBase
	{
		private UltraComboEditor control = null;

		private EditorWithCombo embeddableEditor = null;

		/// <summary>
		/// Initializes a new instance of the <see cref="EditorWithComboOwner"/> class.
		/// </summary>
		/// <param name="control">UltraComboEditor control for which this context is being created.</param>
		public EditorWithComboOwner(UltraComboEditor control) : base( control )
		{
			// A null control is rejected here, so every later member can dereference the control
			// without checking it.
			if ( null == control )
				throw new System.ArgumentException( Shared.SR.GetString("LE_V2_Exception_3" ) );

			this.control = control;
			// The editor is captured once at construction; ShouldDrawFocus reads its dropped-down
			// state through this reference.
			this.embeddableEditor = control.EditorWithCombo;
		}

		/// <summary>
		/// Returns the type of the data being edited
		/// </summary>
		/// <param name="ownerContext">The owner context object</param>
		/// <returns></returns>
		public override Type GetDataType( object ownerContext )
		{

			// The combo edits values of any type, so the data type is always reported as object
			// rather than taken from the list.
			return typeof(object);
		}

		/// <summary>
		/// Returns the current value
		/// </summary>
		/// <param name="ownerContext">The owner context object</param>
		/// <returns></returns>
		public override object GetValue( object ownerContext )
		{
			return control.Value;
		}

		/// <summary>
		/// Resolves an appearance that a child embeddable object
		/// of the editor should use to position itself.
		/// </summary>
		/// <param name="ownerContext">The owner context object</param>
		///	<param name="appearance">The appearance which should be modified</param>
		///	<param name="requestedProps">The props requested - those props that don't have datavalues are the ones that should be resolved.
		///	Props that have been resolved should removed from the requestedProps flags. </param>
		///	<param name="area">The area of the control for which an appearance should be resolved</param>
		///	<param name="hotTracking">True if the element should be painted as active because it/or its owner is in hottracking</param>
		///	<param name="customArea">A custom area requested for. Only used when <paramref name="area"/> is <b>EmbeddableEditorArea.Custom</b></param>
		///	<returns>True if successful</returns>
		public override bool ResolveAppearance(object ownerContext, ref AppearanceData appearance, ref AppearancePropFlags requestedProps, EmbeddableEditorArea area, bool hotTracking, string customArea)
		{

			bool result = false;

			// Each area is routed to its own resolver on the control; any area not matched below
			// leaves the appearance untouched and returns false.
			if ( area == EmbeddableEditorArea.EditButton )
			{
				this.control.ResolveButtonAppearance(ref appearance, ref requestedProps);
				result = true;
			}
			else if ( area == EmbeddableEditorArea.DropDownSelectedItem )
			{
				this.control.ResolveItemAppearance(ref appearance, ref requestedProps);
				result = true;
			}
			else if ( area == EmbeddableEditorArea.Display || area == EmbeddableEditorArea.Editor )
			{
				this.control.ResolveAppearance(ref appearance, ref requestedProps);
				result = true;
			}
			else if ( area == EmbeddableEditorArea.Custom &&
				customArea.Equals("SelectedText") )
			{
				// Unlike the other branches, success here depends on what the control reports
				// rather than being forced to true.
				result = this.control.ResolveSelectedTextAppearance( ref appearance, ref requestedProps );
			}

			return result;
		}

		/// <summary>
		/// Indicates whether a focus indicator should be drawn around the embeddable element
		/// </summary>
		/// <param name="ownerContext">The owner context object</param>
		/// <returns></returns>
		public override bool ShouldDrawFocus(object ownerContext)
		{
			// A focus rectangle is drawn only for the list-only style, and only while the list is
			// closed and the control has focus.
			return this.control.DropDownStyle == DropDownStyle.DropDownList
                && !this.embeddableEditor.IsDroppedDown
				&& this.control.Focused;
		}

		/// <summary>
		/// Returns true if the embeddable editor must select from the value list
		/// </summary>
		/// <param name="ownerContext">The owner context object</param>
		/// <returns></returns>
		public override bool MustSelectFromList(object ownerContext)
		{
			return this.control.DropDownStyle == DropDownStyle.DropDownList;
		}

		/// <summary>
		/// Gets the button style of the embeddable editors edit button
		/// </summary>
		/// <param name="ownerContext">ownerContext The owner context object</param>
		/// <param name="buttonStyle">buttonStyle The button style object</param>
		/// <returns>True if the value was retrieved</returns>
		public override bool GetButtonStyle(object ownerContext, out UIElementButtonStyle buttonStyle)
		{
			buttonStyle = this.control.ButtonStyleResolved;
			return true;
		}

		/// <summary>
		/// Returns a <see cref="DefaultableBoolean"/> value which determines whether the element should be drawn as active
		/// </summary>
		/// <param name="ownerContext">The owner context object</param>
		/// <returns></returns>
		public override DefaultableBoolean DrawAsActive(object ownerContext)
		{
			// At design time the element is always drawn active so the designer shows its active
			// look.
			if ( this.DesignMode )
				return DefaultableBoolean.True;

			// With AlwaysInEditMode and a non-default display style, the active look follows focus
			// or mouse hover; it falls through only when no UI element exists yet.
			if ( this.control.AlwaysInEditMode 
				&& this.control.DisplayStyle != EmbeddableElementDisplayStyle.Default )
			{
				if( this.control.ContainsFocus )
					return DefaultableBoolean.True;

				UltraComboEditorUIElement element = this.control.UIElement;
				if( element != null )
				{
					if( element.IsMouseOverElement )
						return DefaultableBoolean.True;
					return DefaultableBoolean.False;
				}
			}

			// A styled control on a form that is not active is drawn inactive even if other state
			// would allow it.
			if ( this.control.DisplayStyle != EmbeddableElementDisplayStyle.Default 
				&& !Utilities.IsControlOnActiveForm(this.control) )
			{
				return DefaultableBoolean.False;
			}

			return DefaultableBoolean.Default;
		}

		/// <summary>
		/// Gets the object that may be used by an embeddable editor to obtain additional context in the <see cref="EmbeddableEditorBase.Cut"/>, <see cref="EmbeddableEditorBase.Paste"/> or <see cref="EmbeddableEditorBase.Copy"/> methods and the <see cref="EmbeddableEditorBase.SelectedText"/> property
		/// </summary>
		/// <param name="ownerContext">The owner context object</param>
		/// <returns></returns>
		public override object GetEditorContext( object ownerContext )
		{
			// The selected index is handed to the editor as clipboard and selected-text context.
			return control.SelectedIndex;
		}

		/// <summary>
		/// Gets the value list that is associated with the control
		/// </summary>
		/// <param name="ownerContext">The owner context object</param>
		/// <returns>The value list or a null</returns>
		public override IValueList GetValueList(object ownerContext)
		{
			return this.control.ValueList;
		}

		/// <summary>
		/// Indicates whether AutoComplete is enabled for the editors
		/// </summary>
		/// <param name="ownerContext">The owner context object</param>
		/// <returns>True if autocomplete is enabled</returns>
		public override bool GetAutoEdit(object ownerContext)
		{
            return this.control.AutoComplete;
		}

		/// <summary>
		/// Returns true if the specified key should be mapped as an action rather than as an input character.
		/// </summary>
		/// <param name="keyData">The keyboard data</param>
		/// <param name="element">The embeddable element making the query</param>
		/// <returns></returns>
		public override bool IsKeyMapped(System.Windows.Forms.Keys keyData, EmbeddableUIElementBase element)
		{
			// Tab and Shift+Tab are always treated as action keys so focus navigation keeps
			// working; other keys defer to the control.
			if ( keyData == System.Windows.Forms.Keys.Tab || 
				keyData == ( System.Windows.Forms.Keys.Shift | System.Windows.Forms.Keys.Tab ) )
				return true;

			return this.control.InternalIsInputKey(keyData);
		}		
	}
}
