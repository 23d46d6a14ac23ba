/*
 * Holds the editing state that the pen panel's text editors share: the text, caret and selection,
 * horizontal scroll position, undo and redo stacks, and clipboard actions. Subclasses supply the
 * cell size, the displayed length, how selected text is written, and undo and redo. They can also
 * steer the selection through EditNewSelStart and EditNewSelLength, which SelStart, SelLength and
 * SetSelection all pass through. Scrolling is counted in character cells: the visible cell count
 * is the edit-area width divided by the cell width, and the scroll bar range and
 * EnsureInsertionPointInView both work from it. Changes are announced through the
 * OnSelectionChanged, OnScrollPositionChanged and OnTextChanged events.
 */
using System;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.Collections;
using Infragistics.Win;

namespace Infragistics.Win.Ink
{
	using Infragistics.Win.UltraWinScrollBar;
	using Infragistics.Win.UltraWinMaskedEdit;

	/// <summary>
	/// Abstract base class for editing text
	/// </summary>
	internal abstract partial class TextEditorBase
	{
		UltraPenInputPanelBase	penInputPanel = null;

		/// <summary>
		/// Pixel width of the editing area, divided by the cell width to get the visible cell
		/// count.
		/// </summary>
		int					editAreaWidth = 0;
		/// <summary>
		/// Backing store for the base Text. A subclass that overrides Text may keep its own content
		/// instead.
		/// </summary>
		string				text = string.Empty;
		int					selStart = 0;
		int					selLength = 0;
		/// <summary>
		/// Index of the first visible character cell.
		/// </summary>
		int					scrollPosition = 0;

		ScrollBarInfo scrollBar = null;
		ScrollEventHandler scrollHandler = null;

		Font	font				= null;
		Size	characterSize		= Size.Empty;

		/// <summary>
		/// The constructor argument is the stack's initial capacity, not a limit on history.
		/// </summary>
		Stack	undoStack			= new Stack(10);
		Stack	redoStack			= new Stack(10);

		internal TextEditorBase(UltraPenInputPanelBase penInputPanel, int editAreaWidth)
		{
			this.penInputPanel = penInputPanel;
			this.editAreaWidth = editAreaWidth;
		}

		#region Base Overrides

		internal abstract Size	CharacterCellSize { get; }

		internal abstract int	DisplayedTextLength { get; }

		internal abstract string SelText { get; set; }
		internal abstract string Redo();
		internal abstract string Undo();

		#endregion Base Overrides

		#region Properties

		// Properties Public

		internal bool CanPaste
		{
			get {
				// Added try-catch in case clipboard is empty.
				try
				{
					// Asks whether string data is available. Any exception from the clipboard is
					// reported as false.
					return Clipboard.GetDataObject().GetDataPresent( typeof(string) );
				}
				catch
				{
				}
				return false;
			}
		}

		internal bool CanUndo
		{
			get {return this.undoStack.Count > 0;}
		}

		internal bool CanRedo
		{
			get {return this.redoStack.Count > 0;}
		}

		internal int LastVisibleCharacterPosition
		{
			// The first operand is the last index of the window at the scroll position and the
			// second is the last index of the text; with 20 characters, position 5 and 8 cells
			// this gives min(12, 19) = 12.
			get {return Math.Min(this.ScrollPosition + this.MaxVisibleCharacterCells - 1, DisplayedTextLength - 1);}
		}

		internal int MaxVisibleCharacterCells
		{
			// Integer division drops a partial cell. For example, 300 pixels with 22-pixel cells
			// fits 13 cells.
			get
			{ return (this.editAreaWidth) / (this.CharacterCellSize.Width); }
		}

		internal ScrollBarInfo ScrollBar
		{
			get
			{
				// Created lazily on first read.
				if (null == this.scrollBar)
					this.CreateScrollBar();

				return this.scrollBar;
			}
		}

		internal int ScrollPosition
		{
			get
			{
				/* because we are deleting, the text length may now be smaller than the scrollPosition */
				this.scrollPosition = Math.Min(this.scrollPosition, this.DisplayedTextLength);
				return this.scrollPosition;
			}
			// Clamps the value to 0 through DisplayedTextLength. VerifyScrollPosition then pulls
			// it back so the window does not run past the end. For example, 20 characters, 8 cells
			// and a value of 18 give 18, then 12.
			set
			{
				if (value != this.scrollPosition)
				{
					this.scrollPosition = Math.Min(value, this.DisplayedTextLength);
					this.scrollPosition = Math.Max(0,this.scrollPosition);
 
					this.VerifyScrollPosition();

					this.ScrollBar.Value = this.scrollPosition;

					if (this.OnScrollPositionChanged != null)
					{
						this.OnScrollPositionChanged(this, EventArgs.Empty);
					}
				}
			}
		}

