using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing.Design;

using Infragistics.Win;
using Infragistics.Win.UltraWinMaskedEdit;
using Infragistics.Shared;


namespace Infragistics.Win.UltraWinEditors
{
	/// <summary>
	/// A control that provides a base for numeric and date/time controls.
	/// </summary>
	public abstract class UltraWinEditorMaskedControlBase : EditorButtonControlBase, ISupportInitialize
	{
		/// <summary>
		/// Shared by the field initializer, ResetAutoSize and ShouldSerializeAutoSize so all three
		/// agree on the default.
		/// </summary>
		private static readonly bool defaultAutoSize = true;
		private bool readOnly	= false;
		private bool isInitializing	= false;
		private bool autoSize = defaultAutoSize;

		/// <summary>
		/// A method that must be overridden by concrete subclasses to provide the embeddable 
		/// editor instance used by the control.
		/// </summary>
		/// <returns>EmbeddableMaskedEditorBase</returns>
		protected internal abstract EditorWithMask GetEditor();

		/// <summary>
		/// A method that must be overridden by concrete subclasses to get the <see cref="UltraWinMaskedEdit.MaskMode"/>
		/// that will be used when determine the appropriate textual characters for the data value.
		/// </summary>
		/// <returns>MaskMode</returns>
		protected internal abstract MaskMode GetMaskDisplayMode();

		/// <summary>
		/// A method that must be overridden by concrete subclasses to get the nullable setting.
		/// </summary>
		/// <returns>bool</returns>
		protected internal abstract bool GetNullable();

		/// <summary>
		/// A method that must be overridden by concrete subclasses to get the value for when the data value is null.
		/// </summary>
		/// <returns>string</returns>
		protected internal abstract string GetNullText();

		/// <summary>
		/// A method that must be overridden by concrete subclasses to get the value of the data.
		/// </summary>
		/// <returns>object</returns>
		protected internal abstract object GetValue();

		/// <summary>
		/// A method that must be overridden by concrete subclasses to set the value of the data.
		/// </summary>
		/// <param name="newVal"></param>
		protected internal abstract void SetValue( object newVal );

		/// <summary>
		/// Returns the UI element associated with this base control class
		/// </summary>
		/// <returns>UIElement</returns>
		protected internal abstract UIElement GetUIElement();

		/// <summary>
		/// Causes the control to recalcualte/resize itself based on the AutoSize property. Used after initialization.
		/// </summary>
		protected internal abstract void AutoSizeControl();

		/// <summary>
		/// Returns the owner context to use to get things like the input mask and data type.
		/// </summary>
		protected internal abstract EmbeddableEditorOwnerBase GetOwner();

		/// <summary>
		/// This is the property that should be used when you wish to interact with the 
		/// editor element's selected text.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable(false)]
		public string SelectedText
		{
			get
			{
				return this.GetEditor().SelectedText;
			}
			set
			{
				// A change notification is raised only when the text actually differs.
				if ( value != this.GetEditor().SelectedText )
				{
					this.GetEditor().SelectedText = value;
					this.NotifyPropChange( PropertyID.SelectedText );
				}
			}
		}

		/// <summary>
		/// This is the property that should be used when you wish to interact with the 
		/// editor element's zero-based character selection starting index.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable(false)]
		public int SelectionStart
		{
			get
			{
				return this.GetEditor().SelectionStart;
			}
			set
			{
				// Negative positions are silently ignored rather than passed to the editor.
				if ( value != this.GetEditor().SelectionStart  && value >= 0 )
				{
					this.GetEditor().SelectionStart = value;
					this.NotifyPropChange( PropertyID.SelectionStart );
				}
			}
		}

		/// <summary>
		/// This is the property that should be used when you wish to interact with the 
		/// editor element's number of characters selected.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable(false)]
		public int SelectionLength
		{
			get	
			{
				return this.GetEditor().SelectionLength;
			}
			set
			{

				// Negative lengths are silently ignored, as for SelectionStart.
				if ( value != this.GetEditor().SelectionLength && value >= 0 )
				{
					this.GetEditor().SelectionLength = value;
					this.NotifyPropChange( PropertyID.SelectionLength );
				}
			}
		}

		/// <summary>
		/// Returns the string representation of the editor element's data value.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable(false)]
		[EditorBrowsable( EditorBrowsableState.Never )]
		public override string Text
		{
			get
			{
				// In edit mode the text includes both literals and prompts; otherwise it is
				// formatted from the data value through the owner.
				if( this.GetEditor().IsInEditMode )
					return this.GetEditor().GetText( MaskMode.IncludeBoth );
				else
				{
					object value = this.GetValue();

					return this.GetEditor().DataValueToText(value, this.GetOwner(), this );
				}
			}
			set
			{
				// Outside edit mode the string goes to SetValue, and TextChanged is raised here
				// directly because no editor text changes.
				if( this.GetEditor().IsInEditMode )
					this.GetEditor().SetText( value );
				else
				{
					this.SetValue( value );
					base.OnTextChanged( new EventArgs() );
				}
			}
		}
		/// <summary>
		/// Indicates whether the contents of the editor can be changed.
		/// </summary>
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LD_UltraTextEditor_P_ReadOnly")]
		public bool ReadOnly 
		{
			get
			{
				return this.readOnly;
			}
			set
			{
				if ( value != this.readOnly )
				{
					this.readOnly = value;
					this.NotifyPropChange( PropertyID.ReadOnly );
				}
			}
		}

		/// <summary>
		/// Resets the ReadOnly value to false
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetReadOnly()
		{
			this.ReadOnly = false;
			// The reset setter already notifies; the UI children are also re-laid out so the
			// read-only look refreshes.
			UIElement uiElement = this.GetUIElement();
			if( uiElement != null )
				uiElement.DirtyChildElements();
		}

