using System;
using System.Drawing;
using System.Collections;
using Microsoft.Ink;


namespace Infragistics.Win.Ink
{
	/// <summary>
	/// Represents a TextEditorBase object that tracks text as well as the Ink strokes
	/// associated with each character of text.
	/// </summary>
	internal class TextEditor : TextEditorBase
	{
		// =======
		// members
		// =======
		//

		// member variables used to navigate the undo and redo stacks w/out erroneously
		// adding entries. we default these to false since they are simply a switch to indicate
		// if we are currently modifying the undo/redo stacks using the Undo() and Redo() methods
		private bool				bypassUndoRedoUpdateOnTextSet		= false;
		/// <summary>
		/// One-shot switches: each is consumed and reset by the next setter that checks it.
		/// </summary>
		private bool				bypassSegmentsListClearingOnTextSet	= false;
		private bool				bypassSegmentsListUpdateOnSelTextSet= false;

		// a SegmentList object used to track the current segments
		private SegmentList			segments							= null;

		// a SegmentList object used to track the last copy of the segments before the most recent
		// modifications to the segments were made so that in enough information can be placed on the undo
		// stack to return to this copy.
		private SegmentList			segmentsListBeforeUpdate			= null;



		// ============
		// constructors
		// ============
		// Constructor
		//
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="penInputPanel">The parent UltraPenInputPanel</param>
		/// <param name="editAreaWidth">Width (in pixels) of the edit area in which to draw the text.</param>
		public TextEditor( UltraPenInputPanelBase penInputPanel, int editAreaWidth )
			: base( penInputPanel, editAreaWidth )
		{
		}



		// ================================
		// TextEditor and TextEditorBase Overrides
		//=================================
		//

		/// <summary>
		/// Overriden. Adds 1 to the height of the character size to obtain the size of a
		/// character cell in the edit area.
		/// </summary>
		internal override Size CharacterCellSize
		{
			get
			{
				// The extra pixel of height is included in every layout that uses the cell size,
				// including the mask character area.
				return new Size( this.CharacterSize.Width, this.CharacterSize.Height + 1 );
			}
		}

		/// <summary>
		/// Overriden. Returns the number of characters to display in the edit area. Uses an extra space
		/// in the calculation to make sure that the cursor (the character position after all of the text)
		/// can be scrolled into full view.
		/// </summary>
		internal override int DisplayedTextLength { get { return this.Text.Length + 1; } }

		/// <summary>
		/// Overriden. Returns or sets the text of the currently selected number of characters, if any.
		/// </summary>
		internal override string SelText
		{
			get
			{
				// offset the selected string by the text within the selected range
				// that should be visible
				if ( this.SelLength < 1 || this.Text.Length < 1 )
					return string.Empty;

				// Substring throws if SelStart plus SelLength runs past the text.
				return this.Text.Substring( this.SelStart, this.SelLength );
			}
			set
			{
				// calculate the new position based on the edit text and restore it after we set
				// the actual text in the editor.
				int newPosition = SelStart + value.Length;


				// if we don't already have an instance, create one now
				if ( this.segmentsListBeforeUpdate == null )
					this.segmentsListBeforeUpdate = this.Segments.DeepCopy();


				// create our Segment object to represent this new set of text
				if ( this.bypassSegmentsListUpdateOnSelTextSet == false )
					AddSegmentToList ( new Segment ( this, value, null, GetSegmentType( value ) ), this.SelStart, this.SelLength );
				else
					this.bypassSegmentsListUpdateOnSelTextSet = false;


				// Add an item to the undo stack where the Text item will represent the editor's copy
				// of the Text prior to this change. The Text item is about to be set (by us) to another value,
				// so we need to place it on the undo stack in case the user actually wants to restore it and
				// undo the change. store the current Segments list (before making any modifications) within
				// the undo stack so we can restore it if we have to.
				// 
				// set the bypassSegmentsListClearingOnTextSet flag because we need to preserve the segments on the undo stack
				this.bypassSegmentsListClearingOnTextSet = true;

				// The text setter consumes the bypass flag, keeps the segments just built, and
				// pushes segmentsListBeforeUpdate on the undo stack.
				this.Text = this.InsertTextIntoText( this.Text, value, this.SelStart, this.SelLength );

				// Must come after the Text set, because that setter moves the caret to the end of
				// the text.
				SetSelection( newPosition, 0 );
			}

		}// EOM SelText

