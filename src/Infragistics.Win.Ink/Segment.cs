using System;
using Microsoft.Ink;


namespace Infragistics.Win.Ink
{
	/// <summary>
	/// Object used to represent the characters in the edit area of the UltraPenInputPanel.
	/// It tracks the character text as well as the ink strokes associated with the character
	/// (if any).
	/// </summary>
	internal class Segment : ICloneable
	{
		// =======
		// members
		// =======
		//
		private TextEditor		textEditor	= null;
		/// <summary>
		/// Text, ink and type are copied in Clone, but the start position is not;
		/// UpdateSegmentPositions reassigns it.
		/// </summary>
		private string			text		= string.Empty;
		private Microsoft.Ink.Ink	ink			= null;
		private SegmentType		type		= SegmentType.Text;
		/// <summary>
		/// Stays -1 until the editor recomputes positions, so the containment and visibility checks
		/// only hold after that update.
		/// </summary>
		private int				startPos	= -1;



		// ============
		// constructors
		// ============
		// Constructor
		//
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="text"></param>
		/// <param name="ink"></param>
		/// <param name="type"></param>
		/// <param name="textEditor"></param>
		internal Segment( TextEditor textEditor, string text, Microsoft.Ink.Ink ink, SegmentType type )
		{
			// The editor reference is needed for visibility checks and for Select.
			this.textEditor = textEditor;
			this.Text = text;
			this.ink = ink;
			this.type = type;
		}



		// ===============
		//	internal properties
		// ===============
		//

		/// <summary>
		/// Determines whether this segment is within the current visible range of the TextEditor based
		/// on the current ScrollPosition.
		/// </summary>
		internal bool IsVisible
		{
			get
			{
				// The checks run in order, so a segment that ends exactly at the scroll position
				// is caught by the second test and counts as visible.
				if ( this.StartPos + this.Length < textEditor.ScrollPosition )
					return false;

				if ( this.StartPos < textEditor.ScrollPosition &&
					this.StartPos + this.Length >= textEditor.ScrollPosition )
					return true;

				// MaxVisibleCharacterCells bounds the visible window, so a start at or past the
				// window end is not visible.
				if ( this.StartPos >= textEditor.ScrollPosition &&
					this.StartPos < textEditor.ScrollPosition + textEditor.MaxVisibleCharacterCells )
					return true;

				if ( this.StartPos > textEditor.ScrollPosition + textEditor.MaxVisibleCharacterCells )
					return false;

				return false;
			}
		}

		/// <summary>
		/// Returns the length of the segment (in characters).
		/// </summary>
		internal int Length { get { return this.Text.Length; } }

		/// <summary>
		/// Returns or sets the segment type of this segment.
		/// </summary>
		internal SegmentType SegmentType
		{
			get
			{
				return this.type;
			}
			set
			{
				this.type = value;
			}
		}

		/// <summary>
		/// Gets/sets the StartingPosition for this segment (tracks the segment's StartingPosition
		/// in the text of the TextEditor).
		/// </summary>
		internal int StartPos
		{
			get
			{
				return this.startPos;
			}
			set
			{
				this.startPos = value;
			}
		}

		/// <summary>
		/// Returns the Microsoft.Ink.Ink object containing any ink strokes associated
		/// with the text of this segment, or null if there isn't any.
		/// </summary>
		internal Microsoft.Ink.Ink Ink
		{
			get
			{
				return this.ink;
			}
			set
			{
				this.ink = value;
			}
		}

		/// <summary>
		/// Returns or sets the text of the segment.
		/// </summary>
		internal string Text
		{
			get
			{
				return text;
			}
			set
			{
				text = value;
			}
		}



		// ==================
		//	internal methods
		// ==================
		//

		/// <summary>
		/// Determines whether this segment contains the character at characterIndex.
		/// </summary>
		/// <param name="characterIndex">The index of the character in this segment's text to search for.</param>
		internal bool ContainsCharacterIndex( int characterIndex )
		{
			// Half-open range: with StartPos 4 and text "abc", indexes 4 to 6 are contained and 7
			// is not.
			return ( characterIndex >= this.startPos ) && ( characterIndex < this.startPos + this.Text.Length );
		}

		/// <summary>
		/// Determines whether a given selection of characters is contained completely in this segment.
		/// </summary>
		/// <param name="selStart">The starting position of the selection to check.</param>
		/// <param name="selLength">The number of characters in the selection to check.</param>
		internal bool ContainsEntireSelection( int selStart, int selLength )
		{
			if ( selStart < this.startPos )
				return false;

			// A selection ending exactly at the segment end still counts as contained.
			if ( ( selStart + selLength ) > ( this.startPos + this.Text.Length ) )
				return false;

			return true;
		}

		/// <summary>
		/// Selects the text in the TextEditor that is represented by this segment.
		/// </summary>
		internal void Select()
		{
			// Passes an inclusive end index, so a segment at 4 with length 3 selects 4 to 6; an
			// empty segment would give an end before the start.
			textEditor.SelectCharacterRange( this.StartPos, this.StartPos + this.Length - 1 );
			
		}



		// ============
		// Cloneable
		// ============
		//
		#region Cloneable
		/// <summary>
		/// Implements the clone method for this class instance.
		/// Allows deep copies to be made of the class instance.
		/// </summary>
		/// <returns>Returns a cloned instance of this class instance.</returns>
		object System.ICloneable.Clone()
		{
			// Create a new instance of this class
			return new Segment( this.textEditor, this.Text, this.ink, this.SegmentType );
		}
		#endregion Cloneable

	}

}
