/*
 * Edits masked text one cell per display character. It clones the sections of an EditorWithMask,
 * flattens their display characters into one list, and writes each entered character into the cell
 * at the caret, but only if that cell is editable and accepts the character. Each section's Tag
 * holds its validation state: -1 means not yet checked, 1 means valid and 0 means invalid. Each
 * display character's Tag holds the index of its section, so an edit marks only its own section
 * for checking, and validation runs only when something asks for it. The sections and the prompt
 * and pad characters come from the objects passed to Initialize, so Initialize has to run before
 * the text or the selection is used. The selection length is forced to zero, and the caret is
 * steered onto editable cells.
 */
using System;
using System.Text;
using System.Drawing;
using System.Windows.Forms;
using System.Collections;
using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinMaskedEdit;

namespace Infragistics.Win.Ink
{
	using Infragistics.Win.UltraWinMaskedEdit;

	internal class MaskEditor : TextEditorBase
	{
		/// <summary>
		/// When set, the next change made through the Text setter skips the undo snapshot and
		/// leaves the redo stack alone. Undo and Redo set it just before they assign Text.
		/// </summary>
		bool				bypassUndoRedoUpdateOnTextSet = false;

		EditorWithMask		editorWithMask = null;
		/// <summary>
		/// Private clone of the mask's sections, which all edits change. Its Tags carry the
		/// validation state of each section.
		/// </summary>
		SectionsCollection	sectionsCollection = null;
		/// <summary>
		/// Display characters of every section in order, so an index in this list equals a
		/// character index in Text.
		/// </summary>
		ArrayList			displayChars = null;
		DisplayCharArrayList displayCharsArrayList = null;
		EmbeddableUIElementBase embeddableElement = null;
		/// <summary>
		/// '\0' means the value has not been fetched yet. The PromptChar and PadChar getters fill
		/// these from the owner on first use.
		/// </summary>
		char				promptChar = '\0';
		char				padChar = '\0';
		
		public MaskEditor(UltraPenInputPanelBase penInputPanel, int editAreaWidth) : base(penInputPanel, editAreaWidth)
		{
		}

		#region Base Overrides

		internal override Size CharacterCellSize
		{
			// Glyph size plus fixed padding plus the spacing between cells. For example, a 10x16
			// glyph gives a cell 22 pixels wide plus the spacing, and 35 pixels high.
			get{return new Size(this.CharacterSize.Width + 12 + MaskCharacterCellUIElement.INTERCELL_SPACING, this.CharacterSize.Height + 19);} 
		}

		internal override int DisplayedTextLength
		{
			get {return this.Text.Length;}
		}

		internal override string SelText
		{
			// The selection length is always zero, so the selected text is the single character at
			// the caret, or empty past the end.
			get {return this.GetCharacterAt(this.SelStart);}
			// Only the first character of the value is used, and an empty value clears the cell.
			// On success the caret moves one cell right through EditNewSelStart. If no editable
			// cell lies to the right, it settles back on the nearest editable cell to the left.
			set
			{
				bool inputSuccess = false;
				if (value.Length < 1)
				{
					inputSuccess = this.UpdateDisplayCharText('\0', this.SelStart);
				}
				else
				{
					inputSuccess = this.UpdateDisplayCharText(value.ToCharArray()[0], this.SelStart);
				}

				if (inputSuccess)
				{
					this.SetSelection(this.SelStart + 1, 0);
					this.EnsureInsertionPointInView();
				}
			}
		}

		#endregion Base Overrides

		#region Properties