		/// <summary>
		/// Returns the segments in the current line within this TextEditor.
		/// </summary>
		private SegmentList Segments
		{
			get
			{
				if ( this.segments == null )
					this.segments = new SegmentList( 10 );

				return this.segments;
			}
		}// EOM Segments

		/// <summary>
		/// Overriden. Returns or sets the text of the TextEditor. Sets the selection to be
		/// at the end of the text since that is where the last segment was all added to.
		/// </summary>
		internal override string Text
		{
			get
			{
				return base.Text;
			}
			set
			{
				// only act if we are actually changing something
				if ( string.Compare( value, this.Text, false ) != 0 )
				{
					// add an item to the undo stack where the Text item will represent the editor's copy
					// of the Text prior to this change. The Text item hasn't been set to another value yet,
					// so we can just place it on the undo stack now in case the user wants to restore it. Also
					// store the current Segments list (before making any modifications) within the undo stack
					// so we can restore it if we have to.
					// 
					// We may have to bypass this part as well, if we are currently navigating the undo/redo stack.
					if ( this.bypassUndoRedoUpdateOnTextSet == false )
					{
						// segmentsListBeforeUpdate must be set before any undoable change,
						// otherwise DeepCopy is called on null.
						this.UndoStack.Push( new UndoData( this.Text, this.SelStart, this.SelLength, this.segmentsListBeforeUpdate.DeepCopy() ) );
						// Any new edit invalidates the redo history.
						this.RedoStack.Clear();
					}
					else
						this.bypassUndoRedoUpdateOnTextSet = false;


					// release the copy of the segments taken before the update
					if ( this.segmentsListBeforeUpdate != null )
					{
						// The snapshot is dropped once it has been pushed or skipped, so each
						// update captures a fresh one.
						this.segmentsListBeforeUpdate.Clear();
						this.segmentsListBeforeUpdate = null;
					}


					// change the actual text in the TextEditor to represent the new word
					base.Text = value;


					// reinitialize the segments now that the Text is changed
					if ( this.bypassSegmentsListClearingOnTextSet == false )
						InitializeSegments();
					else
						this.bypassSegmentsListClearingOnTextSet = false;


					// select just after the last character after we make any modification to the text,
					// and reset the history tracking
					SetSelection( this.Text.Length, 0 );

					// Scroll metrics are refreshed before listeners hear of the change, so
					// handlers see the final layout.
					ResetScrollBarMetrics();
					FireOnTextChanged();
				}
			}
		}

