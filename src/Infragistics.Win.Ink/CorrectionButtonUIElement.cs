using Microsoft.Win32;
using System;
using System.Collections;
using System.Windows.Forms;
using System.Drawing;

using Infragistics.Shared;
using Infragistics.Win;

namespace Infragistics.Win.Ink
{
	/// <summary>
	/// Represents a special UIElement displayed near a segment of text that indicates where the text exists
	/// in the ink space so that the user can edit and select alternates for it.
	/// </summary>
	public class CorrectionButtonUIElement : ImageAndTextButtonUIElement
	{
		/// <summary>
		/// MergeOrder values tag each menu item with its action; OnMenuItemClick switches on them,
		/// so they must stay distinct.
		/// </summary>
		internal const int MENUITEM_ALTERNATE = 1;
		internal const int MENUITEM_REWRITE_RESPEAK = 2;
		internal const int MENUITEM_DELETE = 3;
		/// <summary>
		/// The recognizer is asked for at most five alternates; the menu can still show fewer after
		/// duplicates are removed.
		/// </summary>
		internal const int NUMBER_OF_ALTERNATES_TO_DISPLAY = 5;

		AccessibleObject accessibleObject = null;

		#region Constructor
		
		/// <summary>
		/// CorrectionButtonUIElement constructor.
		/// </summary>
		/// <param name="parentElement">Parent element.</param>
		/// <param name="image">Image for the button.</param>
		/// <param name="buttonType">ButtonType being created.</param>
		/// <param name="segment">Segment object this button is associated with.</param>
		internal CorrectionButtonUIElement(UIElement parentElement, System.Drawing.Image image, UIElementButtonType buttonType, Segment segment)
			: base(parentElement, buttonType)
		{
			// Image-only button: text is cleared and text placement turned off so the image uses
			// the whole button.
			this.Text = string.Empty;
			this.Image = image;
			this.ScaleImage = Infragistics.Win.ScaleImage.Always;
			this.UseTextPlacement = false;

			// The segment is the PrimaryContext and is read back through the Segment property.
			this.PrimaryContext = segment;

			// The owning panel supplies tooltips for this button.
			this.ToolTipItem = this.UltraPenInputPanel;
		}
		#endregion //Constructor
		
		#region ButtonClick