		private DisplayCharArrayList DisplayChars
		{
			// Built on first read from the current sections. The capacity of three per section is
			// only an initial size.
			get 
			{
				if (this.displayCharsArrayList == null)
				{
					if (this.displayChars == null)
					{
						this.displayChars = new ArrayList(this.SectionsCollection.Count * 3);
						foreach(SectionBase section in this.SectionsCollection)
							foreach(DisplayCharBase displayChar in section.DisplayChars)
								this.displayChars.Add(displayChar);
					}
					
					this.displayCharsArrayList = new DisplayCharArrayList(this.displayChars);
				}
				return this.displayCharsArrayList;
			}
			// Only null is acted on: it drops both the wrapper and the list, so the next read
			// rebuilds them from the sections. Any other value is ignored.
			set
			{
				if (value == null)
				{
					if (this.displayCharsArrayList != null)
					{
						this.displayCharsArrayList = null;
					}
					if (this.displayChars != null)
					{
						this.displayChars.Clear();
						this.displayChars = null;
					}
				}
			}
		}

		private char PadChar
		{
			get
			{
				// The owner is asked once and the answer is cached. A '\0' answer leaves the cache
				// empty, so the owner is asked again on the next read.
				if (this.padChar == '\0')
				{
					this.embeddableElement.Owner.GetPadChar(this.embeddableElement.OwnerContext, out this.padChar);
				}
				return this.padChar;
			}
		}

		private char PromptChar
		{
			get
			{
				if (this.promptChar == '\0')
				{
					this.embeddableElement.Owner.GetPromptChar(this.embeddableElement.OwnerContext, out this.promptChar);
				}
				return this.promptChar;
			}
		}

		private SectionsCollection	SectionsCollection
		{
			// Stays null until Initialize supplies the mask editor. On first use every display
			// character is tagged with its section index j, and every section starts at -1,
			// meaning not yet validated.
			get
			{
				if (this.sectionsCollection == null && this.editorWithMask != null)
				{
					this.sectionsCollection = this.editorWithMask.Sections.Clone();

					for (int j = 0; j < sectionsCollection.Count; j++)
					{
						for(int i = 0; i < sectionsCollection[j].DisplayChars.Count; i++)
						{
							this.sectionsCollection[j].DisplayChars[i].Tag = (object)j;
						}

						this.SectionsCollection[j].Tag = (object)-1;
					}
				}
				return this.sectionsCollection;
			}
		}

		internal override int SelLength
		{
			get
			{
				return base.SelLength;
			}
			// The value is ignored, and the base length is always set to 0.
			set
			{
				base.SelLength = 0;
			}
		}

		/// <summary>
		/// Same as Text, except empty cells show the prompt character instead of a space. Section
		/// validation is run against this form.
		/// </summary>
		private string TextWithPromptChars
		{
			get
			{
				StringBuilder returnValue = new StringBuilder(this.DisplayChars.Count);
				for(int i = 0; i < this.DisplayChars.Count; i++)
				{
					if (this.DisplayChars[i].Char == '\0')
					{
						returnValue.Append(this.PromptChar);
					}
					else
					{
						returnValue.Append(this.DisplayChars[i].Char);
					}
				}

				return returnValue.ToString();
			}
		}

		#endregion Properties

		#region Methods

		/// <summary>
		/// Used after the whole text is replaced, so every section is validated again the next time
		/// it is queried.
		/// </summary>
		private void SetAllSectionsNeedValidation()
		{
			foreach(SectionBase section in this.SectionsCollection)
			{
				section.Tag = -1;
			}
		}

		private void SetSpecificSectionNeedsValidation(int sectionIndex)
		{
			if (sectionIndex < 0 || sectionIndex >= this.SectionsCollection.Count)
			{
				return;
			}

			this.SectionsCollection[sectionIndex].Tag = -1;
		}

		/// <summary>
		/// Adds up section lengths to find where the target section starts. For example, with
		/// sections of lengths 3, 2 and 4, index 2 starts at 5 and takes 4 characters. An index out
		/// of range changes nothing.
		/// </summary>
		private void ValidateSection(int sectionIndex)
		{
			int startIndex = 0;
			int cursor = 0;
			while (cursor < this.SectionsCollection.Count)
			{
				SectionBase section = this.SectionsCollection[cursor];
				if (cursor == sectionIndex )
				{
					string sectionText = this.TextWithPromptChars.Substring(startIndex, section.DisplayChars.Count);
					// The section text is passed by ref, but any change the section makes to it is
					// dropped with the local copy.
					if (section.ValidateString(ref sectionText))
					{
						section.Tag = 1;
					}
					else
					{
						section.Tag = 0;
					}
					return;
				}
				startIndex = startIndex + section.DisplayChars.Count;
				cursor++;
			}
		}