		internal int SelStart
		{
			get
			{ return this.selStart; }
			set
			{
				// The target passes through the subclass hook and is kept only if it falls between
				// 0 and Text.Length, where Text.Length is the slot after the last character. The
				// selection length is not touched.
				int newSelStart = this.EditNewSelStart(this.SelStart, value);

				if (newSelStart != this.selStart && newSelStart <= this.Text.Length && newSelStart > -1)
				{
					this.selStart = newSelStart;
					this.EnsureInsertionPointInView();

					if (this.OnSelectionChanged != null)
					{
						this.OnSelectionChanged(this, EventArgs.Empty);
					}
				}
			}
		}

		internal virtual int SelLength
		{
			get
			{
				// Trims the stored length so the selection never runs past the end. For example, a
				// length of 5 from start 8 in 10 characters becomes 2.
				if ((this.selLength + this.SelStart) > this.Text.Length)
				{
					this.selLength = this.Text.Length - this.SelStart;
				}
				return this.selLength;
			}
			set
			{
				// The hook's result is clamped the same way as in the getter before it is stored.
				int newSelLength = this.EditNewSelLength(value);
				if (newSelLength != this.selLength)
				{
					if ((newSelLength + this.SelStart) > this.Text.Length)
					{
						this.selLength = this.Text.Length - this.SelStart;
					}
					else
					{
						this.selLength = newSelLength;
					}

					if (this.OnSelectionChanged != null)
					{
						this.OnSelectionChanged(this, EventArgs.Empty);
					}
				}
			}
		}

		internal virtual string Text
		{
			get {return this.text;}
			set {this.text = value;}
		}

		// Properties Protected
		protected int EditAreaWidth
		{
			get {return this.editAreaWidth;}
		}

		protected internal Font Font
		{
			// Built once from the panel's font as 14-point text with no bold, italic, strikeout or
			// underline. It is owned here and released in Dispose.
			get 
			{
				if (this.font == null)
				{
					AppearanceData appearance = new AppearanceData();
					appearance.FontData.Name = "Courier New";
					appearance.FontData.SizeInPoints = 14;
					appearance.FontData.Bold = DefaultableBoolean.False;
					appearance.FontData.Italic = DefaultableBoolean.False;
					appearance.FontData.Strikeout = DefaultableBoolean.False;
					appearance.FontData.Underline = DefaultableBoolean.False;

					this.font = appearance.CreateFont(this.PenInputPanel.Font);
				}
				return this.font;
			}
		}

		protected UltraPenInputPanelBase PenInputPanel
		{
			get {return this.penInputPanel;}
		}

		protected Stack    RedoStack
		{
			get {return this.redoStack;}
		}

		protected Stack    UndoStack
		{
			get {return this.undoStack;}
		}

		internal virtual bool IsOkToCommitChanges
		{
			// Without validation rules, changes can always be committed.
			get {return true;}
		}

		#endregion Properties

		#region Methods

		// Methods Public

		protected virtual int EditNewSelStart(int oldSelStart, int newSelStart)
		{
			// Identity hooks here. Subclasses override them to restrict where the caret can go and
			// how long a selection can be.
			return newSelStart;
		}

		protected virtual int EditNewSelLength(int newSelLength)
		{
			return newSelLength;
		}

		internal virtual int GetNextEditableCharacterIndex(int characterIndex)
		{
			// Moves one position forward. -1 means there is no further character.
			if (characterIndex >= this.Text.Length - 1)
			{
				return -1;
			}
			return characterIndex = characterIndex + 1;
		}

		internal virtual int GetPreviousEditableCharacterIndex(int characterIndex)
		{
			if (characterIndex < 1)
			{
				return -1;
			}
			return characterIndex = characterIndex - 1;
		}

		internal virtual void Initialize(string text)
		{
			// Writes the field directly, so no undo snapshot is made. Clearing both stacks
			// afterward means undo cannot reach text from before initialization.
			this.text = text;
			this.SetSelection(this.text.Length,0);
			this.ResetScrollBarMetrics();
			this.undoStack.Clear();
			this.redoStack.Clear();
		}

		internal virtual void Initialize(string text, EditorWithMask editorWithMask, EmbeddableUIElementBase embeddableElement)
		{
			this.Initialize(text);
		}

		internal virtual string RemoveCharacterAt(int characterIndex)
		{
			if (characterIndex < 0 || characterIndex > this.Text.Length - 1)
			{
				return this.Text;
			}

			// Sets the fields directly, bypassing the hooks and selection events. SelText then
			// deletes that one character through the subclass.
			this.selStart = characterIndex;
			this.selLength = 1;
			this.SelText = "";

			return this.Text;			
		}

		internal string ApplyNewText(string newText)
		{
			// Replaces the current selection through the subclass and scrolls the caret into view.
			this.SelText = newText;
			this.EnsureInsertionPointInView();
			return this.Text;
		}

