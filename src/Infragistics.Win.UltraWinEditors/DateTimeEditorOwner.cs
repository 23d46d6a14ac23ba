/*
 * Adapts an UltraDateTimeEditor control to the owner interface that its embeddable DateTimeEditor
 * queries for data type, value, range, format, mask, appearance and behaviour. Most overrides just
 * read a property of the wrapped control and pass it through. ResolveAppearance sends each editor
 * area to the matching resolve method on the control. DrawAsActive picks active drawing from
 * design mode, drop-down state, focus, hover and edit mode in a fixed priority. OnEnterEditor and
 * OnLeaveEditor move the control's DateTimeEditor in and out of edit mode and dirty the child
 * elements so they are laid out again.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using Infragistics.Shared;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinEditors
{
	public class DateTimeEditorOwner : Infragistics.Win.EditorButtonControlBase.EditorButtonOwnerInfo
	{
		private UltraDateTimeEditor control = null;
		private Infragistics.Win.DateTimeEditor	embeddableEditor = null;

		// -------------------------------------------------------------------------------------
		public DateTimeEditorOwner( UltraDateTimeEditor control ) : base( control )
		{
			// verify that we got a good control
			if ( control == null )
			{
				// A null control is rejected here, because nearly every member dereferences
				// this.control without checking it.
				throw new System.ArgumentException( SR.GetString( "LE_V2_Exception_3" ) );
			}

			this.control = control;
			this.embeddableEditor = control.DateTimeEditor;
		}

		#region PORTED OVERRIDES

		#region GetDataType

		public override	System.Type	GetDataType( object ownerContext )
		{
			return typeof( System.DateTime );
		}

		#endregion GetDataType

		#region GetFormatInfo

		public override void GetFormatInfo( object ownerContext, out string	format, out System.IFormatProvider provider )
		{
			format		= this.control.FormatString;
			provider	= this.control.FormatProvider;
		}

		#endregion GetFormatInfo

		#region GetValue

		public override	object	GetValue(object ownerContext )
		{
			return this.control.Value;
		}

		#endregion GetValue
		
		#region ResolveAppearance

		public override	bool	ResolveAppearance( object					ownerContext,
			ref	Infragistics.Win.AppearanceData	appearance,
			ref Infragistics.Win.AppearancePropFlags requestedProps,
			EmbeddableEditorArea				area,
			bool								hotTracking,
			string								customArea )
		{
			// Any area other than the drop-down list, the button or the text returns false and
			// leaves appearance and requestedProps untouched.
			bool		retVal = false;
		
			if ( area == EmbeddableEditorArea.DropDownListAppearance )
			{
				this.control.ResolveDropDownAppearance( ref appearance, ref requestedProps );
				retVal = true;
			}
			else if ( area == EmbeddableEditorArea.ButtonAppearance )      
			{
				this.control.ResolveButtonAppearance( ref appearance, ref requestedProps );
				retVal = true;
			}
			else if(	area == EmbeddableEditorArea.Text ) 
			{
				this.control.ResolveAppearance( ref appearance, ref requestedProps );
				retVal = true;
			}

			return retVal;
		}

		#endregion ResolveAppearance

		#region ShouldDrawFocus

		public override	bool	ShouldDrawFocus( object ownerContext )
		{
			return false;
		}

		#endregion ShouldDrawFocus

		#region GetMaxValue

		public override	System.Object GetMaxValue( object ownerContext )
		{
			return this.control.MaxDate;
		}

		#endregion GetMaxValue

		#region GetMinValue

		public override	System.Object GetMinValue( object ownerContext )
		{
			return this.control.MinDate;
		}

		#endregion GetMinValue
		
		#region IsMultiLine

		public override	bool IsMultiLine( object ownerContext )
		{
			return false;
		}

		#endregion IsMultiLine

		#region IsReadOnly

		public override	bool IsReadOnly( object ownerContext )
		{
			return this.control.ReadOnly;
		}

		#endregion IsReadOnly
		
		#region GetDropDownListOffset

		public override	System.Drawing.Size	GetDropDownListOffset( object ownerContext )
		{
			// Only the Standard display style gets an offset; every other style places the list
			// with no adjustment.
			if (this.control.DisplayStyle != EmbeddableElementDisplayStyle.Standard)
				return Size.Empty;

			UIElementBorderWidths borderWidths = 
				DrawUtility.CalculateBorderWidths(this.control.BorderStyleResolved, 
				Border3DSide.Top | Border3DSide.Left | Border3DSide.Right | Border3DSide.Bottom | Border3DSide.Middle, 
				this.control.UIElement);

			// The list moves left by the left border width and down by the bottom border width.
			// For example, a resolved border 2 pixels wide on the left and bottom gives (-2, 2).
			return new Size(borderWidths.Left * -1, borderWidths.Bottom);
		}

		#endregion GetDropDownListOffset

		#region GetDisplayStyle

		public override	Infragistics.Win.EmbeddableElementDisplayStyle	GetDisplayStyle( object ownerContext )
		{
			return this.control.DisplayStyle;
		}

		#endregion GetDisplayStyle

		#region GetButtonStyle

		// added 12/15/01 -- needed for Office2k support		
		public override	bool GetButtonStyle( object ownerContext, out UIElementButtonStyle buttonStyle )
		{
			// Returning true tells the editor that the out value comes from this owner and is not
			// a default.
			buttonStyle = this.control.ButtonStyleResolved;
			return true;
		}

		#endregion GetButtonStyle
        
		#region GetBorderStyle

		// added 12/15/01 -- needed for Office2k support		
		public override	bool GetBorderStyle( object ownerContext, out Infragistics.Win.UIElementBorderStyle borderStyle )
		{
			borderStyle = this.control.BorderStyleResolved;
			return true;
		}

		#endregion GetBorderStyle

		#region DrawAsActive

		public override Infragistics.Win.DefaultableBoolean DrawAsActive ( object ownerContext )
		{			
			// The checks run in priority order: design mode and an open drop-down always draw as
			// active, before any focus, hover or form check.
			if ( this.DesignMode )
				return DefaultableBoolean.True;

			if ( this.control.DateTimeEditor.IsDroppedDown )
				return DefaultableBoolean.True;

			// If the editor is in a Virtual ComboBox, then draw it as active when the 
			// mouse is over it so that the button is drawn.
			//
			if ( this.control.AlwaysInEditMode && 
				this.control.DisplayStyle != EmbeddableElementDisplayStyle.Standard )
			{
				// A focused virtual editor stays active even when the mouse is not over it.
				if ( this.control.ContainsFocus )
					return DefaultableBoolean.True;
				
				UltraDateTimeEditorUIElement element = this.control.UIElement;
				if (element != null) 
				{
					// Without a UI element, hover cannot be tested, so the code falls through to
					// the checks below.
					return element.IsMouseOverElement ? DefaultableBoolean.True : DefaultableBoolean.False;
				}
			}

			// This runs before the edit-mode test. As a result, a non-Standard control on an
			// inactive form is drawn inactive even while it is in edit mode.
			if ( this.control.DisplayStyle != EmbeddableElementDisplayStyle.Standard
				&& !Utilities.IsControlOnActiveForm( this.control ) )
				return DefaultableBoolean.False;

			if ( this.control.DateTimeEditor.IsInEditMode )
				return DefaultableBoolean.True;

			// Default leaves the decision to the editor's own logic.
			return DefaultableBoolean.Default;
		}

		#endregion DrawAsActive

		#region GetMaskInfo

		public override	bool GetMaskInfo(object ownerContext, out System.String mask, out Infragistics.Win.UltraWinMaskedEdit.MaskMode dataMode, out Infragistics.Win.UltraWinMaskedEdit.MaskMode displayMode, out Infragistics.Win.UltraWinMaskedEdit.MaskMode clipMode)
		{
			mask			= this.control.MaskInput;
			dataMode		= this.control.MaskDataMode;
			displayMode		= this.control.MaskDisplayMode;
			clipMode		= this.control.MaskClipMode;

			// The mask and all three modes come from the control, and the method always reports
			// them as supplied.
			return true;
		}

		#endregion GetMaskInfo

		#region OnEnterEditor

		public override void OnEnterEditor( Infragistics.Win.EmbeddableEditorBase editor )
		{
			// This guard stops edit mode from being entered a second time when the element's
			// mouse-down handler has already entered it.
			if ( this.control.DateTimeEditor.IsInEditMode == false )
			{
				// The editor element is looked up in the control's element tree. If it has not
				// been created yet, edit mode is skipped, but the children are still dirtied.
				DateTimeEditorUIElement editorElement = this.control.UIElement.GetDescendant(typeof(DateTimeEditorUIElement)) as DateTimeEditorUIElement;

				if ( editorElement != null )
				{
					this.control.DateTimeEditor.EnterEditMode( editorElement );
				}

				// Dirtying forces the children to be positioned again, so the edit-mode state is
				// drawn.
				this.control.UIElement.DirtyChildElements(true);
			}
		}

		#endregion OnEnterEditor

		#region OnLeaveEditor

		public override void OnLeaveEditor( Infragistics.Win.EmbeddableEditorBase editor )
		{
			// If the editor is AlwaysInEditMode, it should not leave edit
			// mode since the editor is actually sitting on top of a cell
			// in an edit row scenario.
			//
			if ( this.control.DateTimeEditor.IsInEditMode && !this.control.AlwaysInEditMode )
			{
				// This runs only when edit mode is not forced on. An AlwaysInEditMode control
				// stays in edit mode after focus leaves.
				this.control.DateTimeEditor.ExitEditMode( true, true );

				this.control.UIElement.DirtyChildElements(true);
			}
		}

		#endregion OnLeaveEditor

		#region IsKeyMapped

		public override	bool IsKeyMapped( System.Windows.Forms.Keys keyData, Infragistics.Win.EmbeddableUIElementBase element )
		{
			// Keys the control treats as input keys are claimed by the editor instead of being
			// handled as navigation.
			return this.control.InternalIsInputKey( keyData );
		}

		#endregion IsKeyMapped

		#region GetImageList

		public override	System.Windows.Forms.ImageList	GetImageList( object ownerContext )
		{
			return this.control.ImageList;
		}

		#endregion GetImageList

		#region GetImageTransparentColor

		public override	System.Drawing.Color	GetImageTransparentColor( object ownerContext )
		{
			return this.control.ImageTransparentColor;
		}

		#endregion GetImageTransparentColor

		#region IsNullable
		public override bool IsNullable(object ownerContext)
		{
			UltraDateTimeEditor control = this.control;
			// If the control is null, the base class's nullability is used.
			if (control == null)
				return base.IsNullable(ownerContext);

			return control.Nullable;
		}
		#endregion //IsNullable
		
		#region GetNullText
		public override bool GetNullText(object ownerContext, out string nullText)
		{
			UltraDateTimeEditor control = this.control;
			// Without a control, the base class supplies the null text and the return value.
			if (control == null)
				return base.GetNullText(ownerContext, out nullText);

			nullText = control.NullText;

			return true;
		}
		#endregion //GetNullText
		
		#region GetPromptChar
		public override bool GetPromptChar(object ownerContext, out char promptChar)
		{
			// The prompt character always comes from the control, and the method always reports it
			// as supplied.
			promptChar = this.control.PromptChar;
			return true;
		}
		#endregion //GetPromptChar
        
		#endregion PORTED OVERRIDES

    }
}