		/// <summary>
		/// A method used to add a Segment into a current Segments collection. If there is a text selection in the TextEditor
		/// then the placement of the new Segment will replace the text in the selection.
		/// </summary>
		/// <param name="newSegment">The new segment to add to the existing segments.</param>
		/// <param name="selStart">The starting position of the text in the TextEditor to replace with the new Segment.</param>
		/// <param name="selLength">The number of characters in the TextEditor to replace with the new segment.</param>
		private void AddSegmentToList ( Segment newSegment, int selStart, int selLength )
		{
			// sanity check: don't ever let the selStart be less than 0
			if ( selStart < 0 )
				return;


			// if the length of the new segment is 0, and there isn't anything selected, then
			// don't bother doing anything
			if ( selLength == 0 && newSegment.Length == 0 )
				return;


			// important! make sure all segments are up-to-date in terms of current character index
			this.UpdateSegmentPositions();

			// The finally merge and the position update run even after the early returns above.
			try
			{
				// track the position at which to place the new segment
				int newSegmentPosition = 0;

				// get a local copy of the segments list in array form so we don't have to worry
				// about removing or adding things to the list while we are searching it
				Segment[] segments = this.Segments.ToArray( typeof(Segment) ) as Segment[];


				// first look at the starting positions of each individual segment so we can determine
				// where we can just insert or append this new one
				for ( int i = 0; i < segments.Length; i++ )
				{
					Segment aSegment = segments[ i ];

					// if the current segment has the same starting position as the selection being replaced,
					// then insert the new segment right before that one in the collection
					if ( selStart == aSegment.StartPos )
					{
						// if there wasn't a selection, no need to remove anything, just insert it
						if ( selLength == 0 )
						{
							// Insertion at a segment boundary keeps the neighbouring segments and
							// their ink intact.
							this.Segments.Insert( i, newSegment );
							return;
						}
						else
						{
							newSegmentPosition = i;
							break;
						}
					}
					// if the selection is being inserted bang in the middle of an existing segment,
					// then split that segment
					else if ( aSegment.ContainsCharacterIndex( selStart ) )
					{
						// if there wasn't a selection, no need to remove anything, just insert it
						if ( selLength == 0 )
						{
							// split the text of the existing segment down the middle
							string existingSegmentText = aSegment.Text;
							// The split loses the ink of the whole original segment, because
							// strokes cannot be divided by character.
							aSegment.Text = existingSegmentText.Substring( 0, selStart - aSegment.StartPos );

							// remove the ink since the middle of the text is being replaced (we don't handle
							// partial strokes)
							if ( aSegment.Ink != null )
							{
								aSegment.Ink.Dispose();
								aSegment.Ink = null;
							}

							// insert the new portion of the 'old' existing segment
							Segment portionOfExistingSegment = new Segment( this, existingSegmentText.Substring( selStart - aSegment.StartPos ), null, aSegment.SegmentType );
							// Both halves are inserted at i + 1, so the new segment inserted next
							// ends up between them.
							this.Segments.Insert( i + 1, portionOfExistingSegment );

							// insert the new segment
							this.Segments.Insert( i + 1, newSegment );

							return;
						}
						else
						{
							// With a selection, the replacement goes after the truncated part of
							// this segment, once the second pass has trimmed it.
							newSegmentPosition = i + 1;
							break;
						}
					}
					// if the selection is being appended to the end of an existing segment,
					// then just add it the end of that segment
					else if ( selStart == aSegment.StartPos + aSegment.Length )
					{
						// if there wasn't a selection, no need to remove anything, just insert it
						if ( selLength == 0 )
						{
							this.Segments.Insert( i + 1 , newSegment );
							return;
						}
						else
						{
							newSegmentPosition = i + 1;
							break;
						}
					}
				}


				// If we havn't added the new segment yet then we must be trying to replace
				// some segments that partially overlap each other. We need to search the
				// segments again and readjust them according to the selected text position
				// and length
				segments = this.Segments.ToArray( typeof(Segment) ) as Segment[];
				// This second pass trims or removes every segment overlapped by the selection,
				// starting from the one containing selStart.
				for ( int i = 0; i < segments.Length; i++ )
				{
					Segment aSegment = segments[ i ];

					if ( aSegment.ContainsCharacterIndex( selStart ) == false )
						continue;

					string aSegmentText = aSegment.Text;


					// check to see if the current segments start position IS the same as the selStart
					// so that we remove the whole selection
					if ( selStart == aSegment.StartPos && selLength == aSegment.Length )
					{
						if ( aSegment.Ink != null )
						{
							aSegment.Ink.Dispose();
							aSegment.Ink = null;
						}
						// An exact match removes the whole segment, and the new one is inserted at
						// that index afterwards.
						this.Segments.Remove( aSegment );

						break;
					}


					// the above condition will handle selStart values matching an existing segment's
					// start position, but what if the length of the selection is smaller? This is covered
					// here.
					aSegment.Text = aSegmentText.Substring( 0, selStart - aSegment.StartPos );

					// remove the ink since the middle of the text is being replaced (we don't handle
					// partial strokes)
					if ( aSegment.Ink != null )
					{
						aSegment.Ink.Dispose();
						aSegment.Ink = null;
					}


					// check to see whether this is the shortest selection length so we don't have
					// to separate the existing segment and append a new one
					if ( selStart + selLength == aSegment.StartPos + aSegmentText.Length )
						break;


					// is the selection going to even require the rest of this segment, or will the
					// current segment's range of positions already exceed the end of the range covered
					// by the length of the selection?
					if ( selStart + selLength < aSegment.StartPos + aSegmentText.Length )
					{
						// Determine the range of indexes represented by the selected text of the 
						// current segment not being used in the selection by getting the difference
						// between the end of the selection and the starting position the segmentText
						// to the end of the segmentText
						int firstIndex = ( selStart + selLength ) - aSegment.StartPos;
						// Example: segment "hello" at 0 with a selection of 1 and 2 keeps "h" and
						// adds "lo", taking firstIndex 3 and count 2.
						int count = aSegment.StartPos + aSegmentText.Length - ( selStart + selLength );
						Segment newRestOfOldSegment = new Segment( this, aSegmentText.Substring( firstIndex, count ), null, aSegment.SegmentType );
						this.Segments.Insert( i + 1, newRestOfOldSegment );
						
						break;
					}
					else
					{
						// if this wasn't the last segment in the selection, then we need to keep searching and remove
						// the remaining segments until we reach the last one
						Segment[] segmentsForCheck = this.Segments.ToArray( typeof(Segment) ) as Segment[];
						// The bound is the array from before the split, and indexes come from a
						// fresh snapshot, so removals do not shift what is read.
						for ( int j = i + 1; j < segments.Length; j++ )
						{
							Segment segment = segmentsForCheck[ j ];

							// split the segment containing the end of the selection, remove its ink
							// and stop searching
							if ( segment.ContainsCharacterIndex( selStart + selLength ) )
							{
								// Keeps only the part after the selection end.
								segment.Text = segment.Text.Substring( selStart + selLength - segment.StartPos );

								if ( segment.Ink != null )
								{
									segment.Ink.Dispose();
									segment.Ink = null;
								}

								break;
							}
							else
							{
								// remove the ink since the middle of the text is being replaced (we don't handle
								// partial strokes)
								if ( segment.Ink != null )
								{
									segment.Ink.Dispose();
									segment.Ink = null;
								}

								this.Segments.Remove( segment );
							}
						}// EONest for segmentsForCheck

						break;
					}// EOIf selStart + selLength < aSegment.StartPos + segmentText.Length

				}// EONest for segments

				// if there is text to be inserted, add it to the list, otherwise, we're done (this should
				// mean we just removed a selection)
				if ( newSegment.Length > 0 )
					this.Segments.Insert( newSegmentPosition, newSegment );
			}
			finally
			{
				// finally, look for adjacent segments without ink that share the same
				// segment type so that they can be combined into a single segment
				int index = 1;
				// Repeats until a full scan finds no adjacent pair without ink and of the same
				// type; each merge restarts the scan from index.
				while( index < this.Segments.Count )
				{
					for ( int i = index; i < this.Segments.Count; i++ )
					{
						Segment currentSegment = this.Segments[ i ] as Segment;
						Segment previousSegment = this.Segments[ i-1 ] as Segment;

						if ( currentSegment.Ink == null && previousSegment.Ink == null &&
							currentSegment.SegmentType == previousSegment.SegmentType )
						{
							// Only ink-free segments are merged, so handwriting stays linked to
							// exactly its own word.
							previousSegment.Text += currentSegment.Text;
							this.Segments.Remove( currentSegment );
							break;
						}

						index++;
					}
				}


				// don't forget to update the segment positions when done
				UpdateSegmentPositions();
			}

		}// EOM AddSegmentToList