		internal override string Text
		{
			// Empty cells read as spaces, so the length of Text always equals the number of
			// display characters.
			get {
				StringBuilder returnValue = new StringBuilder(this.DisplayChars.Count);
				for(int i = 0; i < this.DisplayChars.Count; i++)
				{
					if (this.DisplayChars[i].Char == '\0')
					{
						returnValue.Append(' ');
					}
					else
					{
						returnValue.Append(this.DisplayChars[i].Char);
					}
				}
				
				return returnValue.ToString();
			}
			set 
			{
				// The comparison is case-sensitive, and nothing happens when the text is
				// unchanged. Otherwise the old text and selection are pushed for undo, unless the
				// bypass flag is set.
				if (string.Compare(value, this.Text, false) != 0)			
				{		
					if (!this.bypassUndoRedoUpdateOnTextSet)
					{
						this.UndoStack.Push(new UndoData(this.Text,this.SelStart,this.SelLength));
						this.RedoStack.Clear();
					}
					else
					{
						this.bypassUndoRedoUpdateOnTextSet = false;
					}
					
					// Spreads the value over the sections using the prompt and pad characters. All
					// sections are then re-validated, and the caret is sent toward the end.
					EditorWithMask.SetText(this.SectionsCollection, value, this.PromptChar, this.PadChar);
					this.SetAllSectionsNeedValidation();
					this.SetSelection(this.Text.Length, 0);
					this.ResetScrollBarMetrics();
					this.FireOnTextChanged();
				}
			}
		}

		/// <summary>
		/// Finds the cell's section through its Tag, validates that section first if it is still
		/// -1, and reports whether it is valid.
		/// </summary>
		internal bool GetIsDisplayCharAtIndexValid(int characterIndex)
		{
			if (characterIndex < 0 || characterIndex >= this.DisplayChars.Count)
			{
				return false;
			}
			
			if ((int)this.SectionsCollection[(int)this.DisplayChars[characterIndex].Tag].Tag == -1)
			{
				this.ValidateSection((int)this.DisplayChars[characterIndex].Tag);
				return (int)this.SectionsCollection[(int)this.DisplayChars[characterIndex].Tag].Tag == 1;
			}

			return (int)this.SectionsCollection[(int)this.DisplayChars[characterIndex].Tag].Tag == 1;
		}

		internal override bool IsOkToCommitChanges
		{
			get
			{
				// Stops at the first invalid section, so any sections after it may stay
				// unvalidated.
				for (int i = 0; i < this.SectionsCollection.Count; i++)
				{
					if (((int)this.SectionsCollection[i].Tag) == -1)
					{
						ValidateSection(i);
					}

					if (((int)this.SectionsCollection[i].Tag) == 0)
					{
						return false;
					}
				}

				return true;
			}
		}

		internal DisplayCharBase GetDisplayCharAt(int characterIndex)
		{
			if (characterIndex< 0 || characterIndex >= this.DisplayChars.Count)
			{
				return null;
			}

			return this.DisplayChars[characterIndex];
		}

		internal bool IsDisplayCharEditable(int displayCharIndex)
		{
			if (displayCharIndex < 0 || displayCharIndex >= this.DisplayChars.Count)
			{
				return false;
			}

			return this.DisplayChars[displayCharIndex].IsEditable;
		}

