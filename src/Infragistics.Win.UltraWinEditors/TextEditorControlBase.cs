namespace Infragistics.Win.UltraWinEditors
{
	using System;
	using System.ComponentModel;
	using System.Drawing;
	using System.Windows.Forms;
	using System.Globalization;
	using System.Security.Permissions;
	
	using Infragistics.Win;
	using Infragistics.Shared;


	/// <summary>
	/// TextEditorControlBase class.
	/// </summary>
	public abstract class TextEditorControlBase : EditorButtonControlBase, IProvidesEmbeddableEditor, ISupportInitialize

	{
		#region Constants

		private const UIElementBorderStyle defaultBorderStyle = UIElementBorderStyle.Default;
		private const EmbeddableElementDisplayStyle defaultDisplayStyle = EmbeddableElementDisplayStyle.Default;
		private const bool defaultAcceptsTab = false;
		private const bool defaultAcceptsReturn = false;
		private const bool defaultAutoSize = true;
		private const CharacterCasing defaultCharacterCasing = CharacterCasing.Normal;
		private const bool defaultHideSelection = true;
		/// <summary>
		/// The same as the default MaxLength of a Windows Forms TextBox.
		/// </summary>
		private const int defaultMaxLength = 32767;
		private const bool defaultReadOnly = false;
		private const bool defaultAlwaysInEditMode = false;
		private const bool defaultNullable = true;
		/// <summary>
		/// Extra height added to the measured text height during auto-sizing.
		/// </summary>
		internal const int defaultTextPadding = 4;

		#endregion Constants

        #region Base Class Overrides

        #region BackColor
        /// <summary>
        /// Gets/sets the background color for the control.
        /// </summary>
        [Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
		public override Color BackColor
		{
			get
			{
                return base.BackColor;
			}
			set
			{
                base.BackColor = value;			
				// The colour is mirrored into Appearance so that resolution, which reads
				// Appearance first, uses it. Reading Appearance creates the appearance holder.
				this.Appearance.BackColor = value;
			}
		}
		#endregion BackColor

		#region BackgroundImage
		/// <summary>
		/// Gets/sets the background image for the control.
		/// </summary>
		[Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
		public override Image BackgroundImage
		{
			get
			{
				return base.BackgroundImage;
			}
			set
			{
				base.BackgroundImage = value;
				this.Appearance.ImageBackground = value;
			}
		}
		#endregion BackgroundImage

		#region Font
		/// <summary>
		/// Gets/sets the font for the control.
		/// </summary>
		[Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
		public override Font Font
		{
			get
			{
				return base.Font;
			}
			set
			{
				base.Font = value;

				if (base.Font != null)
				{
					// Each font attribute is copied into FontData so that appearance resolution
					// and auto-sizing use the new font. Nothing is copied when the resulting font
					// is null.
					this.Appearance.FontData.Name = base.Font.Name;
					this.Appearance.FontData.SizeInPoints = base.Font.SizeInPoints;
					this.Appearance.FontData.Bold = base.Font.Bold ? DefaultableBoolean.True : DefaultableBoolean.False;
					this.Appearance.FontData.Italic = base.Font.Italic ? DefaultableBoolean.True : DefaultableBoolean.False;
					this.Appearance.FontData.Strikeout = base.Font.Strikeout ? DefaultableBoolean.True : DefaultableBoolean.False;
					this.Appearance.FontData.Underline = base.Font.Underline ? DefaultableBoolean.True : DefaultableBoolean.False;
				}
			}
		}
		#endregion Font

		#region ForeColor
		/// <summary>
		/// Gets/sets the foreground color for the control.
		/// </summary>
		[Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
		public override Color ForeColor
		{
			get
			{
				return base.ForeColor;
			}
			set
			{
				base.ForeColor = value;
				this.Appearance.ForeColor = value;
			}
		}
		#endregion ForeColor

		#region Cursor
		/// <summary>
		/// Gets/sets the cursor for the control.
		/// </summary>
		[Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
		public override Cursor Cursor
		{
			get
			{
				return base.Cursor;
			}
			set
			{
				base.Cursor = value;
				this.Appearance.Cursor = value;
			}
		}
		#endregion Cursor

		#region IsInputKey
        /// <summary>
        /// Determines if a key is an input key using the default control logic.
        /// </summary> 
        internal bool InternalIsInputKey(Keys keyData)
        {
            // Gives the editor access to the default Control decision, which the override below
            // replaces.
            return base.IsInputKey(keyData);
        }

        /// <summary>
        /// Determines if a key is an input key. This method is overriden
        /// to let the text area handle tab keystrokes.
        /// </summary> 
        protected override bool IsInputKey(Keys keyData)
		{
			// Tab and Shift+Tab are claimed as input keys so that they reach the editor's KeyDown.
			// OnEditorKeyDown then exits edit mode and moves focus itself, instead of the form's
			// dialog-key handling doing it.
			if (Keys.Tab == keyData || (Keys.Tab | Keys.Shift) == keyData)
				return true;

			// Every other key is decided by the editor, so arrow keys and the like reach it only
			// when it wants them.
			return ControlEditor.IsInputKey(keyData);
		}
		#endregion IsInputKey

        #region IsInputChar
        /// <summary>
        /// Determines if a key is an input character.
        /// </summary> 
        protected override bool IsInputChar(char charCode)
		{
			// Characters typed while the control key is held down are not input characters.
			//
			if ((Control.ModifierKeys & Keys.Control) == Keys.Control)
				return false;

			return true;
		}
		#endregion IsInputChar

		#region OnGotFocus
		/// <summary>
		/// Invoked when the control gets focus.
		/// </summary>
		/// <param name="e">Event arguments</param>
		protected override void OnGotFocus(EventArgs e)
		{
			base.OnGotFocus(e);

			// Set by the Tab handling in OnEditorKeyDown while focus is returned to this control
			// only to process the key as a dialog key. It keeps that focus change from entering
			// edit mode.
			if (this.dontEnterEditModeOnFocus)
				return;

            // Exiting edit mode inside OnLeave can move focus back to this control. Without this
            // guard, that focus change would re-enter edit mode in the middle of leaving.
            if (methodInProgressFlags.inOnLeave)
                return;

            if ( ! this.ControlEditor.IsInEditMode)
            {
                EmbeddableUIElementBase editorElement = 
                    this.ControlUIElement.GetDescendant(typeof(EmbeddableUIElementBase)) as EmbeddableUIElementBase;

                if (editorElement != null)
                    this.ControlEditor.EnterEditMode(editorElement);

                // Edit mode was just entered. If the editor could take focus but still does not
                // have it, edit mode is left again, so the control does not stay in edit mode
                // without keyboard focus.
                if (this.ControlEditor.CanFocus && !ControlEditor.Focused)
                {
                    ControlEditor.ExitEditMode(true, true);
                }
            }
            else
            if (ControlEditor.CanFocus && !ControlEditor.Focused)
                ControlEditor.Focus();
		}
		#endregion OnGotFocus

		#region OnLeave
		/// <summary>
		/// Invoked when the control loses focus.
		/// </summary>
		/// <param name="e">Event arguments</param>
		protected override void OnLeave(EventArgs e)
		{
            // Re-entrancy guard. Exiting edit mode can raise focus changes that call OnLeave again
            // before this call has finished.
            if (methodInProgressFlags.inOnLeave)
                return;

            try
            {
                methodInProgressFlags.inOnLeave = true;

                // exit from edit mode, if we still are in it
                if (this.ControlEditor.IsInEditMode && this.alwaysInEditMode == false)
                    this.ControlEditor.ExitEditMode(true, true);

                // The child elements are rebuilt so the non-edit display reflects the value that
                // edit mode just committed.
                this.ControlUIElement.DirtyChildElements(true);

                base.OnLeave(e);
            }
			finally
            {
                // The flag is cleared in finally so an exception from ExitEditMode or a Leave
                // handler cannot leave OnLeave and OnGotFocus permanently disabled.
                methodInProgressFlags.inOnLeave = false;
            }
		}
		#endregion OnLeave

        #region OnEnter
        /// <summary>
        /// Called when the control is entered and handles entering edit mode.
        /// </summary>
        /// <param name="e">EventArgs object instance.</param>
        protected override void OnEnter(EventArgs e)
        {
            // Re-entrancy guard, because entering edit mode moves focus to the editor and can
            // raise Enter again.
            if (this.methodInProgressFlags.inOnEnter)
                return;

            try
            {
                this.methodInProgressFlags.inOnEnter = true;

                base.OnEnter(e);

                if (this.dontEnterEditModeOnFocus)
                    return;

                // The child elements are dirtied and verified first so that GetDescendant below
                // can find the editor element.
                this.ControlUIElement.DirtyChildElements(true);
                this.ControlUIElement.VerifyChildElements(true);
                // If verifying still produced no child elements, a synchronous paint is forced so
                // they are created before the lookup.
                if (this.ControlUIElement.ChildElements.Count == 0)
                    this.Update();

                EmbeddableUIElementBase editorElement = this.ControlUIElement.GetDescendant(typeof(EmbeddableUIElementBase)) as EmbeddableUIElementBase;
                if (editorElement != null)
                {
                    // The editor element can be missing, for example while the control has no
                    // size. Edit mode is only entered when it exists.
                    if (!this.ControlEditor.IsInEditMode)
                        this.ControlEditor.EnterEditMode(editorElement);
                }
            }
            finally
            {
                this.methodInProgressFlags.inOnEnter = false;
            }
        }
        #endregion OnEnter

		#region OnSizeChanged
		/// <summary>
		/// Raises the SizeChanged event.
		/// </summary>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected override void OnSizeChanged(EventArgs e)
		{
			base.OnSizeChanged(e);

			AutoSizeControl();
		}
		#endregion OnSizeChanged

		#region OnValidating
		/// <summary>
		/// Raises the Validating Event
		/// </summary>
		/// <param name="e">An System.ComponentModel.CancelEventArgs that contains the Event data</param>
		protected override void OnValidating(CancelEventArgs e)
		{
			base.OnValidating (e);

			// When validation is cancelled, the user is put back into the editor to correct the
			// text. Edit mode is entered with focus if it had been left; otherwise the editor's
			// text box is only refocused.
			if ( e.Cancel)
			{
				if ( this.ControlEditor.IsInEditMode == false )
					this.EnterEditMode( true );
				else
					this.ControlEditor.Focus();
			}

		}
		#endregion OnValidating

		#endregion Base Class Overrides

		#region Constructors

		/// <summary>
		/// TextEditorControlBase constructor.
		/// </summary>
		protected TextEditorControlBase()
		{
			// The owner is created before anything else, because editors created later, including
			// the clone in ProvidedEditor, are tied to Owner. CreateOwner is abstract and runs
			// here, inside the base constructor, before the derived class's constructor body.
			this.embeddableOwner = this.CreateOwner();

			((EmbeddableEditorBase)this.ControlEditor).ValueChanged += this.ValueChangedEventHandler;
            ((EmbeddableEditorBase)this.ControlEditor).BeforeEnterEditMode += this.BeforeEnterEditModeEventHandler;
            ((EmbeddableEditorBase)this.ControlEditor).BeforeExitEditMode += this.BeforeExitEditModeEventHandler;
            ((EmbeddableEditorBase)this.ControlEditor).AfterEnterEditMode += this.AfterEnterEditModeEventHandler;
            ((EmbeddableEditorBase)this.ControlEditor).AfterExitEditMode += this.AfterExitEditModeEventHandler;
            ((EmbeddableEditorBase)this.ControlEditor).KeyDown += this.EditorKeyDownEventHandler;
			((EmbeddableEditorBase)this.ControlEditor).KeyPress += this.EditorKeyPressEventHandler;
			((EmbeddableEditorBase)this.ControlEditor).KeyUp += this.EditorKeyUpEventHandler;
        }

		#endregion Constructors

		#region Properties

		#region Internal Properties

		#region ControlEditor
		internal EditorWithText ControlEditor
		{
			get
			{
				// While the control is disposing, a missing editor is not created, so this
				// property can return null then. The editor is created lazily once and reused
				// afterwards.
				if ( this.controlEditor == null && !this.Disposing)
				{
					this.controlEditor = this.CreateEditorWithText();

                    // The length limit is instead applied to the text box directly through the
                    // MaxLength setter, and only while in edit mode.
                    this.controlEditor.ValidateMaxLength = false;
					// The OnEditorCreated should get called as soon as the editor gets created.
					//
					this.OnEditorCreated(this.controlEditor, true);
				}

				return this.controlEditor;
			}
		}
		#endregion ControlEditor

		#region ProvidedEditor
		internal EditorWithText ProvidedEditor
		{
			get
			{
				// Do not return disposed editor.
				if (this.Disposing)
					return null;

				if (this.providedEditor == null)
				{
					// Create a clone of the editor so they don't share values.
					this.providedEditor = ((EmbeddableEditorBase) this.ControlEditor).Clone(this.Owner) as EditorWithText;
					this.OnEditorCreated(this.providedEditor, false);
				}

				return this.providedEditor;
			}
		}
		#endregion ProvidedEditor

		#region BorderStyleResolved
		internal UIElementBorderStyle BorderStyleResolved
		{
			get
			{
				// Default is shown as Inset. Serialization and Reset still compare against the
				// unresolved Default value.
				if (this.borderStyle == UIElementBorderStyle.Default)
					return UIElementBorderStyle.Inset;
				else
					return this.borderStyle;
			}
		}
		#endregion BorderStyleResolved

		#region Owner
		internal EmbeddableEditorOwnerBase Owner
		{
			get
			{
				// Normally already set by the constructor. This lazy path is only a fallback.
				if (this.embeddableOwner == null)
				{
					this.embeddableOwner = this.CreateOwner();
				}

				return this.embeddableOwner;
			}
		}
		#endregion Owner

		#region BypassMouseHandling
		internal bool BypassMouseHandling
		{
			get
			{
				return this.bypassMouseHandlingValue;
			}
		}
		#endregion BypassMouseHandling

		#endregion Internal Properties

		#region Public Properties

		#region BorderStyle

		/// <summary>
		/// Gets/sets the border for the object.
		/// </summary>
		[LocalizedDescription("LD_UltraTextEditor_P_BorderStyle")]
		[LocalizedCategory("LC_Appearance")]
		public UIElementBorderStyle BorderStyle
		{
			get
			{
				return this.borderStyle;
			}
			set
			{
				if (value != this.borderStyle)
				{
					this.borderStyle = value;

					// The border width changes the layout, so the children are rebuilt. The
					// resolved border also feeds the auto-size height.
					this.ControlUIElement.DirtyChildElements(true);

					this.NotifyPropChange(PropertyID.BorderStyle);
				}
			}
		}
		#endregion BorderStyle

		#region DisplayStyle

		/// <summary>
		/// Returns or sets a value that determines the rendering style of the embeddable element.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraTextEditor_P_DisplayStyle")]
        public EmbeddableElementDisplayStyle DisplayStyle
		{
			get
			{
				return this.displayStyle;
			}
			set
			{
				if (value != this.displayStyle)
				{
					this.displayStyle = value;

					this.ControlUIElement.DirtyChildElements(true);

					this.NotifyPropChange(PropertyID.DisplayStyle);
				}
			}
		}
		#endregion DisplayStyle

		#region AutoSize

		/// <summary>
		/// Get or set whether the control should be automatically resized to fit its contents
		/// </summary>
		[LocalizedDescription("LD_UltraTextEditor_P_AutoSize")]
		[LocalizedCategory("LC_Behavior")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)] 	
		public bool AutoSize
		{
			get
			{
				return this.autoSize;
			}
			set
			{
				if (value != this.autoSize)
				{
					this.autoSize = value;

					// Turning the flag on refits the height at once. Turning it off keeps the
					// current height.
					this.AutoSizeControl();

					this.NotifyPropChange(PropertyID.AutoSize);
				}
			}
		}
		#endregion AutoSize

        #region CanUndo
        /// <summary>
        /// Indicates if control performed a user action (if so, call to Undo can undo it).
        /// </summary>
        /// <returns>true if can undo, otherwise false.</returns>
        public bool CanUndo()
		{
			return this.ControlEditor.TextBox.CanUndo;
		}
		#endregion CanUndo

		#region Character Casing

		/// <summary>
		/// Gets/sets the character casing. You can use this property
		/// to allow the text control automatically display the in
		/// the upper or lower casing when typed in.
		/// </summary>
		/// <value>Values: normal/upper/lower</value>
		[LocalizedDescription("LD_UltraTextEditor_P_CharacterCasing")]
		[LocalizedCategory("LC_Behavior")]
		public CharacterCasing CharacterCasing
		{
			set
			{
				if (value != this.characterCasing)
				{
					this.characterCasing = value;

					this.NotifyPropChange(PropertyID.CharacterCasing);

					// Outside edit mode the new casing is applied when text is displayed. The Text
					// getter upper- or lower-cases the cached value.
					if (this.ControlEditor.IsInEditMode)
						this.ControlEditor.TextBox.CharacterCasing = value;
					else
						this.ControlUIElement.DirtyChildElements();
				}
			}
			get
			{
				return this.characterCasing;
			}
		}

		#endregion CharacterCasing

		#region MaxLength

		/// <summary>
		/// Gets/sets the maximum number of characters that can be entered into the control.
		/// </summary>
		[LocalizedDescription("LD_UltraTextEditor_P_MaxLength")]
		[LocalizedCategory("LC_Behavior")]
		public int MaxLength
		{
			get
			{
				return this.maxLength;
			}
			set
			{
				if (value != this.maxLength)
				{
					// The check runs only when the value differs from the current one. A negative
					// value throws and leaves the stored length unchanged.
					if (value < 0)
						throw new ArgumentException(SR.GetString("LER_TextEditorControlBase_MaxLength_Exception"), "MaxLength");

					this.maxLength = value;

					this.NotifyPropChange(PropertyID.MaxLength);

					// Outside edit mode the text box is not touched. Its MaxLength is left to
					// whatever applies the stored value when edit mode is entered.
					if (this.ControlEditor.IsInEditMode)
						this.ControlEditor.TextBox.MaxLength = value;
				}
			}
		}

		#endregion MaxLength

		#region NullText

		/// <summary>
		/// Gets/sets the text that is used when the control has no value.
		/// </summary>
		[LocalizedDescription("LD_UltraTextEditor_P_NullText")]
		[LocalizedCategory("LC_Appearance")]
		public string NullText
		{
			get
			{
				return this.nullTextValue;
			}
			set
			{
				if (value != this.nullTextValue)
				{
					this.nullTextValue = value;

					this.NotifyPropChange(PropertyID.NullText);
				}
			}
		}

		#endregion NullText

		#region ReadOnly

		/// <summary>
		/// Gets/sets whether the user is allowed to edit the content of the control.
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
				if (value != this.readOnly)
				{
					this.readOnly = value;

					this.NotifyPropChange(PropertyID.ReadOnly);

					if (this.ControlEditor.IsInEditMode)
						this.ControlEditor.TextBox.ReadOnly = value;
				}
			}
		}

		#endregion ReadOnly

		#region SelectedText

		/// <summary>
		/// Gets/sets the currently selected text.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public string SelectedText
		{
			get
			{
				return this.ControlEditor.SelectedText;
			}
			set
			{
				if (value != this.ControlEditor.SelectedText)
				{
					this.ControlEditor.SelectedText = value;

					this.NotifyPropChange(PropertyID.SelectedText);
				}
			}
		}

		#endregion SelectedText

		#region SelectionStart

		/// <summary>
		/// Gets/sets the starting point of the selected text.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public int SelectionStart
		{
			get
			{
				return this.ControlEditor.SelectionStart;
			}
			set
			{
				// Negative values are ignored without an error, and so are values equal to the
				// current one. In both cases no notification is raised.
				if (value != this.ControlEditor.SelectionStart && value >= 0)
				{
					this.ControlEditor.SelectionStart = value;

					this.NotifyPropChange(PropertyID.SelectionStart);
				}
			}
		}

		#endregion SelectionStart

		#region SelectionLength

		/// <summary>
		/// Gets/sets the number of selected characters.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public int SelectionLength
		{
			get
			{
				return this.ControlEditor.SelectionLength;
			}
			set
			{
				// Same rule as SelectionStart: negative or unchanged lengths are ignored without
				// notification.
				if (value != this.ControlEditor.SelectionLength && value >= 0)
				{
					this.ControlEditor.SelectionLength = value;

					this.NotifyPropChange(PropertyID.SelectionLength);
				}
			}
		}

		#endregion SelectionLength

		#region HideSelection

		/// <summary>
		/// Gets/sets the Hide selection of the text.
		/// </summary>		
		[LocalizedDescription("LD_UltraTextEditor_P_HideSelection")]
		[LocalizedCategory("LC_Appearance")]
		public bool HideSelection
		{
			set
			{
				if (value != this.hideSelection)
				{
					this.hideSelection = value;

					// The text box only exists in edit mode. Outside it, the dirtied elements pick
					// up the flag when they are redrawn.
					if (this.ControlEditor.IsInEditMode)
						this.ControlEditor.TextBox.HideSelection = value;

					this.ControlUIElement.DirtyChildElements(true);

					this.NotifyPropChange(PropertyID.HideSelection);
				}
			}
			get
			{
				return this.hideSelection;
			}
		}

		#endregion Hide Selection

		#region Modified

		/// <summary>
		/// Gets/sets whether the text of the control has been modified by the user.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual bool Modified
		{
			get
			{
				return this.modified;
			}
			set
			{
				if (value != this.modified)
				{
					this.modified = value;

					this.NotifyPropChange(PropertyID.Modified);
				}
			}
		}

		#endregion Modified

		#region Text

		/// <summary>
		/// Gets/sets the text of the control.
		/// </summary>
		[LocalizedDescription("LD_UltraTextEditor_P_Text")]
		[Bindable(true)]
		[LocalizedCategory("LC_Data")]
		public override string Text
		{
			get
			{
				// Outside edit mode, and while edit mode is still being entered, the cached text
				// is the source of truth. The editor's value is not read yet.
				if (!this.ControlEditor.IsInEditMode || this.ControlEditor.IsEnteringEditMode)
				{
					// A null cache is replaced by NullText and stored, so afterwards the getter
					// returns NullText until the text is set again.
					if (this.textValue == null)
						this.textValue = this.NullText;
					else if (this.CharacterCasing == CharacterCasing.Upper)
						this.textValue = this.textValue.ToUpper(CultureInfo.CurrentCulture);
					else if (this.CharacterCasing == CharacterCasing.Lower)
						this.textValue = this.textValue.ToLower(CultureInfo.CurrentCulture);

					return this.textValue;
				}

				// In edit mode a non-null editor value replaces the cache. A null editor value
				// falls through, and the cached text or NullText is used.
				if (this.ControlEditor.Value != null)
				{
					this.textValue = this.ControlEditor.Value.ToString();
					return this.textValue;
				}

				if (this.textValue == null)
					this.textValue = this.NullText;

				return this.textValue;
			}
			set
			{
				// Setting the same reference or an equal string does nothing at all. No events are
				// raised and Modified stays unchanged.
				if (value == this.textValue)
					return;

				try
				{
					// Outside edit mode no editor value changes, so ValueChanged and TextChanged
					// are raised here directly after the cache is updated.
					if (!this.ControlEditor.IsInEditMode)
					{
						this.textValue = value;

						this.ControlUIElement.DirtyChildElements(true);

						this.NotifyPropChange(PropertyID.Text);

						this.FireValueChanged(new EventArgs());

						base.OnTextChanged(new EventArgs());
						return;
					}

					this.textValue = value;

					// In edit mode the value goes to the editor as well. ValueChanged is not
					// raised from this path directly.
					this.ControlEditor.Value = value;

					this.ControlUIElement.DirtyChildElements(true);

					this.NotifyPropChange(PropertyID.Text);

					base.OnTextChanged(new EventArgs());
				}
				finally
				{
					// A programmatic set always clears Modified, even when a step above throws.
					// Modified therefore only reflects changes made through the editor.
					this.Modified = false;
				}
			}
		}

		#endregion Text

		#region TextLength

		/// <summary>
		/// Gets the length of the text in the control.
		/// </summary>
		[Browsable(false)]
		public int TextLength
		{
			get
			{
				// While editing, the length of the text being typed is used, which can differ from
				// the cached Text.
				if (this.ControlEditor.IsInEditMode)
				{
					string editText = this.ControlEditor.CurrentEditText;

					// A null edit text counts as length 0.
					return editText == null ? 0 : editText.Length;
				}

				string text = this.Text;

				return text == null ? 0 : text.Length;
			}
		}

		#endregion TextLength

		#region Image List

		/// <summary>
		/// Gets/sets an image list to display an image in it.
		/// </summary>
		[LocalizedDescription("LD_UltraTextEditor_P_ImageList")]
		[LocalizedCategory("LC_Appearance")]
		public ImageList ImageList
		{
			get
			{
				return this.imageList;
			}
			set
			{
				if (value != this.imageList)
				{
					this.imageList = value;
					// We need to be calling the dirty child elements when we set the image list.
					//
					this.ControlUIElement.DirtyChildElements(true);

					this.NotifyPropChange(PropertyID.Text);
				}
			}
		}
		#endregion Image List

		#region AlwaysInEditMode

		/// <summary>
		/// Gets or sets whether the control stays in edit mode at all times.
		/// </summary>
		public bool AlwaysInEditMode
		{
			get
			{
				return this.alwaysInEditMode;
			}
			set
			{
				if ( this.alwaysInEditMode != value )
				{
					this.alwaysInEditMode = value;

					this.NotifyPropChange( PropertyID.AlwaysInEditMode );

					// Turning the flag on enters edit mode at once without taking focus. Turning
					// it off leaves the current mode as it is.
					if ( this.alwaysInEditMode )
						this.EnterEditMode( false );
				}
			}
		}
		#endregion // AlwaysInEditMode

		#region DefaultSize
        /// <summary>
        /// Returns the default size for the control.
        /// </summary>
        [Browsable(false)]
        protected override Size DefaultSize
		{
			get
			{
                return new Size(TextEditorControlBase.defaultTextBasedControlWidth, TextEditorControlBase.defaultTextBasedControlHeight);
			}
		}

		#endregion DefaultSize

        #region ImageTransparentColor
        /// <summary>
        /// Gets/sets the transparent color for the image.
        /// </summary>
        [LocalizedDescription("LD_UltraTextEditor_P_ImageTransparentColor")]
        [LocalizedCategory("LC_Appearance")]
        public System.Drawing.Color ImageTransparentColor
		{
			get
			{
				return this.transparentColor;
			}
			set
			{
				if (value != this.transparentColor )
				{
					this.transparentColor = value;

					this.ControlUIElement.DirtyChildElements(true);

					this.NotifyPropChange(PropertyID.ImageTransparentColor);
				}
			}
		}
		#endregion ImageTransparentColor

		#region Nullable
        /// <summary>
		/// Gets/sets if the control allows nulls.  
		/// </summary>
        [LocalizedDescription("LD_UltraTextEditor_P_Nullable")]
        [LocalizedCategory("LC_Behavior")]
        public bool Nullable
		{
			get
			{
				return this.nullable;
			}
			set
			{
				if ( value != this.nullable )
				{
					this.nullable = value;

					this.ControlUIElement.DirtyChildElements(true);

					this.NotifyPropChange(PropertyID.Nullable);
				}
			}
		}
		#endregion Nullable

		#region IsInEditMode

		/// <summary>
		/// Gets a value indicating if the editor is in edit mode.
		/// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool IsInEditMode
		{
			get
			{
                // Calling IsInEditMode in design mode should result in a false being returned.
                //
                if ( this.IsDesignMode )
                    return false;

                // ControlEditor is null only while disposing before an editor was created.
                return this.ControlEditor != null && this.ControlEditor.IsInEditMode;
			}
		}
		#endregion IsInEditMode

		#region IsDesignMode
		internal bool IsDesignMode
		{
			get
			{
				return this.DesignMode;
			}
		}		
		#endregion IsDesignMode

		#region Editor
		/// <summary>
		/// The EmbeddableEditorBase object that embeddable text area control delegates the calls to.
		/// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual EmbeddableEditorBase Editor
		{
			get
			{
				return this.ControlEditor;
			}
		}
		#endregion // Editor

		#region IProvidesEmbeddableEditor.Editor
		EmbeddableEditorBase IProvidesEmbeddableEditor.Editor
		{
			get
			{
				// Outside hosts get the cloned editor. The control itself keeps using
				// ControlEditor.
				return this.ProvidedEditor;
			}
		}
		#endregion IProvidesEmbeddableEditor.Editor

		#endregion Public Properties

		#region UI Element

		#region GetControlUIElement
		internal UIElement GetControlUIElement()
		{
			return this.ControlUIElement;
		}
		#endregion GetControlUIElement

		#endregion UI Element

		#endregion Properties

		#region Methods		

		#region Public Methods

		#region ISupportInitialize Interface

		void ISupportInitialize.BeginInit()
		{
			// The flag is raised before OnBeginInit and lowered only after OnEndInit, so overrides
			// of both see isInitializing as true.
			this.isInitializing = true;
			this.OnBeginInit();
		}

		void ISupportInitialize.EndInit()
		{
			this.OnEndInit();
			this.isInitializing = false;
		}

		#endregion

		#region OnBeginInit
		/// <summary>
		/// Called when the object is created.
		/// </summary>
		protected virtual void OnBeginInit()
		{
		}
		#endregion OnBeginInit

		#region OnEndInit
		/// <summary>
		/// Called when the object is initialized.
		/// </summary>
		protected virtual void OnEndInit()
		{
		}
		#endregion OnEndInit

		#region OnCreateControl
		/// <summary>
		/// OnCreateControl.
		/// </summary>
        protected override void OnCreateControl()
        {
            base.OnCreateControl();
            // Property-change handling is hooked only once the control exists. Dispose removes the
            // same cached delegate.
            this.PropertyChanged += this.PropertyChangedHandler;

            // The first real sizing happens here, because the font and the borders are only
            // reliable once the control is created.
            if (this.AutoSize)
            {
                this.AutoSizeControl();
            }

            // GetParentForm returns null when there is no form yet or the lookup fails. In that
            // case no activation handlers are added.
            Form parentForm = GetParentForm(this);
            if (parentForm != null)
            {
                parentForm.Activated += new EventHandler(this.OnFormActivate);
                parentForm.Deactivate += new EventHandler(this.OnFormDeactivate);
            }
        }
        #endregion OnCreateControl

		#region Dispose
		/// <summary>
		/// If overridden in a derived class, releases the unmanaged resources used by the <see cref="TextEditorControlBase"/> and optionally releases the managed resources.
		/// </summary>
		/// <param name="disposing"><b>true</b> to release both managed and unmanaged resources; <b>false</b> to release only unmanaged resources.</param>		
		protected override void Dispose(bool disposing)
		{
			if( disposing )
			{
                // The form handlers are removed through new delegates. Removal matches them by
                // target and method, so they still come off.
                Form parentForm = GetParentForm(this);
                if (parentForm != null)
                {
                    parentForm.Activated -= new EventHandler(this.OnFormActivate);
                    parentForm.Deactivate -= new EventHandler(this.OnFormDeactivate);
                }

				// Only an editor that was actually created is disposed. The property is not read
				// here, so no editor is created during disposal.
				if (this.controlEditor != null && !this.controlEditor.Disposed)
					this.controlEditor.Dispose();

				if (!this.ControlUIElement.Disposed)
					this.ControlUIElement.Dispose();

                this.PropertyChanged -= this.PropertyChangedHandler;				

				// base.Dispose is called only on the disposing path. A finalizer-path call does
				// nothing in this override.
				base.Dispose( disposing );
			}
		}
		#endregion Dispose
		
		#region OnPaint
		/// <summary>
		/// Raises the Paint event.
		/// </summary>
		/// <param name="e">A System.Windows.Forms.PaintEventArgs that contains the event data.</param>
		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint (e);

			// Only force edit mode on the first paint so that repeated painting
			// doesn't cause edit mode to be re-entered.
			//
			if ( this.firstDraw)
			{
				this.firstDraw = false;

				if (AlwaysInEditMode && null != this.ControlEditor && !this.ControlEditor.IsInEditMode)
					this.EnterEditMode(false);
			}
		}
		#endregion OnPaint

		#region AppendText
		/// <summary>
		/// Adds the specified text to the current text of the control.
		/// </summary>
		/// <param name="text">The text to append to the current text.</param>	
		public void AppendText( string text )
		{
			// A null or empty argument returns at once, so Text, Modified and the change events
			// are left untouched.
			if (text == null || text.Length == 0)
				return;

			// The compound assignment already writes the combined text through the Text setter
			// before truncation. The truncated result is then written by the second assignment
			// below. For example, with MaxLength 5, Text "abc" and text "def", "abcdef" is stored
			// first and "abcde" second.
			string resultText = this.Text == null ? text : (this.Text += text);

			// The combined text must not exceed the value of the MaxLength property.
			//
			if (resultText.Length > this.MaxLength)
				resultText = resultText.Substring(0, this.MaxLength);

			// need to do this through the Text property so that we keep everybody in synch
			this.Text = resultText;
		}
		#endregion AppendText

		#region Clear
		/// <summary>
		/// Clears the contents of the text box.
		/// </summary>	
		public void Clear()
		{
			// The cached text is cleared through Text, which also resets Modified. In edit mode
			// the visible text box is then cleared as well.
			this.Text = string.Empty;

			if ( this.ControlEditor.IsInEditMode )
			{
				this.ControlEditor.TextBox.Clear();
			}
		}
		#endregion Clear

        #region ClearUndo
        /// <summary>
        /// Clears information about most recent operation from the undo buffer. 
        /// </summary>
        public void ClearUndo()
        {
			// These text-box operations act on the editor's text box whether or not edit mode is
			// active.
			this.ControlEditor.TextBox.ClearUndo();
		}
		#endregion ClearUndo

        #region Copy
        /// <summary>
        /// Copies the current selection to the clipboard.
        /// </summary>
        public void Copy()
        {
			this.ControlEditor.TextBox.Copy();
		}
		#endregion Copy

        #region Cut
        /// <summary>
        /// Moves the current selection to the clipboard.
        /// </summary>
        public void Cut()
        {
			this.ControlEditor.TextBox.Cut();
		}
		#endregion Cut

        #region Paste
        /// <summary>
        /// Replaces the current selection with the contents of the clipboard.
        /// </summary>
        public void Paste()
        {
			this.ControlEditor.TextBox.Paste();
		}
		#endregion Paste

		#region Select
		/// <summary>
		/// Selects the range of text in the text box.
		/// </summary>
		/// <param name="start"></param>
		/// <param name="length"></param>
		public void Select(int start, int length)
		{
			this.ControlEditor.TextBox.Select(start, length);
		}
		#endregion Select

		#region SelectAll
		/// <summary>
		/// Selects all the text in the text box.
		/// </summary>
		public void SelectAll()
		{
			this.ControlEditor.TextBox.SelectAll();
		}
		#endregion SelectAll

		#region Undo
		/// <summary>
		/// Undo the last operation performed (ex: a cut operation, a paste operation, etc)
		/// </summary>
		public void Undo()
		{
			this.ControlEditor.TextBox.Undo();
		}
		#endregion Undo

		#region Reset Methods

		/// <summary>
		/// Resets the BorderStyle property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetBorderStyle()
		{
			// Writes the field directly, so no property-change notification is raised. Only the
			// child elements are dirtied.
			this.borderStyle = TextEditorControlBase.defaultBorderStyle;
			this.ControlUIElement.DirtyChildElements();
		}

		/// <summary>
		/// Resets the DisplayStyle property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetDisplayStyle()
		{
			// Writes the field directly, with no notification.
			this.displayStyle = TextEditorControlBase.defaultDisplayStyle;
			this.ControlUIElement.DirtyChildElements();
		}

		/// <summary>
		/// Resets the AutoSize property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetAutoSize()
		{
			// Writes the field directly. No notification is raised and AutoSizeControl is not run,
			// so the current height stays until the next resize.
			this.autoSize = TextEditorControlBase.defaultAutoSize;
			this.ControlUIElement.DirtyChildElements();
		}

		/// <summary>
		/// Resets the CharacterCasing property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetCharacterCasing()
		{
			// Goes through the property, so notification and the edit-mode update happen as for a
			// normal set.
			this.CharacterCasing = TextEditorControlBase.defaultCharacterCasing;
			this.ControlUIElement.DirtyChildElements();
		}

		/// <summary>
		/// Resets the HideSelection property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetHideSelection()
		{
			// Goes through the property, so the text box is updated while in edit mode.
			this.HideSelection = TextEditorControlBase.defaultHideSelection;
			this.ControlUIElement.DirtyChildElements();
		}

		/// <summary>
		/// Resets the MaxLength property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetMaxLength()
		{
			// Goes through the property, so a text box in edit mode gets the default length.
			this.MaxLength = TextEditorControlBase.defaultMaxLength;
			this.ControlUIElement.DirtyChildElements();
		}

		/// <summary>
		/// Resets the ReadOnly property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetReadOnly()
		{
			this.ReadOnly = TextEditorControlBase.defaultReadOnly;
			this.ControlUIElement.DirtyChildElements();
		}

		/// <summary>
		/// Resets the ImageList property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetImageList()
		{
			this.imageList = null;
			this.ControlUIElement.DirtyChildElements();
		}

		/// <summary>
		/// Resets the AlwaysInEditMode property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetAlwaysInEditMode()
		{
			// Writes the field directly, so edit mode is not entered or left here.
			this.alwaysInEditMode = TextEditorControlBase.defaultAlwaysInEditMode;
			this.ControlUIElement.DirtyChildElements();
		}

		/// <summary>
		/// Resets the ImageTransparentColor property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetImageTransparentColor()
		{
			this.transparentColor = Color.Transparent;
			this.ControlUIElement.DirtyChildElements();
		}

		/// <summary>
		/// Resets the Nullable property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetNullable()
		{
			this.nullable = TextEditorControlBase.defaultNullable;
			this.ControlUIElement.DirtyChildElements();
		}

		/// <summary>
		/// Resets the NullText property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetNullText()
		{
			// Resets to the empty string, which is the value ShouldSerializeNullText treats as the
			// default.
			this.nullTextValue = string.Empty;
			this.ControlUIElement.DirtyChildElements();
		}

		#endregion Reset Methods
        
		#endregion Public Methods	

		#region ShouldSerialize Methods

		/// <summary>
		/// Returns true if the BorderStyle property is set to a non-default value.
		/// </summary>
		protected bool ShouldSerializeBorderStyle()
		{
			return this.borderStyle != TextEditorControlBase.defaultBorderStyle;
		}

		/// <summary>
		/// Returns true if the DisplayStyle property is set to a non-default value.
		/// </summary>
		protected bool ShouldSerializeDisplayStyle()
		{
			return this.displayStyle != TextEditorControlBase.defaultDisplayStyle;
		}

		/// <summary>
		/// Returns true if the AutoSize property is set to a non-default value.
		/// </summary>
		protected bool ShouldSerializeAutoSize()
		{
			return this.autoSize != TextEditorControlBase.defaultAutoSize;
		}

		/// <summary>
		/// Returns true if the CharacterCasing property is set to a non-default value.
		/// </summary>
		protected bool ShouldSerializeCharacterCasing()
		{
			return this.CharacterCasing != TextEditorControlBase.defaultCharacterCasing;
		}

		/// <summary>
		/// Returns true if the HideSelection property is set to a non-default value.
		/// </summary>
		protected bool ShouldSerializeHideSelection()
		{
			return this.HideSelection != TextEditorControlBase.defaultHideSelection;
		}

		/// <summary>
		/// Returns true if the MaxLength property is set to a non-default value.
		/// </summary>
		protected bool ShouldSerializeMaxLength()
		{
			return this.MaxLength != TextEditorControlBase.defaultMaxLength;
		}

		/// <summary>
		/// Returns true if the ImageList property is set.
		/// </summary>
		protected bool ShouldSerializeImageList()
		{
			return this.imageList != null;
		}

		/// <summary>
		/// Returns true if the ImageTransparentColor property is set to a non-default value.
		/// </summary>
		protected bool ShouldSerializeImageTransparentColor()
		{
			return this.transparentColor != Color.Transparent;
		}

		/// <summary>
		/// Returns true if the Nullable property is set to a non-default value.
		/// </summary>
		protected bool ShouldSerializeNullable()
		{
			return this.nullable != TextEditorControlBase.defaultNullable;
		}

		/// <summary>
		/// Returns true if the NullText property is set to a non-default value.
		/// </summary>
		protected bool ShouldSerializeNullText()
		{
			// Compares with the empty string, so a null value counts as non-default and is
			// serialized.
			return this.nullTextValue != string.Empty;
		}

		#endregion ShouldSerialize Methods

		#region Internal Methods

		#region EnterEditMode
		
		internal bool EnterEditMode ( bool takeFocus)
		{
			// Edit mode is never entered in the designer.
			if (this.IsDesignMode)
				return false;

			// The main UI element must exist. Before it is created, the call returns false.
			if (this.mainElement == null || this.ControlEditor == null)
				return false;

			EditorWithTextUIElement editUIElement 
				= this.mainElement.GetDescendant(typeof(EditorWithTextUIElement)
				) as EditorWithTextUIElement;
			
			if (editUIElement == null)
				return false;
			
			// The return value is whatever the editor reports, for example false when
			// BeforeEnterEditMode is cancelled.
			return this.ControlEditor.EnterEditMode(editUIElement, takeFocus);
		}

        #endregion EnterEditMode

		#region GetHorizontalAlignmentFromHAlign
		internal static HorizontalAlignment GetHorizontalAlignmentFromHAlign(HAlign alignment)
		{
			// Default is treated as Left. Any other HAlign value not listed also falls back to
			// Left.
			if (alignment == HAlign.Default || alignment == HAlign.Left)
				return HorizontalAlignment.Left;

			if (alignment == HAlign.Center)
				return HorizontalAlignment.Center;

			if (alignment == HAlign.Right)
				return HorizontalAlignment.Right;

			return HorizontalAlignment.Left;
		}
		#endregion GetHorizontalAlignmentFromHAlign

		#region HookIntoEditorMouseEvents
		internal void HookIntoEditorMouseEvents(EmbeddableUIElementBase element)
		{
			// The cached handler properties always return the same delegate, so the matching
			// Unhook call removes exactly what was added here.
			element.MouseDown += this.EditorMouseDownEventHandler;
			element.MouseUp += this.EditorMouseUpEventHandler;
		}
		#endregion HookIntoEditorMouseEvents

		#region UnhookFromEditorMouseEvents
		internal void UnhookFromEditorMouseEvents(EmbeddableUIElementBase element)
		{
			element.MouseDown -= this.EditorMouseDownEventHandler;
			element.MouseUp -= this.EditorMouseUpEventHandler;
		}
		#endregion UnhookFromEditorMouseEvents

		#region SelectNextControl
		internal static bool SelectNextControl(Control control, bool forward)
		{
			Control container = null;

			try
			{
				// Prefer the form as the container so tabbing can leave nested containers. If the
				// lookup throws, the direct parent is used instead.
				Form parentForm = GetParentForm(control);
				if (parentForm != null)
					container = parentForm;
			}
			catch
			{
				container = control.Parent;
			}

			if (container == null)
				container = control.Parent;

			if (container == null)
				return false;

			// Moves in tab order, only to tab-stop controls, looks inside nested containers and
			// wraps at the end.
			return container.SelectNextControl(control, forward, true, true, true);
		}
		#endregion SelectNextControl

		#region GetParentForm
		internal static Form GetParentForm(Control control)
		{
			if (control == null)
				return null;

			try
			{
				// Asserts the window permission before FindForm so the lookup can be made where
				// the caller lacks that permission. Any failure yields null.
				UIPermission permission = new UIPermission(UIPermissionWindow.AllWindows);
				permission.Assert();

				return control.FindForm();
			}
			catch
			{
				return null;
			}
		}
		#endregion GetParentForm

		#region IsActiveForm
		internal static bool IsActiveForm(Form form)
		{
			if (form == null)
				return false;

			// An MDI child is never the application's ActiveForm, so it is also checked against
			// its parent's active child.
			if (form == Form.ActiveForm)
				return true;

			if (form.MdiParent != null && form == form.MdiParent.ActiveMdiChild)
				return true;

			return false;
		}
		#endregion IsActiveForm

		#region IsOnUserControl
		internal static bool IsOnUserControl(Control control)
		{
			if (control == null)
				return false;

			try
			{
				// Walks every ancestor, so a user control anywhere up the chain counts. An
				// exception while walking is reported as false.
				for (Control parent = control.Parent; parent != null; parent = parent.Parent)
				{
					if (parent is UserControl)
						return true;
				}
			}
			catch
			{
				return false;
			}

			return false;
		}
		#endregion IsOnUserControl

		#endregion Internal Methods		

		#region Protected Methods

		#region AutoSizeControl
		internal void AutoSizeControl()
		{
			// This returns before any measuring, so callers such as OnSizeChanged and
			// OnSubObjectPropChanged may call it freely when AutoSize is false.
			if ( ! this.AutoSize )
				return;

			// Skip the auto-size code for multi-line text areas.
			//
			if ( this.IsMultiline )
				return;

			Font controlFont = this.Font;
			Font fontClone = null;

			if ( this.Appearance.HasFontData )
			{
				fontClone = this.Appearance.CreateFont( controlFont );

				if ( null != fontClone )
					controlFont = fontClone;
			}

			int imageHeight = 0;

            Image image = this.Appearance.GetImage( this.ImageList );
            if (image != null)
                imageHeight = image.Height + 2;

			Graphics g = Infragistics.Win.DrawUtility.GetCachedGraphics( this );

            // "Wj" is measured so the height covers both a tall capital and a descender. Only the
            // height of the measured size is used.
            int height = g.MeasureString("Wj", controlFont).ToSize().Height;

			int textPadding = defaultTextPadding;
			height += textPadding;
			
			// set the height as the max of the bounds as calculated by the font height and the 
			// image height
			height = Math.Max(height, imageHeight);

			// Worked example: text height 13 plus padding 4 gives 17. An 16-pixel image gives 16 +
			// 2 = 18, so the max is 18. With top and bottom border widths of 2 each, the final
			// height is 22.
			UIElementBorderWidths borderWidths = DrawUtility.CalculateBorderWidths(
				this.BorderStyleResolved, Border3DSide.All, this.mainElement);

			height += borderWidths.Bottom + borderWidths.Top;

			// now set it up
			base.SetBounds(Left, Top, Width, height, BoundsSpecified.Height);

			// The clone was created here from the appearance font, so it is disposed here. The
			// control's own Font is never disposed.
			if ( null != fontClone )
				fontClone.Dispose( );

			Infragistics.Win.DrawUtility.ReleaseCachedGraphics( g );
		}
		#endregion AutoSizeControl

		#region GetImageFromAppearanceData
		internal Image GetImageFromAppearanceData(AppearanceData appData)
		{
			// Only an image that was explicitly set is used. The image is either an Image object
			// or an index into ImageList.
			if (!appData.HasPropertyBeenSet(AppearancePropFlags.Image))
				return null;

			if (appData.Image is System.Drawing.Image)
				return appData.Image as System.Drawing.Image;

			if (appData.Image is int)
			{
				int index = (int)appData.Image;

				if (null == this.imageList)
					return null;

				// An index outside 0 to Count-1, or an index with no ImageList, yields null rather
				// than throwing.
				if (index >= 0 && index < this.imageList.Images.Count)
					return this.imageList.Images[index];
			}

			return null;
		}
		#endregion GetImageFromAppearanceData

        #region ApplyTextBoxAppearance
        internal void ApplyTextBoxAppearance(PropChangeInfo propChangeInfo)
        {
            // The text box only exists in edit mode.
            if (!this.IsInEditMode)
                return;

            // A fresh AppearanceData is resolved each time, so no values are carried over from an
            // earlier change.
            AppearanceData appData = new AppearanceData();
            AppearancePropFlags flags = 0;

            // The text box is only restyled for changes that affect its colours, font or cursor,
            // or when the whole appearance was replaced.
            if (null != propChangeInfo.FindPropId(AppearancePropIds.FontData)
                || null != propChangeInfo.FindPropId(AppearancePropIds.BackColor)
                || null != propChangeInfo.FindPropId(AppearancePropIds.ForeColor)
                || null != propChangeInfo.FindPropId(AppearancePropIds.BorderColor)
                || null != propChangeInfo.FindPropId(AppearancePropIds.ForeColorDisabled)
                || null != propChangeInfo.FindPropId(AppearancePropIds.BackColorDisabled)
                || null != propChangeInfo.FindPropId(PropertyID.Appearance))
            {
                // Only get the properties we need.
                //
                flags = AppearancePropFlags.Cursor | AppearancePropFlags.FontData 
                    | AppearancePropFlags.BackColor | AppearancePropFlags.BorderColor 
                    | AppearancePropFlags.ForeColor
                    | AppearancePropFlags.BackColorDisabled
                    | AppearancePropFlags.ForeColorDisabled;

                this.ResolveAppearance(ref appData, ref flags);

                this.ControlEditor.TextBox.ApplyAppearance(appData);
            }
        } 
        #endregion ApplyTextBoxAppearance

		#region ResolveAppearance
		/// <summary>
		/// Resolves the appearance of the control, supplying defaults for the properties that were not set.
		/// </summary>
		/// <param name="appearance">The appearance data to resolve into.</param>
		/// <param name="requestedProps">The properties to resolve.</param>
		public void ResolveAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			// Explicit appearance settings are merged first. The defaults below only fill flags
			// that are still requested and unset.
			if (this.HasAppearance)
				this.Appearance.MergeData(ref appearance, ref requestedProps);

			if ((requestedProps & AppearancePropFlags.BackColor) != 0 && !appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor))
			{
				// A read-only control gets the control colour as its background, which marks it as
				// not editable.
				if (this.ReadOnly)
					appearance.BackColor = SystemColors.Control;
				else
					appearance.BackColor = SystemColors.Window;

				requestedProps &= ~AppearancePropFlags.BackColor;
			}

			if ((requestedProps & AppearancePropFlags.BackColorDisabled) != 0 && !appearance.HasPropertyBeenSet(AppearancePropFlags.BackColorDisabled))
			{
				appearance.BackColorDisabled = SystemColors.Control;
				requestedProps &= ~AppearancePropFlags.BackColorDisabled;
			}

			if ((requestedProps & AppearancePropFlags.ForeColor) != 0 && !appearance.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
			{
				appearance.ForeColor = SystemColors.ControlText;
				requestedProps &= ~AppearancePropFlags.ForeColor;
			}
			else if (this.ReadOnly && appearance.BackColor == SystemColors.Control && appearance.ForeColor == SystemColors.Control)
			{
				appearance.ForeColor = SystemColors.ControlText;
			}

			if ((requestedProps & AppearancePropFlags.ForeColorDisabled) != 0 && !appearance.HasPropertyBeenSet(AppearancePropFlags.ForeColorDisabled))
			{
				appearance.ForeColorDisabled = SystemColors.ControlDark;
				requestedProps &= ~AppearancePropFlags.ForeColorDisabled;
			}

			if ((requestedProps & AppearancePropFlags.BorderColor) != 0 && !appearance.HasPropertyBeenSet(AppearancePropFlags.BorderColor))
			{
				appearance.BorderColor = SystemColors.WindowText;
				requestedProps &= ~AppearancePropFlags.BorderColor;
			}

			if ((requestedProps & AppearancePropFlags.BorderColor3DBase) != 0 && !appearance.HasPropertyBeenSet(AppearancePropFlags.BorderColor3DBase))
			{
				appearance.BorderColor3DBase = SystemColors.Control;
				requestedProps &= ~AppearancePropFlags.BorderColor3DBase;
			}

			if ((requestedProps & AppearancePropFlags.TextHAlign) != 0 && !appearance.HasPropertyBeenSet(AppearancePropFlags.TextHAlign))
			{
				appearance.TextHAlign = HAlign.Left;
				requestedProps &= ~AppearancePropFlags.TextHAlign;
			}

			if ((requestedProps & AppearancePropFlags.TextVAlign) != 0 && !appearance.HasPropertyBeenSet(AppearancePropFlags.TextVAlign))
			{
				appearance.TextVAlign = VAlign.Middle;
				requestedProps &= ~AppearancePropFlags.TextVAlign;
			}

			if ((requestedProps & AppearancePropFlags.ImageHAlign) != 0 && !appearance.HasPropertyBeenSet(AppearancePropFlags.ImageHAlign))
			{
				appearance.ImageHAlign = HAlign.Left;
				requestedProps &= ~AppearancePropFlags.ImageHAlign;
			}

			if ((requestedProps & AppearancePropFlags.ImageVAlign) != 0 && !appearance.HasPropertyBeenSet(AppearancePropFlags.ImageVAlign))
			{
				appearance.ImageVAlign = VAlign.Middle;
				requestedProps &= ~AppearancePropFlags.ImageVAlign;
			}

			// Font settings are left to last, so any requested font bits not covered by the
			// appearance are taken from the control.
			this.ResolveRemainingFontSettings(ref appearance, ref requestedProps);
		}
		#endregion ResolveAppearance

		#region ResolveRemainingFontSettings
		internal void ResolveRemainingFontSettings(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
		{
			// Resolve each font setting that was requested but not set from the control.
			//
			long fontFlags = (long)AppearancePropFlags.FontData;

			// Walks every bit position of the FontData mask and resolves each font setting on its
			// own. A bit is skipped when it is outside the mask, when it was not requested, or
			// when a value is already set. ResolveControlAppearance gets a one-bit copy of the
			// flags, so it can only fill that single font setting and cannot fill any other
			// requested property. The loop stops before bit 63 so that 1L << bit never reaches the
			// sign bit of the long.
			for (int bit = 0; bit < 63; bit++)
			{
				long bitValue = 1L << bit;

				if ((fontFlags & bitValue) == 0)
					continue;

				AppearancePropFlags fontFlag = (AppearancePropFlags)bitValue;

				if ((requestedProps & fontFlag) != 0 && !appData.HasPropertyBeenSet(fontFlag))
				{
					AppearancePropFlags singleFlag = fontFlag;
					this.ResolveControlAppearance(ref appData, ref singleFlag);
					// The bit is cleared from the caller's flags even if ResolveControlAppearance
					// left it unset, so callers never see a font bit as still pending after this
					// method.
					requestedProps &= ~fontFlag;
				}
			}
		}
		#endregion ResolveRemainingFontSettings

		#region ResolveControlAppearance
		/// <summary>
		/// Resolves the requested properties from the control's appearance and its own settings.
		/// </summary>
		/// <param name="appData">The appearance data to resolve into.</param>
		/// <param name="requestedProps">The properties to resolve.</param>
		protected internal virtual void ResolveControlAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
		{
			if (this.HasAppearance)
				this.Appearance.MergeData(ref appData, ref requestedProps);

			// Unlike ResolveAppearance, unset colours here come from the control's own BackColor
			// and ForeColor rather than from system colours.
			if ((requestedProps & AppearancePropFlags.BackColor) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.BackColor))
			{
				appData.BackColor = this.BackColor;
				requestedProps &= ~AppearancePropFlags.BackColor;
			}

			if ((requestedProps & AppearancePropFlags.ForeColor) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
			{
				appData.ForeColor = this.ForeColor;
				requestedProps &= ~AppearancePropFlags.ForeColor;
			}

			if ((requestedProps & AppearancePropFlags.BackColorDisabled) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.BackColorDisabled))
			{
				appData.BackColorDisabled = SystemColors.Control;
				requestedProps &= ~AppearancePropFlags.BackColorDisabled;
			}

			if ((requestedProps & AppearancePropFlags.ForeColorDisabled) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.ForeColorDisabled))
			{
				appData.ForeColorDisabled = SystemColors.ControlDark;
				requestedProps &= ~AppearancePropFlags.ForeColorDisabled;
			}

			if ((requestedProps & AppearancePropFlags.BorderColor) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.BorderColor))
			{
				// The border defaults to the text colour.
				appData.BorderColor = this.ForeColor;
				requestedProps &= ~AppearancePropFlags.BorderColor;
			}

			if ((requestedProps & AppearancePropFlags.ImageBackground) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.ImageBackground))
			{
				// An existing background image or cursor in the data is kept, and the flag is
				// still cleared.
				if (appData.ImageBackground == null)
					appData.ImageBackground = this.BackgroundImage;

				requestedProps &= ~AppearancePropFlags.ImageBackground;
			}

			if ((requestedProps & AppearancePropFlags.Cursor) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.Cursor))
			{
				if (appData.Cursor == null)
					appData.Cursor = this.Cursor;

				requestedProps &= ~AppearancePropFlags.Cursor;
			}
		}
		#endregion ResolveControlAppearance

		#region IsMultiline

		/// <summary>
		/// Returns whether the control displays multiple lines of text.
		/// </summary>
		protected internal virtual bool IsMultiline
		{
			get
			{
				return false;
			}
		}
		#endregion // IsMultiline

		#endregion

        #region OnFormActivate
        protected internal void OnFormActivate(object sender, EventArgs e)
        {
            // Activation changes can alter how the element draws, so it is rebuilt. Nothing
            // happens before the main element exists.
            if (null != this.mainElement)
                this.ControlUIElement.DirtyChildElements(true);
        }
        #endregion OnFormActivate

        #region OnFormDeactivate
        protected internal void OnFormDeactivate(object sender, EventArgs e)
        {
            if (null != this.mainElement)
                this.ControlUIElement.DirtyChildElements(true);
        }
        #endregion OnFormDeactivate

		#endregion Methods

		#region Instance Variables

        #region General (non-public) Instance Variables

        private MethodInProgressFlags methodInProgressFlags;

        protected UIElement mainElement = null;
		private EmbeddableEditorOwnerBase embeddableOwner = null;
		private UIElementBorderStyle borderStyle = UIElementBorderStyle.Default;
		private EmbeddableElementDisplayStyle displayStyle = EmbeddableElementDisplayStyle.Default;
		private bool autoSize = true;

        #endregion General (non-public) Instance Variables

        #region Appearance

        /// <summary>
        /// Returned or sets the appearance data.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)] 	
        [LocalizedDescription("LD_UltraTextEditor_P_Appearance")]
		[LocalizedCategory("LC_Appearance")]
		public AppearanceBase Appearance
		{
			get
			{
				// Reading Appearance creates the holder, so HasAppearance becomes true after any
				// read. The BackColor, Font and similar setters read it too.
				if (this.controlAppearance == null)
				{
					this.controlAppearance = new AppearanceHolder();
					this.controlAppearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.controlAppearance.Appearance;
			}
			set
			{
				// The holder is replaced when there is none, when it holds no appearance, or when
				// a different appearance object is given.
				if ( this.controlAppearance == null || !this.controlAppearance.HasAppearance || value != this.controlAppearance.Appearance )

				{
					if (this.controlAppearance == null)
					{
						this.controlAppearance = new AppearanceHolder();
						this.controlAppearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}
					
					this.controlAppearance.Appearance = value;

					this.NotifyPropChange(PropertyID.Appearance);

                    this.ControlUIElement.Invalidate();
				}
			}
		}

		/// <summary>
		/// Returns whether the appearance object has been created (read-only)
		/// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]	
		public bool HasAppearance
		{
			get
			{
				return this.controlAppearance != null;
			}
		}

		/// <summary>
		/// Returns true if the Appearance property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeAppearance()
		{
			return this.HasAppearance && this.controlAppearance.ShouldSerialize();
		}

		/// <summary>
		/// Resets the Appearance property to its default value.
		/// </summary>				 
		[EditorBrowsable(EditorBrowsableState.Advanced)] 
		public void ResetAppearance()
		{
            //We need to trigger a resize if any of the primary font settings have been 
            //reset
            if (this.HasAppearance)
			{
                // The check must happen before Reset, because Reset clears the font data and image
                // that it inspects.
                bool resize = this.Appearance.ShouldSerializeFontData() ||
                    this.Appearance.Image != null;

                this.controlAppearance.Reset();

                // AutoSizeControl still returns early when AutoSize is off.
                if (resize)
                    this.AutoSizeControl();

                this.ControlUIElement.DirtyChildElements();
			}
		}
		#endregion Appearance

        #region Misc Protected Instance Variables

		private ImageList imageList = null;
		private CharacterCasing characterCasing = CharacterCasing.Normal;
		private bool hideSelection = true;

		// Maximal amount of characters that can be entered into the control.
		private int maxLength = TextEditorControlBase.defaultMaxLength;

		// Flag, indicating whether the editor allows user to edit its content.
		private bool readOnly	= false;
		
		/// <summary>
		/// Flag that is set while the editor's mouse events are being processed.
		/// </summary>
		protected bool bypassMouseHandlingValue = false;

		private bool alwaysInEditMode = false;

		private Color transparentColor = Color.Transparent;

        /// <summary>
        /// Flag that allows the text reset value to be null.
        /// </summary>
        private bool nullable = true;
		#endregion // Misc Protected
		
		#region Boolean Flag Variables

		/// <summary>
		/// Flag that triggers a call to the OnEnter process in the OnGotFocus event.
		/// </summary>
		protected bool dontEnterEditModeOnFocus = false;
		
        private bool modified = false;

        internal bool isInGetValue = false;		
		
		/// <summary>
		/// Cleared by the first OnPaint, which is the only paint that may force AlwaysInEditMode.
		/// </summary>
		private bool firstDraw = true;
		
		internal bool isInitializing = false;
		#endregion Boolean Flag Variables
		
		#region Editor Instance Variables

		#region controlAppearance
		/// <summary>
		/// Appearance object.
		/// </summary>
		protected AppearanceHolder controlAppearance = null;
		#endregion controlAppearance

		#region controlEditor
		private EditorWithText controlEditor = null;
		#endregion controlEditor

		#region providedEditor
		private EditorWithText providedEditor = null;
		#endregion providedEditor
		#endregion Editor Instance Variables
		
		#region Text Instance Variables

		/// <summary>
		/// The internal value.
		/// </summary>
		protected string textValue = null;

        /// <summary>
		/// The text value to reset to on a cancel/reset operation.
		/// </summary>
		protected string nullTextValue = string.Empty;

		#endregion Text Instance Variables
		
		#region Autosizing Support
		//	Autosizing support
		//
        internal static readonly int defaultTextBasedControlWidth = 100;
        internal static readonly int defaultTextBasedControlHeight = 20;		
		#endregion

		#region Instance Variables for Event Subscription		
		// property subscribe handlers
		private Infragistics.Shared.SubObjectPropChangeEventHandler subObjectPropChangeHandler	= null;
		private Infragistics.Win.PropertyChangedEventHandler propChangedEventHandler = null;

		private EventHandler valueChangedEventHandler = null;
		private System.ComponentModel.CancelEventHandler beforeEnterEditModeEventHandler = null;
		private BeforeExitEditModeEventHandler beforeExitEditModeEventHandler = null;
		private EventHandler afterEnterEditModeEventHandler = null;
		private EventHandler afterExitEditModeEventHandler = null;
		private System.Windows.Forms.KeyEventHandler editorKeyDownEventHandler = null;
		private System.Windows.Forms.KeyPressEventHandler editorKeyPressEventHandler = null;
		private System.Windows.Forms.KeyEventHandler editorKeyUpEventHandler = null;
		private EmbeddableMouseDownEventHandler editorMouseDownEventHandler = null;
		private EmbeddableMouseEventHandler editorMouseUpEventHandler = null;
		#endregion Instance Variables for Event Subscription

		#endregion Instance Variables

		#region Events

		#region ValueChanged Event
		/// <summary>
		/// Event handler that will be invoked when the value of this embeddable text area control changes.
		/// </summary>
        [LocalizedDescription("LD_UltraTextEditor_E_ValueChanged")]
		public event EventHandler ValueChanged;
		#endregion ValueChanged Event

		#region TextChanged Event
		/// <summary>
		/// Event handler that will be invoked when the value of this embeddable text area control changes.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Never ), Browsable( false ) ]
		public new event EventHandler TextChanged
		{
			add
			{
				base.TextChanged += value;
			}
			remove
			{
				base.TextChanged -= value;
			}
		}
		#endregion TextChanged Event

		#region BeforeEnterEditMode Event

		/// <summary>
		/// Fired before the edit control is put into edit mode.  Note that this event is attached directly to the control and not the control's editor
		/// </summary>
        [LocalizedDescription("LD_UltraTextEditor_E_BeforeEnterEditMode")]
		public event System.ComponentModel.CancelEventHandler BeforeEnterEditMode;

		#endregion BeforeEnterEditMode Event

		#region BeforeExitEditMode Event

		/// <summary>
		/// Fired before the control is taken out of edit mode.  Note that this event is attached directly to the control and not the control's editor
		/// </summary>
        [LocalizedDescription("LD_UltraTextEditor_E_BeforeExitEditMode")]
		public event BeforeExitEditModeEventHandler BeforeExitEditMode;

		#endregion BeforeExitEditMode Event

		#region AfterEnterEditMode Event

		/// <summary>
		/// Fired after the edit control is put into edit mode.  Note that this event is attached directly to the control and not the control's editor
		/// </summary>
        [LocalizedDescription("LD_UltraTextEditor_E_AfterEnterEditMode")]
		public event System.EventHandler AfterEnterEditMode;

		#endregion AfterEnterEditMode Event

		#region AfterExitEditMode Event

		/// <summary>
		/// Fired after the edit control is taken out of edit mode.  Note that this event is attached directly to the control and not the control's editor
		/// </summary>
        [LocalizedDescription("LD_UltraTextEditor_E_AfterExitEditMode")]
		public event System.EventHandler AfterExitEditMode;

		#endregion AfterExitEditMode Event

		#region OnEvent Helper Functions
		
		#region FireValueChanged
		/// <summary>
		/// Raises the ValueChanged event
		/// </summary>
		/// <param name="e">EventArgs that contain the event data</param>
		protected internal virtual void FireValueChanged(EventArgs e)
		{
			if (this.ValueChanged != null)
				this.ValueChanged(this, e);
		}

		#endregion FireValueChanged

		#region FireBeforeEnterEditMode
		/// <summary>
		/// Raises the BeforeEnterEditMode event
		/// </summary>
		/// <param name="e">EventArgs that contain the event data</param>
		protected internal virtual void FireBeforeEnterEditMode(CancelEventArgs e)
		{
			if (this.BeforeEnterEditMode != null)	
				this.BeforeEnterEditMode(this, e);		
		}
		#endregion FireBeforeEnterEditMode
		
		#region FireBeforeExitEditMode
		/// <summary>
		/// Raises the BeforeExitEditMode event
		/// </summary>
		/// <param name="e">EventArgs that contain the event data</param>
		protected internal virtual void FireBeforeExitEditMode(BeforeExitEditModeEventArgs e)
		{
			if (this.BeforeExitEditMode != null)	
				this.BeforeExitEditMode(this, e);			
		}
		#endregion FireBeforeExitEditMode

		#region FireAfterEnterEditMode
		/// <summary>
		/// Raises the AfterEnterEditMode event
		/// </summary>
		/// <param name="e">EventArgs that contain the event data</param>
		protected internal virtual void FireAfterEnterEditMode(EventArgs e)
		{
			if (this.AfterEnterEditMode != null)
				this.AfterEnterEditMode(this, e);
		}
		#endregion FireAfterEnterEditMode

		#region FireAfterExitEditMode
		/// <summary>
		/// Raises the AfterExitEditMode event
		/// </summary>
		/// <param name="e">EventArgs that contain the event data</param>
		protected internal virtual void FireAfterExitEditMode(EventArgs e)
		{
			if (this.AfterExitEditMode != null)
				this.AfterExitEditMode(this, e);
		}
		#endregion FireAfterExitEditMode
		
		#region EventHandlers
		
		#region ValueChangedEventHandler
		/// <summary>
		/// Returns a <b>EventHandler</b> for the <see cref="ValueChanged"/> event.
		/// </summary>
		/// <seealso cref="ValueChanged"/>
		protected EventHandler ValueChangedEventHandler
		{
			get
			{
				// The delegate is created once and cached, so the same instance is used to
				// subscribe and unsubscribe.
				if (this.valueChangedEventHandler == null)
				{
					this.valueChangedEventHandler  = new System.EventHandler(this.OnValueChanged);
				}
				return this.valueChangedEventHandler;
			}
		}
		#endregion ValueChangedEventHandler

		#region BeforeEnterEditModeEventHandler
		/// <summary>
		/// Returns a <b>CancelEventHandler</b> for the <see cref="BeforeEnterEditMode"/> event.
		/// </summary>
		/// <seealso cref="BeforeEnterEditMode"/>
		protected System.ComponentModel.CancelEventHandler BeforeEnterEditModeEventHandler
		{
			get
			{
				if (this.beforeEnterEditModeEventHandler == null)
				{
					this.beforeEnterEditModeEventHandler  = new System.ComponentModel.CancelEventHandler(this.OnBeforeEnterEditMode);
				}
				return this.beforeEnterEditModeEventHandler;
			}
		}
		#endregion BeforeEnterEditModeEventHandler

		#region BeforeExitEditModeEventHandler
		/// <summary>
		/// Returns a <b>BeforeExitEditModeEventHandler</b> for the <see cref="BeforeExitEditMode"/> event.
		/// </summary>
		/// <seealso cref="BeforeExitEditMode"/>
		protected BeforeExitEditModeEventHandler BeforeExitEditModeEventHandler
		{
			get
			{
				if (this.beforeExitEditModeEventHandler == null)
				{
					this.beforeExitEditModeEventHandler  = new BeforeExitEditModeEventHandler(this.OnBeforeExitEditMode);
				}
				return this.beforeExitEditModeEventHandler;
			}
		}
		#endregion BeforeExitEditModeEventHandler

		#region AfterEnterEditModeEventHandler
		/// <summary>
		/// Returns a <b>EventHandler</b> for the <see cref="AfterEnterEditMode"/> event.
		/// </summary>
		/// <seealso cref="AfterEnterEditMode"/>
        protected EventHandler AfterEnterEditModeEventHandler
		{
			get
			{
				if (this.afterEnterEditModeEventHandler == null)
				{
                    this.afterEnterEditModeEventHandler = new EventHandler(this.OnAfterEnterEditMode);
				}
				return this.afterEnterEditModeEventHandler;
			}
		}
		#endregion AfterEnterEditModeEventHandler

		#region AfterExitEditModeEventHandler
		/// <summary>
		/// Returns a <b>EventHandler</b> for the <see cref="AfterExitEditMode"/> event.
		/// </summary>
		/// <seealso cref="AfterExitEditMode"/>
        protected EventHandler AfterExitEditModeEventHandler
		{
			get
			{
				if (this.afterExitEditModeEventHandler == null)
				{
                    this.afterExitEditModeEventHandler = new EventHandler(this.OnAfterExitEditMode);
				}
				return this.afterExitEditModeEventHandler;
			}
		}
		#endregion AfterExitEditModeEventHandler

		#region ValueChanged

		/// <summary>
		/// Called when the value of this control is changed.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="args">The event arguments.</param>
		protected virtual void OnValueChanged(object sender, EventArgs args)
		{
			// The previous text is read from the cache before it is overwritten, so the comparison
			// below uses the old value.
			object value = this.ControlEditor.Value;
			string previousText = this.GetText();

			try
			{
				if (value != null)
				{
					// With Nullable, an empty value is stored as null, so the next Text read
					// outside edit mode returns NullText.
					if (value.ToString() == string.Empty && this.Nullable)
						this.SetText(null);
					else
						this.SetText(value.ToString());
				}
				else
					this.SetText(this.NullText);
			}
			finally
			{
				// A null value never marks the control modified or raises events. A non-null value
				// does so only when its text differs from the previous cache. For example, ""
				// after "" raises nothing, but "a" after "" raises both events.
				if (value != null && value.ToString() != previousText)
				{
					this.Modified = true;

					// This runs in finally, so the change is still reported even if storing the
					// text throws.
					base.OnTextChanged(new EventArgs());

					this.FireValueChanged(args);
				}
			}
		}
		#endregion ValueChanged

		#region BeforeEnterEditMode
		/// <summary>
		/// Called when the control is about to enter its edit mode.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="args">The e argument represents a CancelEventArgs that contains data relating to the event.  Set cancel to true to prevent the
		/// event from postingt. </param>
		protected virtual void OnBeforeEnterEditMode(object sender, System.ComponentModel.CancelEventArgs args)
		{
			// Event is routing from editor to the control. Therefore call the FireBeforeEnterEditMode
			// method on the control which fires it to the external world.
			//
			this.FireBeforeEnterEditMode(args);
		}
		#endregion BeforeEnterEditMode

		#region BeforeExitEditMode
		/// <summary>
		/// Called when the control is about to exit its edit mode.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="args">The e argument represents a BeforeExitEditModeEventArgs that contains data relating to the event.  This is similar to the BeforeEnterEditMode event but this
		/// event is fired when the control is about to exit its edit mode.</param>
		protected virtual void OnBeforeExitEditMode(object sender, BeforeExitEditModeEventArgs args)
		{
			// Event is routing from editor to the control. Therefore call the FireBeforeExitEditMode
			// method on the control which fires it to the external world.
			//
			this.FireBeforeExitEditMode(args);
			
		}
		#endregion BeforeExitEditMode
		
		#region AfterEnterEditMode
		/// <summary>
		/// Called after the control has entered its edit mode.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="args">The e argument represents a EventArgs</param>
		protected virtual void OnAfterEnterEditMode( object sender, System.EventArgs args )
		{
			// With AlwaysInEditMode the text box may have been created with another HideSelection
			// setting, so the stored value is pushed onto it.
			if (this.AlwaysInEditMode && this.ControlEditor.TextBox.HideSelection != this.hideSelection)
			{
                this.ControlEditor.TextBox.HideSelection = this.hideSelection;
			}

            // A synchronous repaint shows the editor state before AfterEnterEditMode handlers run.
            this.Update();

			this.FireAfterEnterEditMode(args);
		}
		#endregion AfterEnterEditMode
		
		#region AfterExitEditMode
		/// <summary>
		/// Called after the embeddable text area control has left its edit mode.
		/// </summary>
		/// <param name="sender">The object that triggered the event.</param>
		/// <param name="args">The e argument represents a EventArgs</param>
		protected virtual void OnAfterExitEditMode(object sender, System.EventArgs args)
		{
			// Event is routing from editor to the control. Therefore call the FireAfterExitEditMode
			// method on the control which fires it to the external world.
			//
			this.FireAfterExitEditMode(args);
		}
		#endregion AfterExitEditMode
		
		#region EditorKeyDownEventHandler
		/// <summary>
		/// Returns a <b>KeyEventHandler</b> for the KeyDown event of the editor.
		/// </summary>
		protected System.Windows.Forms.KeyEventHandler EditorKeyDownEventHandler
		{
			get
			{
				if (this.editorKeyDownEventHandler == null)
				{
					this.editorKeyDownEventHandler = new System.Windows.Forms.KeyEventHandler(this.OnEditorKeyDown);
				}
				return this.editorKeyDownEventHandler;
			}
		}
		#endregion EditorKeyDownEventHandler

		#region EditorKeyPressEventHandler
		/// <summary>
		/// Returns a <b>KeyPressEventHandler</b> for the KeyPress event of the editor.
		/// </summary>
		protected System.Windows.Forms.KeyPressEventHandler EditorKeyPressEventHandler
		{
			get
			{
				if (this.editorKeyPressEventHandler == null)
				{
					this.editorKeyPressEventHandler = new System.Windows.Forms.KeyPressEventHandler(this.OnEditorKeyPress);
				}
				return this.editorKeyPressEventHandler;
			}
		}
		#endregion EditorKeyPressEventHandler

		#region EditorKeyUpEventHandler
		/// <summary>
		/// Returns a <b>KeyEventHandler</b> for the KeyUp event of the editor.
		/// </summary>
		protected System.Windows.Forms.KeyEventHandler EditorKeyUpEventHandler
		{
			get
			{
				if (this.editorKeyUpEventHandler == null)
				{
					this.editorKeyUpEventHandler = new System.Windows.Forms.KeyEventHandler(this.OnEditorKeyUp);
				}
				return this.editorKeyUpEventHandler;
			}
		}
		#endregion EditorKeyUpEventHandler

		#region OnEditorKeyDown
		/// <summary>
		/// Called when key is pressed down over embeddable text area control.
		/// </summary>
		/// <param name="e">Key event arguments.</param>
		/// <param name="sender">The object that triggered the event.</param>
		protected virtual void OnEditorKeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			// The control's KeyDown handlers run first and can set Handled to stop all further
			// processing here.
			base.OnKeyDown(e);

			if (e.Handled)
				return;

			bool bExitEditMode = false;

			if (Keys.Tab == e.KeyData || (Keys.Tab | Keys.Shift) == e.KeyData)
			{
				bExitEditMode = true;
			
				// Edit mode is left before focus moves, unless AlwaysInEditMode keeps it.
				if (this.ControlEditor.IsInEditMode && this.alwaysInEditMode == false)
					this.ControlEditor.ExitEditMode(true, true);

				// need to be sure we move focus if possible
				bool bForward = true;
				// Read from the current keyboard state rather than from e.KeyData.
				if (0 != (int)(Control.ModifierKeys & Keys.Shift))
					bForward = false;

				// When the control is hosted on a user control, the focus is restored to this
				// control first without entering edit mode and the key is processed as a 
				// dialog key. Otherwise focus moves to the next control.
				//
				bool resetFocus = false;

				try
				{
					if ( IsOnUserControl( this ) )
					{
						// Focus is first returned to this control without entering edit mode. The
						// key is then processed as a dialog key, so the user control handles
						// tabbing inside itself.
						this.dontEnterEditModeOnFocus = true;
						if ( this.Focus() )
						{
							e.Handled = this.ProcessDialogKey(e.KeyData);
						}
					}
					else
						this.SetFocusToNextControl(bForward);
				}
				catch 
				{ 
					// Validation caused an error
					resetFocus = true;
				}
				finally
				{
					// Cleared in finally so later focus changes enter edit mode as usual.
					this.dontEnterEditModeOnFocus = false;
				}

				if ( resetFocus )
					this.Focus();

				// we don't want any other key processing to occur since we're switching 
				// focus to another control
				return;
			}

			if (bExitEditMode == false)
			{
				// Keys other than Tab go to the editor through its listener interface.
				IEmbeddableTextBoxListener listener = this.ControlEditor;

				listener.OnKeyDown(e);
			}
		}
		#endregion OnEditorKeyDown

		#region OnEditorKeyPress
		/// <summary>
		/// Called when key is pressed over text area control.
		/// </summary>
		/// <param name="e">Key event arguments.</param>		
		protected virtual void OnEditorKeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			// Key presses and key releases in the editor are raised as the control's own KeyPress
			// and KeyUp.
			this.OnKeyPress(e);			
		}
		#endregion OnEditorKeyPress

		#region OnEditorKeyUp
		/// <summary>
		/// Called when key is released over text area control.
		/// </summary>
		/// <param name="e">Key event arguments.</param>		
		protected virtual void OnEditorKeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			this.OnKeyUp(e);			
		}
		#endregion OnEditorKeyUp
		
        #endregion EventHandlers

		#endregion OnEvent Helper Functions
        #endregion Events

        #region Property Subscription Model

        /// <summary>
        /// Returns a handler for the PropertyChanged event of the control.
        /// </summary>
        protected Infragistics.Win.PropertyChangedEventHandler PropertyChangedHandler
		{
			get
			{
				if (this.propChangedEventHandler == null)
				{
					this.propChangedEventHandler = new Infragistics.Win.PropertyChangedEventHandler(this.OnPropChanged);
				}
				return this.propChangedEventHandler;
			}
		}

		/// <summary>
		/// Called after a property value has been changed.
		/// Notification to change ControlUIElement state if neccessary.
		/// </summary>
		/// <param name="sender">Object that has sent a notification.</param>
        /// <param name="args">Notification context.</param>
		protected virtual void OnPropChanged( object sender, Infragistics.Win.PropertyChangedEventArgs args)
		{
			PropertyID propId = (PropertyID)args.ChangeInfo.PropId;

			// A whole appearance replacement restyles the text box when in edit mode.
			if ( this.IsInEditMode && propId == PropertyID.Appearance )
				this.ApplyTextBoxAppearance( args.ChangeInfo );

            // These properties change what the element shows, so its children are rebuilt.
            if (propId == PropertyID.CharacterCasing
                || propId == PropertyID.HideSelection
                || propId == PropertyID.MaxLength
                || propId == PropertyID.ReadOnly
                || propId == PropertyID.SelectedText
                || propId == PropertyID.SelectionLength
                || propId == PropertyID.SelectionStart
                || propId == PropertyID.Text)
            {
                this.ControlUIElement.DirtyChildElements(true);
            }
		}

		/// <summary>
		/// Returns a <b>Infragistics.Shared.SubObjectPropChangeEventHandler</b> for the <see cref="OnSubObjectPropChanged"/> event.
		/// </summary>
		/// <seealso cref="OnSubObjectPropChanged"/>
		protected Infragistics.Shared.SubObjectPropChangeEventHandler SubObjectPropChangeHandler
		{
			get
			{
				if (this.subObjectPropChangeHandler == null)
				{
					this.subObjectPropChangeHandler  = new Infragistics.Shared.SubObjectPropChangeEventHandler(this.OnSubObjectPropChanged);
				}
				return this.subObjectPropChangeHandler;
			}
		}

		/// <summary>
		/// Called when a property of a subobject has changed.
		/// </summary>
		/// <param name="propChangeInfo">PropChangeInfo object that describes the change. </param>
		protected virtual void OnSubObjectPropChanged(Infragistics.Shared.PropChangeInfo propChangeInfo)
		{
			// Nothing happens before the control is created. Changes made during form loading are
			// picked up later by OnCreateControl.
			if (this.Created)
			{
				if (this.IsInEditMode)
					this.ApplyTextBoxAppearance( propChangeInfo );

				// Changes to the fore colour or the font size re-run auto-sizing. AutoSizeControl
				// itself returns early when AutoSize is off.
				if (propChangeInfo.FindPropId(AppearancePropIds.ForeColor) != null ||
                    propChangeInfo.FindPropId(FontDataPropIds.SizeInPoints) != null)
                    this.AutoSizeControl();

                this.ControlUIElement.DirtyChildElements(true);

				if (this.autoSize)
				{
					if (AppearancePropIds.ForeColor.Equals(propChangeInfo.PropId) || FontDataPropIds.SizeInPoints.Equals(propChangeInfo.PropId))
					{
						this.AutoSizeControl();
					}
				}

				// Changes on the control's own appearance are forwarded as property changes of the
				// control, with the appearance property id.
				if ( this.Appearance == propChangeInfo.Source && propChangeInfo.PropId is AppearancePropIds)
					this.NotifyPropChange( (Enum)propChangeInfo.PropId );
			}
		}
		#endregion // Property Subscription Model

		#region Framework
		
		#region FrameworkEventHandlers
		#region EditorMouseDownEventHandler
		/// <summary>
		/// Returns a <b>EmbeddableMouseDownEventHandler</b> for the <see cref="OnEditorMouseDown"/> event.
		/// </summary>
		/// <seealso cref="OnEditorMouseDown"/>
		protected EmbeddableMouseDownEventHandler EditorMouseDownEventHandler
		{
			get
			{
				if (this.editorMouseDownEventHandler == null)
				{
					this.editorMouseDownEventHandler  = new EmbeddableMouseDownEventHandler(this.OnEditorMouseDown);
				}
				return this.editorMouseDownEventHandler;
			}
		}
		#endregion EditorMouseDownEventHandler
		#region EditorMouseUpEventHandler
		/// <summary>
		/// Returns a <b>EmbeddableMouseEventHandler</b> for the <see cref="OnEditorMouseUp"/> event.
		/// </summary>
		/// <seealso cref="OnEditorMouseUp"/>
		protected EmbeddableMouseEventHandler EditorMouseUpEventHandler
		{
			get
			{
				if (this.editorMouseUpEventHandler == null)
				{
					this.editorMouseUpEventHandler  = new EmbeddableMouseEventHandler(this.OnEditorMouseUp);
				}
				return this.editorMouseUpEventHandler;
			}
		}
		#endregion EditorMouseUpEventHandler

		#region OnEditorMouseDown
		/// <summary>
		/// Handles the MouseDown event of the editor element.
		/// </summary>
		private void OnEditorMouseDown(object sender, EmbeddableMouseDownEventArgs e)
		{
			try
			{
				// The flag is true only inside this try block. Outside these handlers
				// BypassMouseHandling always reads false.
				this.bypassMouseHandlingValue = true;
			}
			finally
			{
				this.bypassMouseHandlingValue = false;
			}
		}
		#endregion OnEditorMouseDown
		
		#region OnEditorMouseUp
		/// <summary>
		/// Handles the MouseUp event of the editor element.
		/// </summary>
		private void OnEditorMouseUp(object sender, EmbeddableMouseEventArgs e)
		{
			try
			{
				this.bypassMouseHandlingValue = true;
			}
			finally
			{
				this.bypassMouseHandlingValue = false;
			}
		}
		#endregion OnEditorMouseUp

		#endregion FrameworkEventHandlers
		#endregion Framework

        #region Button class management overrides

        /// <summary>
		/// Returns the internal editor
		/// </summary>
        protected override EmbeddableEditorButtonBase InternalEditor 
        { 
            get
            {
				return this.ControlEditor;
            }
        }
	
		/// <summary>
		/// TextEditorControlBase has an internal editor
		/// </summary>
        protected override bool HasInternalEditor 
        {
			get
			{
				// Reports true only once the editor was actually created. Unlike InternalEditor,
				// reading this does not create it.
				return this.controlEditor != null;
			}
        }
	
		/// <summary>
		/// Retruns the derived class' external editor
		/// </summary>
        protected override EmbeddableEditorButtonBase ExternalEditor
        {
			get
			{
				return this.ProvidedEditor;
			}
        }
	
		/// <summary>
		/// Checks whether or not there was actually an external object created
		/// </summary>
        protected override bool HasExternalEditor
        {
			get
			{
				// Reports true only once the clone was created. Reading ExternalEditor creates it.
				return this.providedEditor != null;
			}
        }
	
		/// <summary>
		/// Returns the owner object for the derived class
		/// </summary>
        protected override EmbeddableEditorOwnerBase EditorOwner 
        { 
			get
			{
				return this.Owner;
			}
        }
	
        #endregion Button class management overrides

        #region Sub-Class Implemetation

        #region Abstract Methods

		/// <summary>
		/// Creates the owner object for this instance of the text editor
		/// </summary>
		/// <returns>The owner object to supply to the editor</returns>
		protected abstract EmbeddableEditorOwnerBase CreateOwner();

		/// <summary>
		/// Creates an editor object to use in the control if one is not
		/// provided via the desinger API
		/// </summary>
		protected abstract EditorWithText CreateEditorWithText();

		/// <summary>
		/// Createst an editor using the provided owner object
		/// </summary>
		/// <param name="owner">The owner of the editor provided by <see cref="Owner"/></param>
		protected abstract EditorWithText CreateEditorWithText(EmbeddableEditorOwnerBase owner);

		#endregion
		
        #region Methods

		/// <summary>
		/// Sets the value of the text without notifying the control or its editor. This
		/// is used when the text is based on a property and notification is unneccessary 
		/// </summary>
		/// <param name="text">The text value to retain</param>
		protected void SetText(string text)
		{
			// Only the cache is changed. No events are raised, no elements are dirtied and
			// Modified is not touched.
			this.textValue = text;
		}

		/// <summary>
		/// Gets the current internal text without causing an updated from the editor
		/// </summary>
		protected string GetText()
		{
			// Returns the raw cache, which can be null. Unlike Text, it applies no NullText and no
			// casing.
			return this.textValue;
		}

        #endregion

        #endregion
    }
}