		/// <summary>
		/// Returns a SegmentType enum representing whether a given string of text is all spaces
		/// or not.
		/// </summary>
		/// <param name="segmentText"></param>
		/// <returns></returns>
		private SegmentType GetSegmentType( string segmentText )
		{
			// An empty string returns Space, because no character is found that is not a space.
			for ( int i = 0; i < segmentText.Length; i++ )
			{
				if ( segmentText[i] != ' ' )
					return SegmentType.Text;
			}

			return SegmentType.Space;
		}

		/// <summary>
		/// Initializes the Segments based on the current Text in the TextEditor.
		/// </summary>
		private void InitializeSegments()
		{
			if ( this.segments != null )
			{
				this.segments.Clear();
				this.segments = null;
			}

			// bail out if there isn't any text
			if ( this.Text.Length < 1 )
				return;


			// track the starting position and determine whether the first
			// segment type is 'Space' or 'Text'
			int currentPosition	= 0;
			int segmentLength = 0;
			// The text alternates between runs of spaces and runs of other characters; each run
			// becomes a segment of that type, with no ink.
			SegmentType initialSegment = ( this.Text[ 0 ] == ' ' ) ? SegmentType.Space : SegmentType.Text;
			SegmentType otherSegment = initialSegment;
			int nextSegmentStartPos = 0;


			while ( currentPosition < this.Text.Length )
			{
				segmentLength = 0;

				for ( int i = currentPosition; i < this.Text.Length; i++ )
				{
					// if the first character is a space, we're expecting the 
					// opposite segment to follow
					if ( initialSegment == SegmentType.Space )
					{
						// if the current char is a space continue otherwise
						// we found the next segment break
						if ( this.Text[ i ] == (char)' ' )
							continue;
						else
						{
							// A run always has at least one character here, because
							// currentPosition itself matched the expected type.
							segmentLength = i - currentPosition;
							otherSegment = SegmentType.Text;
							nextSegmentStartPos = i;
							break;
						}
					}
					else
					{
						if ( this.Text[ i ] == (char)' ' )
						{
							// found it
							segmentLength = i - currentPosition;
							otherSegment = SegmentType.Space;
							nextSegmentStartPos = i;
							break;
						}
					}
				}

				// check to see if 'segmentLength' is still 0. If it is,
				// then we've probably got a situation where we got a run of 
				// nothing but text characters in the current edit control, so
				// set the length to the remainder of the text
				if ( segmentLength == 0 )
				{
					// No boundary was found, so the rest of the text forms the last run.
					segmentLength = this.Text.Length - currentPosition;
					nextSegmentStartPos = this.Text.Length;
				}

				if ( segmentLength > 0 )
				{
					this.Segments.Add( new Segment( this, this.Text.Substring( currentPosition, segmentLength ), null, initialSegment ) );
					currentPosition += segmentLength;
				}

				initialSegment = otherSegment;
			}

		}//EOM InitializeSegments