		/// <summary>
		/// The single write path used by SelText and RemoveCharacterAt. It rejects indexes out of
		/// range, literal cells and characters that MatchChar refuses. '\0' always clears an
		/// editable cell. Only the owning section is marked for validation, and unlike the Text
		/// setter, nothing is pushed onto the undo stack.
		/// </summary>
		internal bool UpdateDisplayCharText(char newChar, int characterIndex)
		{
			if (characterIndex >= 0 && characterIndex < this.DisplayChars.Count)
			{
				if (this.DisplayChars[characterIndex].IsEditable)
				{
					if (newChar == '\0' || this.DisplayChars[characterIndex].MatchChar(newChar))
					{
						this.DisplayChars[characterIndex].Char = newChar;

						this.SectionsCollection[(int)this.DisplayChars[characterIndex].Tag].Tag = -1;
						this.FireOnTextChanged();
						return true;
					}
				}
			}
			return false;
		}

		#endregion Methods

		#region Base Overrides

		internal override string Redo()
		{
			if (this.RedoStack.Count > 0)
			{
				// The current state goes onto the undo stack before the popped state is applied,
				// so this step can itself be undone.
				this.UndoStack.Push(new UndoData(this.Text,this.SelStart, this.SelLength));

				UndoData redoData = this.RedoStack.Pop() as UndoData;

				/* set the flag to make sure we don't mess up the UndoStack when setting the text property */
				this.bypassUndoRedoUpdateOnTextSet = true;
				this.Text = redoData.Text;
				// The selection is restored after the text, because the Text setter moves the
				// caret toward the end.
				this.SetSelection(redoData.SelStart, redoData.SelLength);
				this.EnsureInsertionPointInView();
			}
			return this.Text;
		}

		internal override string Undo()
		{
			if (this.UndoStack.Count > 0)
			{
				// Mirrors Redo: the current state is pushed for redo, and the snapshot is applied
				// with the bypass flag set.
				this.RedoStack.Push(new UndoData(this.Text,this.SelStart, this.SelLength));
				UndoData undoData = this.UndoStack.Pop() as UndoData;

				/* set the flag to make sure we don't mess up the UndoStack when setting the text property */
				this.bypassUndoRedoUpdateOnTextSet = true;
				this.Text = undoData.Text;
				this.SetSelection(undoData.SelStart, undoData.SelLength);
				this.EnsureInsertionPointInView();
			}
			return this.Text;
		}

		protected override int EditNewSelLength(int newSelLength)
		{
			// always disallow setting the selection length in a masked context
			return 0;
		}

		/// <summary>
		/// Move selection start around to the various editable characters
		/// </summary>
		protected override int EditNewSelStart(int oldSelStart, int newSelStart)
		{
			// A non-editable target is first scanned in the direction of travel, then once the
			// other way. For example, with cells 0, 1 and 3 editable: moving right from 1 to 2
			// lands on 3, and moving left from 3 to 2 lands on 1. If no cell is found, the old
			// position is kept.
			if (this.IsDisplayCharEditable(newSelStart))
			{
				return newSelStart;
			}
			bool moveRight = newSelStart > oldSelStart;
			int offset = moveRight ? 1 : -1;
			int numberOfDirectionChanges = 0;

			while(numberOfDirectionChanges < 2)
			{
				int newStartIndex = newSelStart + offset;
				while(true)
				{
					if (this.IsDisplayCharEditable(newStartIndex))
					{
						return newStartIndex;
					}
					newStartIndex = newStartIndex + offset;
					if (offset > 0)
					{
						if (newStartIndex>= this.DisplayChars.Count)
						{
							break;
						}
					}
					else
					{
						if (newStartIndex < 0)
						{
							break;
						}
					}
				}
				numberOfDirectionChanges++;
				offset = offset * -1;	
			}

			return oldSelStart;
		}

		internal override int GetNextEditableCharacterIndex(int characterIndex)
		{
			// Skips literal cells. Returns -1 at or after the last cell, or when no editable cell
			// follows.
			if (characterIndex >= this.Text.Length - 1)
			{
				return -1;
			}
			for(int i = characterIndex + 1; i < this.DisplayChars.Count; i++)
			{
				if (this.DisplayChars[i].IsEditable)
				{
					return i;
				}
			}
			return -1;
		}