		/// <summary>
		/// Called by AppStyling whenever the button has been clicked.
		/// </summary>
		/// <returns></returns>
		protected override bool ButtonClick()
		{
			// Make sure the segment is selected. Then if the Ctrl or Shift key is down, the action will happen
			// to the selected text (since all the buttons in the app styling are non-preformed, the selection 
			// that was in place when the buttons were created may not be valid anymore since the focus has moved).
			this.Segment.Select( );

			// Create the menu
			System.Windows.Forms.MenuItem item;
			// Entries are added in this order: toggled-case text, recognizer top string,
			// alternates, ink preview, Delete, Rewrite.
			ContextMenu contextMenu = new Infragistics.Win.IGControls.IGContextMenu();
			// Tracks texts already added so the same string never appears twice; the comparison is
			// case-sensitive.
			Hashtable alternatesAdded = new Hashtable( 6 );

			// Top Text, with the case of its first letter toggled
			string topText;

			// The first letter's case is toggled: "hello" gives "Hello" and "Hello" gives "hello".
			// Text with no first character would make Substring throw.
			if ( this.Segment.Text.Substring( 0, 1 ).ToUpper() != this.Segment.Text.Substring( 0, 1 ) )
				topText = this.Segment.Text.Substring( 0, 1 ).ToUpper() + this.Segment.Text.Substring( 1 );
			else
				topText = this.Segment.Text.Substring( 0, 1 ).ToLower() + this.Segment.Text.Substring( 1 );

			item = new System.Windows.Forms.MenuItem( this.CleanText( topText ) );
			item.MergeOrder	= MENUITEM_ALTERNATE;
			item.Click		+= new System.EventHandler( this.OnMenuItemClick );
			contextMenu.MenuItems.Add( item );
			// Recorded so a later identical alternate is skipped.
			alternatesAdded.Add( topText, null );

			// Original Recognition Text
			if ( this.Segment.Ink                                        != null &&
				 this.Segment.Ink.CustomStrokes[ "Main" ]               != null &&
				 this.Segment.Ink.CustomStrokes[ "Main" ].RecognitionResult != null )
			{
				string recognizedText = this.Segment.Ink.CustomStrokes[ "Main" ].RecognitionResult.TopString;

				// The recognizer's top string is shown only when it differs, ignoring case, from
				// the current text and has not been added yet.
				if ( string.Compare( recognizedText, this.Segment.Text, true ) != 0 &&
					 ! alternatesAdded.ContainsKey( recognizedText ) )
				{
					item = new System.Windows.Forms.MenuItem( this.CleanText( recognizedText ) );
					item.MergeOrder	= MENUITEM_ALTERNATE;
					item.Click		+= new System.EventHandler( this.OnMenuItemClick );
					contextMenu.MenuItems.Add( item );
					alternatesAdded.Add( recognizedText, null );
				}

				#region Alternates

				//
				// Add all our alternates
				//
				Microsoft.Ink.Strokes		strokes			= this.Segment.Ink.CustomStrokes[ "Main" ];
				// Alternates are requested for the full length of the top string, starting at
				// index 0.
				Microsoft.Ink.RecognitionAlternates	alternates		= strokes.RecognitionResult.GetAlternatesFromSelection( 0, strokes.RecognitionResult.TopString.Length, NUMBER_OF_ALTERNATES_TO_DISPLAY );

				if ( alternates != null && alternates.Count > 0 )
				{
					Microsoft.Ink.RecognitionAlternates.RecognitionAlternatesEnumerator alternatesEnumerator = alternates.GetEnumerator();

					while ( alternatesEnumerator.MoveNext() )
					{
						Microsoft.Ink.RecognitionAlternate altNext = alternatesEnumerator.Current;

						// Might as well make sure not to show those that are the same as what's being shown and
						// that there are to dups shown
						if ( string.Compare( altNext.ToString(), this.Segment.Text, true ) != 0 &&
							! alternatesAdded.ContainsKey( altNext.ToString() ) )
						{
							item = new System.Windows.Forms.MenuItem( this.CleanText( altNext.ToString() ) );
							item.MergeOrder	= MENUITEM_ALTERNATE;
							item.Click		+= new System.EventHandler( this.OnMenuItemClick );
							contextMenu.MenuItems.Add( item );
							alternatesAdded.Add( altNext.ToString(), null );
						}
					}
				}

				#endregion // Alternates
			}

			//
			// Optionally add the ink preview
			if ( this.UltraPenInputPanel.InkCollector									!= null &&
				 this.UltraPenInputPanel.InkCollector.Renderer		!= null &&
				 this.Segment.Ink													!= null &&
				 this.Segment.Ink.CustomStrokes[ "Main" ]							!= null &&
				 this.Segment.Ink.CustomStrokes[ "Main" ].Count > 0 )
			{
				// The "-" caption makes a separator slot; owner drawing turns it into an ink
				// preview of the segment's strokes.
				System.Windows.Forms.MenuItem separator = new System.Windows.Forms.MenuItem( "-" );
				separator.OwnerDraw		= true;
				separator.MeasureItem	+= new System.Windows.Forms.MeasureItemEventHandler( this.OnMeasureInkMenuItem );
				separator.DrawItem		+= new System.Windows.Forms.DrawItemEventHandler( this.OnDrawInkMenuItem );

				contextMenu.MenuItems.Add( separator );
			}

			// "Delete"
			item = new System.Windows.Forms.MenuItem( Shared.SR.GetString("CorrectionMenu_Delete") );
			// Delete and Rewrite are always present, whether or not any ink exists.
			item.MergeOrder	= MENUITEM_DELETE;
			item.Click		+= new System.EventHandler( this.OnMenuItemClick );
			contextMenu.MenuItems.Add( item );

			// Re-speak
			item = new System.Windows.Forms.MenuItem( Shared.SR.GetString("CorrectionMenu_Rewrite") );
			item.MergeOrder	= MENUITEM_REWRITE_RESPEAK;
			item.Click		+= new System.EventHandler( this.OnMenuItemClick );
			contextMenu.MenuItems.Add( item );

			// The table is only needed while the menu is built.
			alternatesAdded.Clear();

			// Display the menu
			contextMenu.Show( this.UltraPenInputPanel, new System.Drawing.Point( this.Rect.Right, this.Rect.Bottom ) );

			// Always return true in this method.
			return true;
		}
		
