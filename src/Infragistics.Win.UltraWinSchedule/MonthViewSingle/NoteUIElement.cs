/*
 * Renders one Note in a month view. The note is held as the element's primary context, and the
 * view resolves its appearance. From that appearance come an optional image and the space left
 * over for an embedded editor element that shows the note. Each layout pass rebuilds the children,
 * reusing the previous editor element where one matches. Mouse enter shows a tooltip with the
 * possibly truncated description when the text is cut off or multiline, and mouse leave hides it.
 * The border is raised only while the note is in edit mode.
 */
using System;
using System.Drawing;

using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.Layout;
using Infragistics.Win.UltraWinSchedule;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinSchedule.MonthViewSingle
{
	/// <summary>
	/// UI element that displays a Note.
	/// </summary>
	public class NoteUIElement : UIElement
	{
		public NoteUIElement( UIElement parent ) : base( parent )
		{
		}

		public NoteUIElement( UIElement parent, Note note ) : base( parent )
		{
			// Everything else reads the note from PrimaryContext: the Note and SelectableItem
			// properties, and the context match used when the old editor element is extracted.
			this.PrimaryContext = note;
		}

		public override  ISelectableItem SelectableItem
		{
			get
			{
				return this.Note as ISelectableItem;
			}
		}

		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				UltraMonthViewSingleBase viewSingle = Control as UltraMonthViewSingleBase;
				// The `as` cast makes any control that is not a month view fall back to no border.
				if( viewSingle != null && viewSingle.EditorInfoProvider.IsActivityInEditMode( this.Note ) )
					return UIElementBorderStyle.Raised;

				return UIElementBorderStyle.None;
			}
		}

		protected override bool ClipChildren
		{
			get
			{
				return true;
			}
		}

		protected override void PositionChildElements()
		{
			// The current collection is captured before the field is nulled, so ChildElements
			// creates a fresh collection. The old one still holds the previous editor element for
			// AddChildUIElements to reuse.
			UIElementsCollection oldElements = this.ChildElements;
			if ( childElementsCollection != null )
			{
				childElementsCollection = null;
			}

			AddChildUIElements( oldElements );
		}

		protected override void OnMouseEnter()
		{
			try
			{
				UltraMonthViewSingleBase viewBase = (UltraMonthViewSingleBase)this.Control;
				// While any activity is being edited, no tooltip is shown.
				if( viewBase.EditorInfoProvider.IsInEditMode )
					return;

				bool fullDataVisible = true;
				EmbeddableUIElementBase embeddableElement = this.GetDescendant( typeof( EmbeddableUIElementBase ) ) as EmbeddableUIElementBase;
				if( embeddableElement != null )
					fullDataVisible = embeddableElement.IsDataFullyVisible;

				// Don't show the tooltip if the data is FULLY visible if the description isn't multiline.
				fullDataVisible = this.Note.IsDescriptionMultiline ? false : fullDataVisible;
				// A multiline description forces the tooltip even when the embedded element
				// reports its data fully visible. A single-line description shows a tooltip only
				// when it is clipped.
				if( fullDataVisible )
					return;

				// Now, we won't rely on the control's mouseenter since we can have elements within the control
				// that don't actually relate to it.
				Form parentForm = viewBase.FindForm();

				// The tooltip is also suppressed when the control's form exists but is not the
				// active form, during an activity drag, or when note tooltips are turned off.
				if( viewBase.EditorInfoProvider.IsInEditMode ||
					( parentForm != null && Form.ActiveForm != parentForm ) || 
					viewBase.isDraggingActivity ||
					!viewBase.ShouldDisplayNoteTooltips )
					return;

				String toolTipText = "";
				// A description longer than MAX_TOOLTIPTEXT_LENGTH is cut to exactly that many
				// leading characters, with "..." appended. Shorter text is used as is.
				if( this.Note.Description.Length > Note.MAX_TOOLTIPTEXT_LENGTH )
				{
					//truncate it
					toolTipText = this.Note.Description.Substring(0, Note.MAX_TOOLTIPTEXT_LENGTH) + "...";
				}
				else
				{
					toolTipText = this.Note.Description;
				}
				viewBase.toolTip.ToolTipText = toolTipText;

				// The tooltip rectangle starts at the element's top-left corner in screen
				// coordinates and keeps the element's height. Its width is forced to the minimum
				// activity tooltip width.
				Point screenLocation = viewBase.PointToScreen( new Point( this.Rect.X, this.Rect.Y ));
				Rectangle rect = this.Rect;
				rect.Width = UltraScheduleControlBase.MINIMUM_ACTIVITY_TOOLTIP_WIDTH;
				rect.X = screenLocation.X;
				rect.Y = screenLocation.Y;
				viewBase.toolTip.Show( rect );
			}
			finally
			{
				// Because this runs in finally, the base handler runs on every early return above
				// as well.
				base.OnMouseEnter ();
			}
		}

		protected override void OnMouseLeave()
		{
			UltraMonthViewSingleBase viewBase = (UltraMonthViewSingleBase)this.Control;
			viewBase.toolTip.Hide();
			base.OnMouseLeave ();
		}
		

		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			UltraMonthViewSingleBase viewBase = (UltraMonthViewSingleBase)this.Control;
			// Appearance resolution goes to the view, so painting and the layout in
			// AddChildUIElements use the same rules for this note.
			viewBase.ResolveNoteAppearance( this.Note, ref appearance, ref requestedProps );
		}

		public Note Note
		{
			get
			{
				return this.PrimaryContext as Note;
			}
		}

		private void AddChildUIElements( UIElementsCollection oldElements )
		{
			UltraMonthViewSingleBase viewBase = (UltraMonthViewSingleBase)this.Control;

			AppearanceData appData = new AppearanceData();
			AppearancePropFlags flags = 0;

			// AllRender asks for every render property, so image, image alignment and font data
			// are all resolved in one call.
			flags = AppearancePropFlags.AllRender;

			// Resolve the resolved appearances
			viewBase.ResolveNoteAppearance( this.Note, ref appData, ref flags );

			ImageUIElement imageUIElement = null;
			if( appData.HasPropertyBeenSet( AppearancePropFlags.Image ) )
			{
				Image img = (Image)appData.Image;
				if( img != null )
					imageUIElement = new ImageUIElement( this, img );

				this.ChildElements.Add( imageUIElement );
			
				// align the image accordingly
				viewBase.AlignImageUIElement( (ImageUIElement)imageUIElement,
					viewBase.ConvertHAlignVAlignToContentAlignment( appData.ImageHAlign, appData.ImageVAlign ) );
			}

			Font font = this.Control.Font;
			Font newFont = null;
			if( appData.HasFontData )
			{
				newFont = appData.CreateFont( font );
				if( newFont != null )
					font = newFont;
			}

			// Create the embedded note description editor that the view will draw.
			Note note = this.Note;
			EmbeddableEditorBase editor = viewBase.EditorInfoProvider.GetEditor( note );
			// This looks for an element of the editor's element type whose context is this note.
			// If none is found, the null passed below makes GetEmbeddableElement create a new one.
			EmbeddableUIElementBase descriptionElement = UIElement.ExtractExistingElement( oldElements, editor.GetEmbeddableElementType(), true, note ) as EmbeddableUIElementBase;

			bool includeEditElements = viewBase.ShouldIncludeEditElements( note ); 

			descriptionElement = editor.GetEmbeddableElement( this, viewBase.EmbeddableEditorOwner, note, includeEditElements, false, false, false, descriptionElement );

			Rectangle rectInsideBorders = this.RectInsideBorders;
			if( imageUIElement == null )
			{
				descriptionElement.Rect = this.RectInsideBorders;
			}
			else
			{
				// Account for the image when calculating the space that the 
				// description has to work in.
				int xPos = rectInsideBorders.Left;
				int yPos = rectInsideBorders.Top;
				int width = rectInsideBorders.Width;
				int height = rectInsideBorders.Height;
				// Example: the inside rect is at x 10, width 100, with a 16-pixel image. Left
				// alignment gives the description x 26, width 84. Right alignment keeps x 10 and
				// gives width 84. Any other alignment leaves the full rect.
				if( appData.ImageHAlign == HAlign.Left )
				{
					xPos += imageUIElement.Rect.Width;
					width -= imageUIElement.Rect.Width;
				}
				else if( appData.ImageHAlign == HAlign.Right )
				{
					width -= imageUIElement.Rect.Width;
				}

				descriptionElement.Rect = new Rectangle( xPos, yPos, width, height );
			}

			// if the editor is not OOL, we should make sure the edit area is large enough
			if( viewBase.IsDefaultEditorInUse( note ) && viewBase.EditorInfoProvider.IsActivityInEditMode( note ) )
			{
				Rectangle rect = descriptionElement.Rect;
				int width2 = System.Math.Max( rect.Width, Note.EDIT_MODE_RECT_WIDTH );
				int height2 = System.Math.Max( rect.Height, Note.EDIT_MODE_RECT_HEIGHT );
				descriptionElement.Rect = new Rectangle( rect.Left, rect.Top, width2, height2 );

				// Set the AcceptsReturn property to true on the editor
				EditorWithText text = descriptionElement.Editor as EditorWithText;
				if ( text != null )
					text.AcceptsReturn = true;
			}

			this.ChildElements.Add( descriptionElement );

			// newFont was created here from the appearance font data, so it is disposed before
			// returning.
			if( newFont != null )
				newFont.Dispose();
		}
	}
}