		internal override int GetPreviousEditableCharacterIndex(int characterIndex)
		{
			// Mirror of the forward search. Returns -1 at index 0 or when no editable cell
			// precedes.
			if (characterIndex < 1)
			{
				return -1;
			}
			for(int i = characterIndex - 1; i >= 0; i--)
			{
				if (this.DisplayChars[i].IsEditable)
				{
					return i;
				}
			}
			return -1;
		}

		internal override void Initialize(string text, EditorWithMask editorWithMask, EmbeddableUIElementBase embeddableElement)
		{
			// Drops every cached object so the new mask is picked up: the old section clone is
			// disposed, the flat list is cleared, and the prompt and pad characters are forgotten.
			this.editorWithMask = editorWithMask;
			this.embeddableElement = embeddableElement;		
			if (this.sectionsCollection != null)
			{
				this.sectionsCollection.Dispose();
				this.sectionsCollection = null;
			}
			this.DisplayChars = null;
			this.promptChar = '\0';
			this.padChar = '\0';

			if (this.PenInputPanel.UIElement != null)
			{
				UIElement maskAreaElement = this.PenInputPanel.UIElement.GetDescendant(typeof(MaskCharacterAreaUIElement));
				if (maskAreaElement != null)
				{
					((MaskCharacterAreaUIElement)maskAreaElement).DiscardInkObjects();
				}
			}

			// we have to do this first to make sure that the sections collection works
			if (string.Compare(text, this.editorWithMask.GetText(MaskMode.IncludeLiterals)) != 0)
			{
				// Reading SectionsCollection here creates the fresh clone, which is then filled
				// with the incoming text.
				EditorWithMask.SetText(this.SectionsCollection, text, PromptChar, PadChar);
			}

			this.SetSelection(0,0);
			// Stores the raw string in the base field, which this class's Text does not read,
			// moves the caret toward the end, and clears undo and redo.
			base.Initialize(text);
		}

		#endregion Base Overrides

		#region UndoData

		/// <summary>
		/// Snapshot of text and selection, set once in the constructor and read-only afterward.
		/// </summary>
		private class UndoData
		{
			internal UndoData (string text, int selStart, int selLength)
			{
				this.text = text;
				this.selStart = selStart;
				this.selLength = selLength;
			}

			string text = string.Empty;
			int		selStart = 0;
			int		selLength = 0;

			internal int SelLength
			{
				get {return this.selLength;}
			}

			internal int SelStart
			{
				get {return this.selStart;}
			}

			internal string Text
			{
				get {return this.text;}
			}


		}

		#endregion UndoData

		internal override string RemoveCharacterAt(int characterIndex)
		{
			// The cell is cleared to '\0' rather than shifting later characters left, and the
			// caret is placed on the cleared cell.
			if (this.UpdateDisplayCharText('\0',characterIndex))
			{
				this.SetSelection(characterIndex, 0);
				this.EnsureInsertionPointInView();
			}

			return this.Text;			
		}
	}
			

	#region DisplayCharArrayList

	/// <summary>
	/// Typed read-only view over the shared ArrayList. An item that is not a DisplayCharBase comes
	/// back null, and clearing the underlying list empties this view too.
	/// </summary>
	internal class DisplayCharArrayList
	{
		internal int Count
		{
			get {return this.displayCharArrayList.Count;}
		}

		internal DisplayCharArrayList(ArrayList displayCharArrayList)
		{
			this.displayCharArrayList = displayCharArrayList;
		}

		internal DisplayCharBase this[int index]
		{
			get {return this.displayCharArrayList[index] as DisplayCharBase;}
		}

		ArrayList displayCharArrayList = null;
	}

	#endregion DisplayCharArrayList
}