		internal bool Copy()
		{
			// Needs a non-empty selection. An editor that forces the length to zero, as MaskEditor
			// does, always gets false here and from Cut.
			if (this.SelLength < 1)
			{
				return false;
			}

			try
			{
				Clipboard.SetDataObject(this.SelText);
				return true;
			}
			catch {}
			return false;
		}

		internal bool Cut()
		{
			// The selection is removed only after it has been copied successfully.
			if (this.Copy())
			{
				this.SelText = "";
				return true;
			}
			return false;
		}

		internal void Dispose()
		{
			if (this.font != null)
			{
				this.font.Dispose();
				this.font = null;
			}

			if (this.scrollBar != null)
			{
				// The ScrollHandler property returns the same cached delegate that CreateScrollBar
				// added, so this removal matches that subscription.
				this.scrollBar.Scroll -= this.ScrollHandler;
			}
		}

		internal void EnsureInsertionPointInView()
		{
			// A caret left of the window scrolls back to the caret. A caret to the right shifts
			// the window until the caret is in the last cell. For example, position 0, 8 cells and
			// caret 10 gives 0 + (10 - 8 + 1) = 3, showing 3 through 10.
			if (!this.GetIsCharacterInView(this.SelStart))
			{
				if (this.SelStart < this.ScrollPosition)
				{
					this.ScrollPosition = this.SelStart;
				}
				else
				{
					this.ScrollPosition = this.ScrollPosition + (this.SelStart - (this.ScrollPosition + this.MaxVisibleCharacterCells)+1);
				}
			}
		}

		internal string GetCharacterAt(int characterIndex)
		{
			// because there is a set of characters at the end of the text, we need to check for that condition too
			// otherwise we get an index out of bounds error
			if ( characterIndex < 0 || characterIndex > this.Text.Length - 1)
			{
				return string.Empty;
			}
			return this.Text.Substring(characterIndex,1);
		}


		internal bool GetIsCharacterInSelection(int characterIndex)
		{
			// Half-open range, so an empty selection contains no character.
			return characterIndex >= this.SelStart && characterIndex < (this.SelStart + this.SelLength);
		}

		internal bool GetIsCharacterInView(int characterIndex)
		{
			// Half-open window of MaxVisibleCharacterCells cells starting at the scroll position.
			return characterIndex >= this.ScrollPosition && characterIndex < this.ScrollPosition + this.MaxVisibleCharacterCells;
		}

		internal bool Paste()
		{
			if (!this.CanPaste)
			{
				return false;
			}
			// Added try-catch in case clipboard is empty.
			//
			try
			{
				// Any exception while reading or applying the clipboard string makes the paste
				// report false.
				this.ApplyNewText(Clipboard.GetDataObject().GetData(typeof(string)) as string);
				return true;
			}
			catch
			{
			}
			return false;
		}

		internal bool SelectCharacter(int characterIndex)
		{
			if (characterIndex < 0 || characterIndex > this.Text.Length - 1)
			{
				return false;
			}

			// A character already inside the selection leaves the selection unchanged and still
			// counts as success.
			if (this.GetIsCharacterInSelection(characterIndex))
			{
				return true;
			}

			this.SelStart = characterIndex;
			this.SelLength = 1;
			return true;
		}

		internal bool SelectCharacterRange(int characterIndex1, int characterIndex2)
		{
			if (characterIndex1 < 0 || characterIndex1 > this.Text.Length - 1)
			{
				return false;
			}

			if (characterIndex2 < 0 || characterIndex2 > this.Text.Length - 1)
			{
				return false;
			}

			// Order is normalized and the range is inclusive. For example, 7 and 4 give start 4
			// and length 4.
			if (characterIndex1 <= characterIndex2)
			{
				this.SelStart = characterIndex1;
				this.SelLength = characterIndex2 - characterIndex1 + 1;
			}
			else
			{
				this.SelStart = characterIndex2;
				this.SelLength = characterIndex1 - characterIndex2 + 1;
			}
			return true;
		}

		internal void SetSelection(int newSelStart, int newSelLength)
		{
			bool fireEvent = false;
			// Unlike the separate setters, this raises at most one event. It also corrects the
			// scroll position only through VerifyScrollPosition and does not call
			// EnsureInsertionPointInView, so callers call that afterward.
			int newNewSelStart = this.EditNewSelStart(this.SelStart, newSelStart);

			if (newNewSelStart != this.selStart && newNewSelStart <= this.Text.Length && newNewSelStart > -1)
			{
				this.selStart = newNewSelStart;
				fireEvent = true;
			}

			int newNewSelLength = this.EditNewSelLength(newSelLength);
			if (newNewSelLength != this.selLength)
			{
				// The clamp uses the start already updated above.
				if ((newNewSelLength + this.SelStart) > this.Text.Length)
				{
					this.selLength = this.Text.Length - this.SelStart;
				}
				else
				{
					this.selLength = newNewSelLength;
				}

				fireEvent = true;
			}

			if (fireEvent)
			{
				this.VerifyScrollPosition();
				if (this.OnSelectionChanged != null)
				{
					this.OnSelectionChanged(this, EventArgs.Empty);
				}
			}
		}