		/// <summary>
		/// Updates the segment start positions of the characters of each segment within the list of 
		/// current segments.
		/// </summary>
		private void UpdateSegmentPositions()
		{
			// Start positions are derived purely from list order, so the list order must match the
			// text order.
			int currentCharIndex = 0;
			foreach ( Segment segment in this.Segments )
			{
				// Update the starting position of the current segment
				segment.StartPos = currentCharIndex;

				// update our starting position for the next segment
				currentCharIndex += segment.Text.Length;
			}

		}// EOM UpdateSegmentPositions



		// ==================
		// public Accessors
		// ==================
		//

		/// <summary>
		/// An internal method used to apply a new word to the segments of this TextEditor.
		/// </summary>
		/// <param name="newWord">The new word to apply.</param>
		/// <param name="ink">An optional ink object containing the ink associated with the new word.</param>
		/// <returns>The resulting text that was inserted into the edit control.</returns>
		internal string ApplyWordWithStrokes ( string newWord, Microsoft.Ink.Ink ink )
		{
			// A word longer than one character is padded with spaces from its neighbours; a single
			// character is inserted as it is.
			string tmpWord = newWord;
			bool prependSpace = false;
			bool appendSpace = false;


			// if the new word is longer than 1 character, check to see if we need
			// to add a space in behind and/or after the new word. We want to make
			// sure that in cases where a space isn't necessary (for example, when
			// replacing a single character), a space isn't added where it doesn't
			// belong
			if ( tmpWord.Length > 1 )
			{
				// look at the character before the selected text. If there is 
				// text at that position and it isn't a blank space, then we need to
				// prepend a space char before we apply any text
				if ( this.SelStart > 0 )
				{
					// Checks the character before the insertion point, so inserting "cat" right
					// after "a" gives "a cat".
					if ( this.Text.Substring( this.SelStart - 1, 1 ) != " " )
						prependSpace = true;
				}


				// look at the char after the selection. If there is text and it
				// isn't a blank space, then we need to append a space after
				// applying the new text
				if ( this.SelStart == this.Text.Length ||
					this.SelStart + this.SelLength == this.Text.Length ||
					( this.SelStart + this.SelLength < this.Text.Length && this.Text.Substring( this.SelStart + this.SelLength , 1 ) != " ") )
				{
					// The end of the text always gets a trailing space, so the next word does not
					// run into this one.
					appendSpace = true;				
				}
			}


			// Inserted through SelText, so the space gets its own undo step and its own segment
			// before the word.
			if ( prependSpace )
				this.SelText = " ";


			// create a new segment object to represent the drawn characters and place
			// the new segment object into the collection of segments
			this.segmentsListBeforeUpdate = this.Segments.DeepCopy();
			// The segment carrying the ink is added directly, and the SelText set below skips its
			// own segment creation.
			AddSegmentToList ( new Segment ( this, tmpWord, ink, SegmentType.Text ), this.SelStart, this.SelLength );


			// set the bypassSegmentsListUpdateOnSelTextSet because the change was already made by this method
			bypassSegmentsListUpdateOnSelTextSet = true;
			// Consumes the bypass flag and pushes the snapshot taken above, so undo restores the
			// segments as they were before the word.
			this.SelText = tmpWord;


			if ( appendSpace )
				this.SelText = " ";


			// make sure the new word is visible after we insert it
			this.EnsureInsertionPointInView( );


			// Returns the whole editor text, not only the inserted word.
			return this.Text;
		}// EOM ApplyWordWithStrokes

