/*
 * Fills the subject area of a single-day appointment row. It takes the appointment from its
 * SingleDayAppointmentUIElement parent and builds the children: an optional appearance image, an
 * embedded editor element for the appointment in the remaining space, and an optional reminder
 * indicator. The editor element is reused across layout passes. Mouse enter shows a tooltip for
 * timed appointments whose text is cut off, anchored to the parent row, and mouse leave hides it.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.Layout;
using Infragistics.Win.UltraWinSchedule;

namespace Infragistics.Win.UltraWinSchedule.MonthViewSingle
{
	/// <summary>
	/// UI element that displays the subject of a single-day Appointment
	/// </summary>
	public class SingleDayAppointmentSubjectUIElement : UIElement
	{
		// Initialize an added element.
		public SingleDayAppointmentSubjectUIElement(UIElement parent) : base( parent )
		{
		}

		/// <summary>
		/// The empty override means this element paints no background of its own.
		/// </summary>
		protected override void DrawBackColor( ref UIElementDrawParams drawParams )
		{
		}

		public override UIElementBorderStyle BorderStyle
		{
			get
			{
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
			// The old collection is kept and the field is nulled, so the previous editor element
			// can be extracted and reused rather than recreated.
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
				// No tooltip is shown while any mouse button is held, for example during a click
				// or drag.
				if( Control.MouseButtons != MouseButtons.None )
					return;

				UltraMonthViewSingleBase viewBase = (UltraMonthViewSingleBase)this.Control;
				if( viewBase.IsInEditMode )
					return;

				EmbeddableUIElementBase embeddableElement = this.GetDescendant( typeof( EmbeddableUIElementBase ) ) as EmbeddableUIElementBase;
				if( embeddableElement != null && embeddableElement.IsDataFullyVisible )
					return;

				// The parent must be a SingleDayAppointmentUIElement, or this cast throws. All-day
				// events never get a tooltip from here.
				SingleDayAppointmentUIElement app = (SingleDayAppointmentUIElement)Parent;
				if( app.Appointment.AllDayEvent )
					return;

				// Now, we won't rely on the control's mouseenter since we can have elements within the control
				// that don't actually relate to it.
				Form parentForm = viewBase.FindForm();

				if( ( parentForm != null && Form.ActiveForm != parentForm ) || 
					viewBase.isDraggingActivity ||
					!viewBase.ShouldDisplayAppointmentTooltips )
					return;

				viewBase.toolTip.ToolTipText = UltraScheduleControlBase.GetAppointmentToolTipText( app.Appointment );

				// The tooltip is anchored at the parent row's top-left corner in screen
				// coordinates, with the row's height and the minimum activity tooltip width.
				Point screenLocation = viewBase.PointToScreen( new Point( Parent.Rect.X, Parent.Rect.Y ));
				Rectangle rect = Parent.Rect;
				rect.Width = UltraScheduleControlBase.MINIMUM_ACTIVITY_TOOLTIP_WIDTH;
				rect.X = screenLocation.X;
				rect.Y = screenLocation.Y;
				viewBase.toolTip.Show( rect );
			}
			finally
			{
				base.OnMouseEnter ();
			}
		}

		protected override void OnMouseLeave()
		{
			UltraMonthViewSingleBase viewBase = (UltraMonthViewSingleBase)this.Control;
			viewBase.toolTip.Hide();
			base.OnMouseLeave ();
		}


		private void AddChildUIElements( UIElementsCollection oldElements)
		{
			UltraMonthViewSingleBase viewBase = (UltraMonthViewSingleBase)this.Control;
			SingleDayAppointmentUIElement singleDayAppUIElement = (SingleDayAppointmentUIElement)Parent;
			String subject = "";
			if( singleDayAppUIElement.Appointment.Location.Length > 0 )
				subject = " (" + UltraScheduleControlBase.GetFirstLineOfString( singleDayAppUIElement.Appointment.Location ) + ")";
			
			String text = UltraScheduleControlBase.GetFirstLineOfString( singleDayAppUIElement.Appointment.Subject ) + subject;

			// Get the activity image, if any
			AppearanceData appData = new AppearanceData();
			AppearancePropFlags flags = 0;
			
			flags = AppearancePropFlags.AllRender;

			// AllRender resolves image, alignment and font data for the appointment in one call.
			viewBase.ResolveAppointmentAppearance( singleDayAppUIElement.Appointment, ref appData, ref flags );
			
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

			Font font = viewBase.Font;
			Font newFont = null;
			if( appData.HasFontData )
			{
				newFont = appData.CreateFont( font );
				if( newFont != null )
					font = newFont;
			}


			// Create the embedded appointment description editor that the view will draw.
			Appointment appointment = singleDayAppUIElement.Appointment;
			EmbeddableEditorBase editor = viewBase.EditorInfoProvider.GetEditor( appointment );
			// Any earlier editor element of the editor's element type is pulled out of the old
			// children. GetEmbeddableElement then updates it, or creates one when null is passed.
			EmbeddableUIElementBase descriptionElement = (EmbeddableUIElementBase)UIElement.ExtractExistingElement( oldElements, editor.GetEmbeddableElementType(), true );

			bool includeEditElements = viewBase.ShouldIncludeEditElements( appointment );

			descriptionElement = editor.GetEmbeddableElement( this, viewBase.EmbeddableEditorOwner, appointment, includeEditElements, false, false, false, descriptionElement );

			Rectangle rectInsideBorders = this.RectInsideBorders;
			if( imageUIElement == null )
			{
				descriptionElement.Rect = rectInsideBorders;
			}
			else
			{
				// Account for the image when calculating the space that the 
				// description has to work in.
				int xPos = rectInsideBorders.Left;
				int yPos = rectInsideBorders.Top;
				int width = rectInsideBorders.Width;
				int height = rectInsideBorders.Height;
				// The alignment arithmetic matches the note element. A left image shifts the
				// description right and narrows it, a right image only narrows it, and other
				// alignments leave it unchanged.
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

			// Account for appointment bottom and top margins by adding 1 pixel to each.
			descriptionElement.Rect = new Rectangle( descriptionElement.Rect.Left, descriptionElement.Rect.Top+1, 
				descriptionElement.Rect.Width, descriptionElement.Rect.Height-2 );
			// First, 1 pixel is trimmed from the top and bottom; for example, top 20 and height 18
			// become top 21 and height 16. The editor element's children are then dirtied and
			// re-verified so they fit the new rectangle.
			descriptionElement.DirtyChildElements( true );
			descriptionElement.VerifyChildElements( true );

			this.ChildElements.Add( descriptionElement );

			// The reminder indicator takes the description's left edge and is centered vertically.
			// Example: an inside top of 0, height 20 and indicator height 16 give a top of 10 - 8
			// = 2. The description is then shifted right and narrowed by the indicator's width.
			if( viewBase.ShowReminder( singleDayAppUIElement.Appointment ) )
			{
				Size imageSize = viewBase.GetAppointmentReminderSize( singleDayAppUIElement.Appointment );

				AppointmentReminderUIElement appRem = new AppointmentReminderUIElement( this, singleDayAppUIElement.Appointment );

				int imageLeft = descriptionElement.Rect.Left;
				int imageTop = RectInsideBorders.Top + (RectInsideBorders.Height / 2) - ( imageSize.Height / 2 );
				appRem.Rect = new Rectangle( imageLeft, imageTop, imageSize.Width, imageSize.Height );

				this.ChildElements.Add( appRem );
				descriptionElement.Rect = new Rectangle( descriptionElement.Rect.Left + imageSize.Width, descriptionElement.Rect.Top, descriptionElement.Rect.Width - imageSize.Width, descriptionElement.Rect.Height );
			}

			// Only the font created from appearance data is disposed, never the control's own
			// font.
			if( newFont != null )
				newFont.Dispose();
		}
	}

}