		/// <summary>
		/// A boolean value indicating whether the control should automatically size itself to fit its contents
		/// </summary>
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LD_UltraNumericEditorBase_P_AutoSize")]
		public bool AutoSize
		{
			get
			{
				return this.autoSize;
			}
			set 
			{
				if ( value != this.autoSize)
				{
					this.autoSize = value;	
					// The control resizes before the notification, so listeners see the new size.
					this.AutoSizeControl();			
					this.NotifyPropChange( PropertyID.AutoSize );
				}
			}
		}
			
		/// <summary>
		/// Resets the AutoSize value to its default
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetAutoSize()
		{
			// Unlike the setter, this writes the field directly, so AutoSizeControl is not called
			// and no change is notified; only the children are dirtied.
			this.autoSize = UltraWinEditorMaskedControlBase.defaultAutoSize;

			Infragistics.Win.UIElement uiElement = this.GetUIElement();
			if( uiElement != null)
				uiElement.DirtyChildElements();
		}
	
		/// <summary>
		/// Return true if the property should be persisted.
		/// </summary>
		/// <returns>True if the property value has changed from its default</returns>
		protected bool ShouldSerializeAutoSize()
		{
			return this.autoSize != UltraWinEditorMaskedControlBase.defaultAutoSize;
		}

		/// <summary>
		/// Selects the entire contents.
		/// </summary>
		public void SelectAll()
		{
			// Focusing the control is expected to enter edit mode; if it does not, nothing is
			// selected.
			if ( ! this.GetEditor().IsInEditMode )
				this.Focus();

			if ( ! this.GetEditor().IsInEditMode )
				return;

			// In edit mode Text includes literals and prompts, so the selection covers the full
			// masked string. An empty string leaves the selection unchanged.
			string val = this.Text;
			if ( val.Length == 0 )
				return;

			this.SelectionStart = 0;
			this.SelectionLength = val.Length;
		}

		/// <summary>
		/// Indicates the state of the current string in the editor's XOR mask
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable(false)]
		public MaskedEditState CurrentState
		{
			get
			{
				return this.GetEditor().CurrentState;
			}
		}

		/// <summary>
		/// Returns the current <see cref="UltraWinMaskedEdit.KeyActionMapping"/> collection for the control, 
		/// which can be used to determine what action is mapped to a certain keystroke and to change those mappings.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable(false)]
		public KeyActionMappings KeyActionMappings
		{
			get
			{
				return this.GetEditor().KeyActionMappings;
			}
		}

		/// <summary>
		/// Performs a specific text editing action on the editor element such as copy to clipboard or delete character.
		/// </summary>
		/// <param name="actionCode">Specifies a code indicating the type of action to perform.</param>
		/// <param name="shift">Indicates whether the shift key was pressed (applicable only to certain actions like cut or copy to the clipboard).</param>
		/// <param name="control">Indicates whether the control key was pressed (applicable only to certain actions like scrolling the caret).</param>
		/// <returns>True if the action was performed successfully</returns>
		public virtual bool PerformAction( MaskedEditAction actionCode, bool shift, bool control )
		{
			return this.GetEditor().PerformAction( actionCode, shift, control );
		}

		/// <summary>
		/// Copies the selected text when within edit mode.
		/// </summary>
		public void Copy()
		{
			if (this.GetEditor().IsInEditMode)
				this.GetEditor().Copy();
		}

		/// <summary>
		/// Cuts the selected text.
		/// </summary>
		public void Cut()
		{
			if (this.GetEditor().IsInEditMode)
				this.GetEditor().Cut();
		}

		/// <summary>
		/// Pastes the clipboard at the current caret location.
		/// </summary>
		public void Paste()
		{
			if (this.GetEditor().IsInEditMode)
				this.GetEditor().Paste();
		}

		void ISupportInitialize.BeginInit()
		{
			// The flag is set before the virtual hook so overrides can already see IsInitializing.
			this.isInitializing = true;
			this.OnBeginInit();
		}

		void ISupportInitialize.EndInit()
		{
			// The flag is cleared before OnEndInit, so work done in the hook, such as auto sizing,
			// is not treated as initialization.
			this.isInitializing = false;
			this.OnEndInit();
		}

		/// <summary>
		/// This method is called when a call is made to ISupportInitialize.BeginInit during control initialization.
		/// </summary>
		protected virtual void OnBeginInit(){}

		/// <summary>
		/// This method is called when a call is made to ISupportInitialize.EndInit during control initialization.
		/// </summary>
		protected virtual void OnEndInit(){}

		internal bool IsInitializing
		{
			get
			{
				return this.isInitializing;
			}
		}

		/// <summary>
		/// Raises the <see cref="Control.SizeChanged"/> event.
		/// </summary>
		/// <param name="e">Arguments for the event.</param>
		protected override void OnSizeChanged (EventArgs e)
		{
			// Every size change with AutoSize on calls back into AutoSizeControl, which may itself
			// resize the control again.
			base.OnSizeChanged( e );
			if ( this.AutoSize )
				this.AutoSizeControl();
		}

		/// <summary>
		/// Returns the button/editor object.
		/// </summary>
		protected override EmbeddableEditorButtonBase InternalEditor
		{
			get
			{
				return this.GetEditor();
			}
		}

		/// <summary>
		/// Returns the object's 'owner'.
		/// </summary>
		protected override EmbeddableEditorOwnerBase EditorOwner
		{
			get
			{
				return this.GetOwner();
			}
		}
	}
}