		/// <summary>
		/// Applies the alternate text to the character(s) represented by a given segment.
		/// </summary>
		/// <param name="segment">The segment text to replace with alternate text.</param>
		/// <param name="alternateText">The alternate text for a given segment.</param>
		internal void AssignAlternateTextToSegment( Segment segment, string alternateText )
		{
			// this will perform the selection for us, causing a redraw as well
			this.SelStart = segment.StartPos;
			// This selection is what the SelText set below replaces.
			this.SelLength = segment.Length;

			// add a copy of the current segments to the undo history
			this.segmentsListBeforeUpdate = this.Segments.DeepCopy();


			// change the text of the incoming segment object so we can store the
			// old text information to the undo/redo history.
			segment.Text = alternateText;


			// set the bypassSegmentsListUpdateOnSelTextSet because the change was already made by this method
			bypassSegmentsListUpdateOnSelTextSet = true;
			// The segment object was already given its new text, so SelText must not add another
			// segment.
			this.SelText = alternateText;


			// make sure the current segment list is properly ordered
			this.UpdateSegmentPositions();
		}// EOM AssignAlternateTextToSegment

		/// <summary>
		/// Gets the Segment at a given character index position, or null if the character index is invalid.
		/// </summary>
		/// <param name="characterIndex">The character index to find the segment for</param>
		/// <returns></returns>
		internal Segment GetSegmentContainingCharacterPosition( int characterIndex )
		{
			// handle out of range conditions first
			if ( characterIndex < 0 || characterIndex >= this.Text.Length || this.Text.Length < 1 )
				return null;


			// make sure the segments reflect the appropriate start position information
			UpdateSegmentPositions();


			// return the segment containing the start position
			foreach ( Segment aSegment in this.Segments )
			{
				if ( aSegment.ContainsCharacterIndex( characterIndex ) )
				{
					return aSegment;
				}
			}

			return null;
		}



		// =============
		// redo methods
		//==============
		//

		/// <summary>
		/// Overriden. Redoes the last performed undo action.
		/// </summary>
		/// <returns>Returns the text after the redo, or string.Empty if there was no redo to perform.</returns>
		internal override string Redo()
		{
			// The current state goes on the undo stack so the redo itself can be undone; the redo
			// stack is not cleared.
			if ( this.RedoStack.Count > 0 )
			{
				// make a copy of the data currently in the TextEditor so we can place it
				// on the undo stack when we're done with the redo
				this.UndoStack.Push( new UndoData( this.Text, this.SelStart, this.SelLength, this.Segments.DeepCopy() ) );


				// get the last redo stack item
				UndoData item = this.RedoStack.Pop() as UndoData;


				// restore the text of the editor to what it was before the undo
				this.bypassUndoRedoUpdateOnTextSet = true;
				// The bypass flag stops the setter from pushing onto the undo stack and clearing
				// redo, but segments are still rebuilt from the text.
				this.Text = item.Text;


				// restore the selection to what it was before the undo
				this.SetSelection( item.SelStart, item.SelLength );


				// restore the tracked segments to what they were before the undo
				this.segments = item.Segments.DeepCopy();


				// The segments restored just above replace the rebuilt ones and bring back their
				// ink links.
				this.EnsureInsertionPointInView( );
			}

			return this.Text;
		}