		#endregion // ButtonClick

		#region ButtonStyle

		/// <summary>
		/// Indicates this element as an editing button - from AppStyling.
		/// </summary>
		public override Infragistics.Win.UIElementButtonStyle ButtonStyle
		{
			get
			{
				// Drawn with the editing-button style.
				return UIElementButtonStyle.AggButtonEditing;
			}
		}

		#endregion // ButtonStyle

		#region InitAppearance
		
		/// <summary>
		/// Initializes the appearance object for this UIElement.
		/// </summary>
		/// <param name="appearance">Appearance representing attributes to be drawn.</param>
		/// <param name="requestedProps">Flags indicating which appearance properties are required.</param>
		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			if ( ( (requestedProps & AppearancePropFlags.ImageHAlign) != 0 ) &&
				! appearance.HasPropertyBeenSet( AppearancePropFlags.ImageHAlign ))
			{
				// The image is centred unless the appearance already sets an alignment.
				appearance.ImageHAlign = HAlign.Center;
				requestedProps = requestedProps & ~AppearancePropFlags.ImageHAlign;
			}

			if ( ( (requestedProps & AppearancePropFlags.ImageVAlign) != 0 ) &&
				! appearance.HasPropertyBeenSet( AppearancePropFlags.ImageVAlign ))
			{
				appearance.ImageVAlign = VAlign.Middle;
				requestedProps = requestedProps & ~AppearancePropFlags.ImageVAlign;
			}

			// Always draw the themed element transparent
			appearance.ThemedElementAlpha = Alpha.Transparent;

			// Don't draw any background behind the image/text.
			if ( ! appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
				requestedProps = requestedProps & ~AppearancePropFlags.BackColor;

			// Let the base do its stuff.
			base.InitAppearance (ref appearance, ref requestedProps);
		}
		
		#endregion //InitAppearance

		#region IsAccessibleElement

		/// <summary>
		/// Returns true. 
		/// </summary>
		public override bool IsAccessibleElement
		{
			// Every correction button is exposed to accessibility clients.
			get { return true; }
		}
		#endregion // IsAccessibleElement

		#region AccessibilityInstance

		/// <summary>
		/// Gets the accessibility object for the element.
		/// </summary>
		public override AccessibleObject AccessibilityInstance
		{
			get
			{
				// The panel creates the accessible object once; later calls return the cached
				// instance.
				if (null == this.accessibleObject)
					this.accessibleObject = this.UltraPenInputPanel.CreateAccessibilityInstance(this);
				return this.accessibleObject;
			}
		}
		#endregion //AccessibilityInstance

		#region Initialize
		
		/// <summary>
		/// Rebinds the button to another segment without recreating it.
		/// </summary>
		internal void Initialize( Segment segment )
		{
			this.PrimaryContext = segment;
		}
		#endregion //Initialize

		#region CleanText
		
		// Context menus will not display the text if it's a '-' so we want to move it over one space so the 
		// next item will be considered the accelerator
		private string CleanText( string text )
		{
			// Only an exact "-" is padded; OnMenuItemClick strips "- " back to "-" before using
			// it.
			if ( string.Compare( text, "-", true ) == 0 )
				return "- ";
			else
				return text;
		}
		#endregion //CleanText

		#region Segment
		
		/// <summary>
		/// Returns the Segment object that created this UIElement.
		/// </summary>
		internal Segment Segment
		{
			// Null if PrimaryContext is not a Segment; ButtonClick dereferences it directly.
			get { return this.PrimaryContext as Segment; }
		}
		#endregion //Segment

		#region TextEditor
		
		/// <summary>
		/// Returns the TextEditor object.
		/// </summary>
		internal TextEditor TextEditor
		{
			get { return this.UltraPenInputPanel.TextEditor; }
		}
		#endregion //TextEditor

		#region UltraPenInputPanel
		
		/// <summary>
		/// Returns the UltraPenInputPanelBase object that created this element.
		/// </summary>
		internal UltraPenInputPanelBase UltraPenInputPanel
		{
			get { return this.Control as UltraPenInputPanelBase; }
		}
		#endregion //UltraPenInputPanel

		#region OnMeasureInkMenuItem
		