		protected internal event System.EventHandler OnScrollPositionChanged;
		protected internal event System.EventHandler OnSelectionChanged;
		protected internal event System.EventHandler OnTextChanged;

		// Methods Protected
		protected bool AddCharacterToSelection(int characterIndex)
		{
			if (characterIndex < 0 || characterIndex > this.Text.Length - 1)
			{
				return false;
			}

			if (this.SelLength < 1)
			{
				return this.SelectCharacter(characterIndex);
			}

			if (this.GetIsCharacterInSelection(characterIndex))
			{
				return true;
			}

			// Grows leftward. For example, start 5 and length 2 with index 3 give start 3 and
			// length 4. The start is set before the length so the length clamp uses the new start.
			if (characterIndex < this.SelStart)
			{
				int moveAmount = this.SelStart - characterIndex;
				int newSelLength = this.SelLength + moveAmount;
				this.SelStart = this.SelStart - moveAmount;
				this.SelLength = newSelLength;
				return true;
			}

			if (characterIndex >= this.SelStart + this.SelLength)
			{
				// This grows the selection so it ends at the index itself, taking it in:
				// start 2 length 2 plus index 6 gives length 5, covering 2 to 6.
				int moveAmount = characterIndex - (this.SelStart + this.SelLength) + 1;
				this.SelLength = this.SelLength + moveAmount;
				return true;
			}

			return false;
		}

		protected void CreateScrollBar()
		{
			this.scrollBar = new ScrollBarInfo(this.PenInputPanel, Orientation.Horizontal, this.penInputPanel.Appearances_Protected);
			// Subscribes the cached handler so that Dispose can remove the same delegate.
			this.scrollBar.Scroll += this.ScrollHandler;
			this.scrollBar.SmallChange = 1;
			this.SetScrollBarMetrics();
		}

		protected void FireOnTextChanged()
		{
			if (this.OnTextChanged != null)
			{
				this.OnTextChanged(this, EventArgs.Empty);
			}
		}

		/// <summary>
		/// Replaces selLength characters at selStart with the source text. For example, "abcdef",
		/// "XY", 2, 3 gives "abXYf".
		/// </summary>
		protected string InsertTextIntoText(string destText, string sourceText, int selStart, int selLength)
		{
			StringBuilder outStr = new StringBuilder(destText.Length + sourceText.Length);
			outStr.Append(destText,0,selStart);
			outStr.Append(sourceText);
			outStr.Append(destText,selStart + selLength,destText.Length - (selStart + selLength));
			return outStr.ToString();
		}

		protected void ResetScrollBarMetrics()
		{
			if (this.scrollBar == null)
			{
				this.CreateScrollBar();
			}
			else
			{
				this.SetScrollBarMetrics();
			}
		}

		protected void SetScrollBarMetrics()
		{
			// The range runs from 0 to the number of cells that do not fit. For example, 20
			// characters and 8 cells give 0 to 12. The bar is disabled when everything fits.
			this.scrollBar.Initialize(0, Math.Max(0, this.DisplayedTextLength - this.MaxVisibleCharacterCells), 1, this.MaxVisibleCharacterCells - 1);

			this.scrollBar.Value = this.ScrollPosition;

			this.scrollBar.Enabled = this.DisplayedTextLength > this.MaxVisibleCharacterCells;
		}

		protected void VerifyScrollPosition()
		{
			// Writes the field directly, with no scroll-bar update and no event. For example, 20
			// characters, 8 cells and position 15 give 12.
			if (this.DisplayedTextLength <= this.MaxVisibleCharacterCells)
			{
				this.scrollPosition = 0;
				return;
			}

			if ((this.DisplayedTextLength - this.scrollPosition) < this.MaxVisibleCharacterCells)
			{
				this.scrollPosition = this.DisplayedTextLength - this.MaxVisibleCharacterCells;
			}
		}

		protected ScrollEventHandler ScrollHandler
		{
			get
			{
				if (null == this.scrollHandler)
					this.scrollHandler = new ScrollEventHandler(this.OnScroll);

				return this.scrollHandler;
			}
		}

		protected void OnScroll(object sender, ScrollEventArgs args)
		{
			// Routes scroll-bar movement through the setter so the value is clamped and listeners
			// are notified.
			this.ScrollPosition = args.NewValue;
		}

		#endregion Methods
	}
}