		/// <summary>
		/// Overriden. Undoes the last performed action.
		/// </summary>
		/// <returns>Returns the text after the undo, or string.Empty if there was no undo to perform.</returns>
		internal override string Undo()
		{
			// Undo mirrors redo: the current state goes on the redo stack first.
			if ( this.UndoStack.Count > 0 )
			{
				// make a copy of the data currently in the TextEditor so we can place it
				// on the redo stack when we're done with the undo
				this.RedoStack.Push( new UndoData( this.Text, this.SelStart, this.SelLength, this.Segments.DeepCopy() ) );


				// get the last undo stack item
				UndoData item = this.UndoStack.Pop() as UndoData;


				// restore the text of the editor to what it was before the undo
				this.bypassUndoRedoUpdateOnTextSet = true;
				// The setter moves the caret to the end, and the saved selection is restored right
				// after.
				this.Text = item.Text;


				// restore the selection to what it was before the undo
				this.SetSelection( item.SelStart, item.SelLength );


				// restore the tracked segments to what they were before the undo
				this.segments = item.Segments.DeepCopy();


				this.EnsureInsertionPointInView( );
			}


			// When there is nothing to undo the text is returned unchanged, not an empty string.
			return this.Text;
		}




		/// <summary>
		/// Overriden. Initializes the TextEditor to the proper state based on a string of text. This is used
		/// by UpdateTextEditor() when we need to go into Ink mode based on a Text property setting in
		/// the UltraPenInputPanel.
		/// </summary>
		/// <param name="text">The text to initialize the editor with.</param>
		internal override void Initialize( string text )
		{
			// The base initializes the text first, and the segments are then rebuilt from it
			// without ink.
			base.Initialize( text );


			InitializeSegments();
		}




		// ===============
		// internal stuff
		// ===============
		//

		/// <summary>
		/// Class that tracks undo data
		/// </summary>
		private class UndoData
		{
			// =======
			// members
			// =======
			//
			private string			text		= string.Empty;
			/// <summary>
			/// A snapshot holds the text, the selection and a deep copy of the segments; the ink
			/// objects themselves are shared, not copied.
			/// </summary>
			private int				selStart	= 0;
			private int				selLength	= 0;
			private SegmentList		segments	= null;




			// ============
			// constructors
			// ============
			// Constructor
			//
			internal UndoData( string text, int selStart, int selLength, SegmentList segments )
			{
				this.text = text;
				this.selStart = selStart;
				this.selLength = selLength;
				this.segments = segments;
			}



			// ===============
			// internal stuff
			// ===============
			//
			internal SegmentList	Segments	{ get { return this.segments; } }
			internal int			SelLength	{ get { return this.selLength; } }
			internal int			SelStart	{ get { return this.selStart; } }
			internal string			Text		{ get { return this.text; } }

		}//EOC UndoData


		/// <summary>
		/// An ArrayList of Segment objects in text order.
		/// </summary>
		private class SegmentList : ArrayList
		{
			internal SegmentList( int capacity )
				: base( capacity )
			{}

			internal SegmentList DeepCopy()
			{
				// Null entries are skipped, and each clone keeps its ink reference but is given a
				// fresh start position.
				SegmentList tmp = new SegmentList( this.Count );

				foreach ( Segment aSegment in this )
				{
					// make sure the item isn't null before adding it
					if ( aSegment != null )
						tmp.Add( ((ICloneable)aSegment).Clone() );
				}

				return tmp;
			}
		}// EOC SegmentList

	}
}