		private void OnMeasureInkMenuItem( object sender, System.Windows.Forms.MeasureItemEventArgs e )
		{
			// The preview row is one character tall plus 4 pixels, for example 20 + 4 = 24.
			e.ItemHeight = this.TextEditor.CharacterSize.Height + 4;
		}
		#endregion //OnMeasureInkMenuItem

		#region OnDrawInkMenuItem
		
		private void OnDrawInkMenuItem( object sender, System.Windows.Forms.DrawItemEventArgs e )
		{
			// The background and lines are painted first so the strokes render on top.
			e.Graphics.FillRectangle( System.Drawing.SystemBrushes.Menu, e.Bounds );
			e.Graphics.DrawLine( System.Drawing.SystemPens.ControlDark, new Point( e.Bounds.Left, e.Bounds.Top ), new Point( e.Bounds.Right, e.Bounds.Top ) );
			e.Graphics.DrawLine( System.Drawing.SystemPens.ControlDark, new Point( e.Bounds.Left, e.Bounds.Bottom - 1 ), new Point( e.Bounds.Right, e.Bounds.Bottom - 1 ) );

			Rectangle inkBox = this.UltraPenInputPanel.InkSpaceRectToPixelRect( this.Segment.Ink.CustomStrokes[ "Main" ].GetBoundingBox() );

			// Scales fit the ink into the row with margins of 20 pixels across and 6 down; an
			// inkBox of zero width or height divides by zero and gives an infinite scale.
			float xScale = ( e.Bounds.Width - 20 )  / (float)inkBox.Width;
			float yScale = ( e.Bounds.Height - 6 ) / (float)inkBox.Height;

			Microsoft.Ink.Renderer renderer = new Microsoft.Ink.Renderer();

			// Determine where to start drawing
			Point startPoint = new System.Drawing.Point( e.Bounds.X + 5, e.Bounds.Y + 3 );
			// The start point is 5 pixels right and 3 pixels down from the row's corner, converted
			// to ink space.
			renderer.PixelToInkSpace( e.Graphics, ref startPoint );

			// Negating the box origin moves the strokes so their bounding box starts at the origin
			// before scaling.
			Point boxOrigin = new System.Drawing.Point( -inkBox.X, -inkBox.Y );
			renderer.PixelToInkSpace( e.Graphics, ref boxOrigin );

			// Move and scale
			renderer.Move( boxOrigin.X + startPoint.X / xScale, boxOrigin.Y + startPoint.Y / yScale );
			renderer.Scale( xScale, yScale );

			// Standard ink attributes
			Microsoft.Ink.DrawingAttributes drawingAttributes = new Microsoft.Ink.DrawingAttributes();

			// Render all the strokes
			foreach ( Microsoft.Ink.Stroke inkNext in this.Segment.Ink.CustomStrokes[ "Main" ] )
				renderer.Draw( e.Graphics, inkNext, drawingAttributes );
		}
		#endregion //OnDrawInkMenuItem

		#region OnMenuItemClick
		
		private void OnMenuItemClick( object sender, System.EventArgs e )
		{
			MenuItem			menuItem			= sender as System.Windows.Forms.MenuItem;

			if ( menuItem != null )
			{
				// The action is identified by MergeOrder, not by the caption, so the captions can
				// be localized.
				switch ( menuItem.MergeOrder )
				{
					#region Alternates

					case MENUITEM_ALTERNATE:
						string alternateText;

						// Undoes the padding from CleanText so a chosen "-" is assigned as a real
						// "-".
						if ( string.Compare( menuItem.Text, "- ", true ) == 0 )
							alternateText = "-";
						else
							alternateText = menuItem.Text;

						// Assign the new text (text argument won't exist for long since it's our text we got from
						// the MenuItem's text)
						this.TextEditor.AssignAlternateTextToSegment( this.Segment, alternateText );
						break;

					#endregion // Alternates

					#region Rewrite_Respeak

					case MENUITEM_REWRITE_RESPEAK:
						break;

					#endregion // Rewrite_Respeak

					#region Delete

					case MENUITEM_DELETE:
						// Clears the current selection, which ButtonClick set to this segment.
						this.TextEditor.SelText = "";
						break;

					#endregion // Delete
				}
			}
		}
		#endregion //OnMenuItemClick
	}
}
