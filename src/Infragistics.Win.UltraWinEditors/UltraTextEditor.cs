using System;
using System.Drawing;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.IO;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Security.Permissions;
using System.Globalization;
using Infragistics.Shared;
using Infragistics.Win;


namespace Infragistics.Win.UltraWinEditors
{
	/// <summary>
	/// UltraTextEditor is a derivative of <see cref="TextEditorControlBase"/> and can be added to forms created in the designer at design-time.
	/// </summary>
	[ToolboxBitmapAttribute(typeof(Infragistics.Win.UltraWinEditors.UltraTextEditor))]
	[DefaultProperty("Text"), DefaultEvent("ValueChanged")]
	[Designer(typeof(UltraTextEditorDesigner), typeof(IDesigner))]	
	[LicenseProvider(typeof(UltraLicenseProvider))]
	[UltraLicense("UltraTextEditor")] 
	public partial class UltraTextEditor : TextEditorControlBase, IProvidesEmbeddableEditor, IUltraLicensedComponent
	{
		#region Constants

		private const UIElementBorderStyle defaultBorderStyle = UIElementBorderStyle.Default;
		private const EmbeddableElementDisplayStyle defaultDisplayStyle = EmbeddableElementDisplayStyle.Standard;
        private const bool defaultAcceptsTab = false;
        private const bool defaultAcceptsReturn = false;
        private const bool defaultAutoSize = true;
        private const CharacterCasing defaultCharacterCasing = CharacterCasing.Normal;
        private const bool defaultHideSelection = true;
        private const int defaultMaxLength = 32767;
        private const bool defaultMultiline = false;
        private const char defaultPasswordChar = '\0';
        private const bool defaultReadOnly = false;
        private const ScrollBars defaultScrollbars = ScrollBars.None;
        private const bool defaultWordWrap = true;
        private const bool defaultAlwaysInEditMode = false;
        private const bool defaultNullable = false;

		#endregion Constants

		#region Instance Members
        
		private UltraLicense license = null;
        private EditorWithTextOwner embeddableOwner = null;
        private bool autoSize = true;
        private ScrollBars scrollBars = ScrollBars.None;
        private bool multiline = false;
        private char passwordChar = '\0';
        private bool wordWrap = true;
        
        private Color transparentColor = Color.Transparent;
        
        private EditorWithText editor = null;
        private EditorWithText editorCopy = null;

		#endregion Instance Members

		#region Constructor

		/// <summary>
		/// Initializes a new instance of UltraTextEditor
		/// <seealso cref="UltraTextEditor"/>
		/// </summary>
		public UltraTextEditor() : base()
		{
			try
			{
				this.license = LicenseManager.Validate(typeof(UltraTextEditor), this) as UltraLicense;
			}
			catch (FileNotFoundException)
			{
			}
			
			this.mainElement = new UltraTextEditorUIElement( this );
            
            // embeddableOwner
            // 
            this.embeddableOwner = new EditorWithTextOwner( this );
		}

		#endregion Constructor

		#region Base Class Overrides

		#region ControlUIElement

		/// <summary>
		/// Returns the main UI element cast to the ControlUIElement type (read-only).
		/// </summary>
		protected override ControlUIElementBase ControlUIElement 
		{
			get
			{
				return (UltraTextEditorUIElement)this.mainElement;
			}
		}

		#endregion ControlUIElement

		#region UIElement

		/// <summary>
		/// Returns the main UI element of the control (read-only).
		/// </summary>
		[ Browsable( false ) ]
		[ LocalizedDescription("LD_UltraTextEditor_P_UIElement") ]
		[ LocalizedCategory("LC_Misc") ]
		public UltraTextEditorUIElement UIElement
		{
			get
			{
				return this.ControlUIElement as UltraTextEditorUIElement;
			}
		}

		#endregion UIElement
        
		#region PasswordChar

		/// <summary>
        /// The character that will be displayed for each character typed into the control.
        /// </summary>
        [ LocalizedDescription("LD_UltraTextEditor_P_PasswordChar") ]
		[ LocalizedCategory("LC_Behavior")]
        public char PasswordChar
        {
            get { return this.passwordChar; }
            set
            {
                if ( value != this.passwordChar )
                {
                    this.passwordChar = value;

                    this.NotifyPropChange( PropertyID.PasswordChar );

                    // While editing, the live TextBox is updated directly; otherwise the children
                    // are rebuilt so the display shows the new mask.
                    if ( this.ControlEditor.IsInEditMode )
                        ((TextBox)this.ControlEditor.TextBox).PasswordChar = value;
					else
						this.UIElement.DirtyChildElements( );
                }
            }
        }

		#endregion PasswordChar

		#region Multiline

		/// <summary>
		/// A value that determines if the editor should allow multiple lines of text.
		/// </summary>
		[ LocalizedCategory("LC_Behavior")]
		[ LocalizedDescription("LD_UltraTextEditor_P_Multiline")]
		public bool Multiline
		{          
			get { return this.multiline; }

			set
			{
				if ( value != this.multiline )
				{
                    this.multiline = value;

                    // When multiline=false and autosize=true, size the control to the preferred size.
                    //
                    if ( !value && this.autoSize )
                        this.AutoSizeControl( );

                    this.NotifyPropChange( PropertyID.Multiline );
                    
					if ( this.ControlEditor.IsInEditMode )
						((TextBoxBase)this.ControlEditor.TextBox).Multiline = value;
					else
						this.UIElement.DirtyChildElements();
				}
			}
		}

		#endregion Multiline

		#region WordWrap

		/// <summary>
        /// A value that determines if the wordwrap setting should be used.
        /// </summary>
		[ LocalizedDescription("LD_UltraTextEditor_P_WordWrap")]
		[ LocalizedCategory("LC_Behavior")]
		public bool WordWrap
		{
			get { return this.wordWrap; }

			set
			{
				if ( value != this.wordWrap )
				{
					this.wordWrap = value;

					this.NotifyPropChange( PropertyID.WordWrap );

					// Outside edit mode the owner reads WordWrap through WrapText when it draws.
					if ( this.ControlEditor.IsInEditMode )
						((TextBoxBase)this.ControlEditor.TextBox).WordWrap = value;
				}
			}
		}

		#endregion WordWrap

        #region ControlEditor

        EmbeddableEditorBase IProvidesEmbeddableEditor.Editor 
        {
            get
            {
                IProvidesEmbeddableEditor me = this;
                if ( me != null ) 
                    return this.ProvidedEditor; 

                return null;
            }
        }

        #endregion ControlEditor

		#endregion Base Class Overrides

		#region Methods

        #region OnCreateControl

		/// <summary>
		/// Raises the CreateControl event.
		/// <br /><br />
		/// <b>Note:</b> The OnCreateControl method also allows derived classes to handle the event without attaching a delegate. 
		/// This is the preferred technique for handling the event in a derived class.
		///		<br /><br />	<blockquote><b>Note to Inheritors:</b> When overriding OnCreateControl in a derived class, be sure to call the base class's OnCreateControl method so that registered delegates receive the event.</blockquote>
		/// </summary>
		protected override void OnCreateControl()
		{
			base.OnCreateControl( );

			// The handler is attached each time a handle is created, so recreating the handle
			// attaches it again.
			base.PropertyChanged += new PropChangeEventHandler(this.PropertyChangedHandler);

			// Auto resize the control based on text and style since the EmbeddableElement
			// can't get its preferredsize until it has the control.
			//
			if (this.AutoSize && !this.Multiline)
				this.AutoSizeControl();

			// Hook into the parent form's Activated and Deactivate events.
			//
			Form parentForm = TextEditorControlBase.GetParentForm( this );
			if ( null != parentForm )
			{
				parentForm.Activated += new EventHandler( this.OnFormActivate );
				parentForm.Deactivate += new EventHandler( this.OnFormDeactivate );
			}
		}

        #endregion OnCreateControl

		#region IsInputKey

		/// <summary>
		/// Determines whether the specified key is an input key that the control handles.
		/// </summary>
		/// <param name="keyData">The key to test.</param>
		/// <returns>True if the key is an input key; otherwise, false.</returns>
		protected override bool IsInputKey( Keys keyData ) 
		{
			// Tab and Shift+Tab are claimed as input keys so they reach OnEditorKeyDown instead of
			// being used for dialog navigation.
			if ( keyData == Keys.Tab || keyData == ( Keys.Shift | Keys.Tab ) )
				return true;

			return this.ControlEditor.IsInputKey( keyData );
		}

		#endregion IsInputKey

		#region IsInputChar

		/// <summary>
		/// Determines whether a character is an input character that the base class recognizes.
		/// </summary>
		/// <param name="charCode">The character to test.</param>
		/// <returns>True if the character should be sent directly to the base control and not preprocessed; otherwise, false.</returns>
		protected override bool IsInputChar( char charCode )
		{
			// Windows Forms checks IsInputChar to decide whether to move the focus to the next
			// control for key combinations like Alt+Down. So return true for the input chars
			// until the ALT key is pressed. When the alt key is pressed, we'll return false.
			//
			if ( ( ModifierKeys & Keys.Alt ) == Keys.Alt )
                return false;

			return true;
		}

		#endregion IsInputChar

		#region ScrollToCaret

		/// <summary>
		/// Causes the control scroll its contents to the current caret position.
		/// </summary>
		public void ScrollToCaret( )
		{
			((TextBoxBase)this.ControlEditor.TextBox).ScrollToCaret( );
		}

		#endregion ScrollToCaret

		#region ResetX methods

		#region ResetAcceptsTab

        /// <summary>
        /// Resets the <see cref="AcceptsTab"/> property to its default state. 
        /// </summary>
        [EditorBrowsable( EditorBrowsableState.Advanced )]
        public void ResetAcceptsTab()
        {
            this.AcceptsTab = false;
        }

		#endregion ResetAcceptsTab

		#region ResetAcceptsReturn

        /// <summary>
        /// Resets the <see cref="AcceptsReturn"/> property to its default state. 
        /// </summary>
        [EditorBrowsable( EditorBrowsableState.Advanced )]
        public void ResetAcceptsReturn()
        {
            this.AcceptsReturn = false;
        }

		#endregion ResetAcceptsReturn

		#region ResetMultiline

		/// <summary>
        /// Resets the <see cref="Multiline"/> property to its default state.
        /// </summary>
        [EditorBrowsable( EditorBrowsableState.Advanced )]
        public void ResetMultiline()
        {
            this.Multiline = false;
            
            this.mainElement.DirtyChildElements();
        }

		#endregion ResetMultiline

		#region ResetPasswordChar

		/// <summary>
        /// Resets the <see cref="PasswordChar"/> property to its default state. 
        /// </summary>
        [EditorBrowsable( EditorBrowsableState.Advanced )]
        public void ResetPasswordChar()
        {
            this.PasswordChar = '\0';
            
            this.mainElement.DirtyChildElements();
        }

		#endregion ResetPasswordChar

		#region ResetScrollbars

		/// <summary>
        /// Resets the <see cref="Scrollbars"/> property to its default state. 
        /// </summary>
        [EditorBrowsable( EditorBrowsableState.Advanced )]
        public void ResetScrollbars()
        {
            this.scrollBars = ScrollBars.None;
            
            this.mainElement.DirtyChildElements();
        }

		#endregion ResetScrollbars

		#region ResetWordWrap

		/// <summary>
        /// Resets the <see cref="WordWrap"/> property to its default state. 
        /// </summary>
        [EditorBrowsable( EditorBrowsableState.Advanced )]
        public void ResetWordWrap()
        {
			this.WordWrap = true;

			this.mainElement.DirtyChildElements();
        }

		#endregion ResetWordWrap

		#endregion ResetX methods

		#region ShouldSerializeX methods

		#region ShouldSerializePasswordChar

		/// <summary>
        /// Returns true if the <see cref="PasswordChar"/> property needs to be serialized. 
        /// </summary>
        protected bool ShouldSerializePasswordChar()
        {
            return this.PasswordChar != '\0';
        }

		#endregion ShouldSerializePasswordChar
        
		#region ShouldSerializeScrollbars

		/// <summary>
        /// Returns true if the <see cref="Scrollbars"/> property needs to be serialized. 
        /// </summary>
        protected bool ShouldSerializeScrollbars()
        {
            return this.scrollBars != ScrollBars.None;
		}

		#endregion ShouldSerializeScrollbars

		#region ShouldSerializeWordWrap

		/// <summary>
        /// Returns true if the <see cref="WordWrap"/> property needs to be serialized. 
        /// </summary>
        protected bool ShouldSerializeWordWrap()
        {
            return (this.WordWrap != true);
        }

		#endregion ShouldSerializeWordWrap
		
		#endregion ShouldSerializeX methods

		#region SynchronizeEditorProperties

		// Synchronize properties from editor to editorCopy.
		//
		internal void SynchronizeEditorProperties( )
		{
			// Both editors must exist before syncing; if either is null, nothing is copied.
			if ( null == this.editor || null == this.editorCopy )
				return;

			this.editorCopy.AcceptsReturn = this.editor.AcceptsReturn;
			this.editorCopy.AcceptsTab = this.editor.AcceptsTab;
			this.editorCopy.ScrollBars = this.editor.ScrollBars;
		}

		#endregion // SynchronizeEditorProperties

		#endregion Methods

		#region Internal methods and props

		internal EditorWithTextUIElement EditorWithTextElement
		{
			get
			{
				// Returns null until the children have been positioned and include an editor
				// element.
				return this.mainElement.GetDescendant( typeof( EditorWithTextUIElement ) ) as EditorWithTextUIElement;
			}
		}

		/// <summary>
		/// True if the multiline property is set to true
		/// </summary>
		protected internal override bool IsMultiline
		{
			get
			{
				return this.Multiline;
			}
		}
		#endregion Internal methods and props

		#region ResolveAppearance (requestedProps by ref)

		/// <summary>
		/// Resolves the Appearance of the control.
		/// </summary>
		/// <param name="appData">Appearance data.</param>
		/// <param name="requestedProps">Requested props. The appearance resolver notes down unresolved props and returns.</param>
		protected internal override void ResolveControlAppearance( ref AppearanceData appData, ref AppearancePropFlags requestedProps )
		{
			// The control's own appearance is merged first; only flags still requested after that
			// fall back to control properties or system colors.
			if ( this.HasAppearance )
				this.Appearance.MergeData( ref appData, ref requestedProps );

			// If any property is still unresolved then resolve it directly.
			//
			if ( (requestedProps & AppearancePropFlags.BackColor) != 0 )
			{
				if ( ! appData.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
				{
					appData.BackColor = this.BackColor;
					requestedProps &= ~AppearancePropFlags.BackColor;
				}
			}

			if ( (requestedProps & AppearancePropFlags.ForeColor) != 0 )
			{
				if ( ! appData.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) )
				{
					appData.ForeColor = this.ForeColor;
					requestedProps &= ~AppearancePropFlags.ForeColor;
				}
			}

			if ( (requestedProps & AppearancePropFlags.BackColorDisabled) != 0 )
			{
				if ( ! appData.HasPropertyBeenSet( AppearancePropFlags.BackColorDisabled ) )
				{
					appData.BackColorDisabled = SystemColors.Control;
					requestedProps &= ~AppearancePropFlags.BackColorDisabled;
				}
			}

			if ( (requestedProps & AppearancePropFlags.ForeColorDisabled) != 0 )
			{
				if ( ! appData.HasPropertyBeenSet( AppearancePropFlags.ForeColorDisabled ) )
				{
					appData.ForeColorDisabled = SystemColors.ControlDark;
					requestedProps &= ~AppearancePropFlags.ForeColorDisabled;
				}
			}

			if ( (requestedProps & AppearancePropFlags.BorderColor) != 0 )
			{
				if ( ! appData.HasPropertyBeenSet( AppearancePropFlags.BorderColor ) )
				{
					appData.BorderColor = this.ForeColor; 
					requestedProps &= ~AppearancePropFlags.BorderColor;
				}
			}

			if ( (requestedProps & AppearancePropFlags.ImageBackground) != 0 )
			{
				if ( ! appData.HasPropertyBeenSet( AppearancePropFlags.ImageBackground ) )
				{
					// An image supplied by the merged appearance is kept; the control's background
					// image fills it only when none was set.
					if ( null == appData.ImageBackground )
						appData.ImageBackground = this.BackgroundImage;
					requestedProps &= ~AppearancePropFlags.ImageBackground;
				}
			}

			if ( (requestedProps & AppearancePropFlags.Cursor) != 0 )
			{
				if ( ! appData.HasPropertyBeenSet( AppearancePropFlags.Cursor ) )
				{
					if ( null == appData.Cursor )
						appData.Cursor = this.Cursor;
					requestedProps &= ~AppearancePropFlags.Cursor;
				}
			}
		}

		#endregion // ResolveAppearance
       
        #region OnEditorKeyDown
        
		/// <summary>
		/// Called when the embedded edit control processes the keydown event.
		/// </summary>        
		protected override void OnEditorKeyDown( object sender, KeyEventArgs args )
		{
            // fire keydown event
			//
			base.OnKeyDown( args );

			if ( args.Handled )
				return;

			// if tab was pressed, we must handle this event since we are not deriving from TextBox
			//
			bool callEmbeddable = false;
			// Tab and Shift+Tab are handled here because the control does not derive from TextBox,
			// which would otherwise move focus itself.
			if ( args.KeyData == Keys.Tab || args.KeyData == ( Keys.Shift | Keys.Tab ) )
			{
				// In a multiline control that accepts tab, the key is left for the text box to
				// insert a tab character.
				if ( this.Multiline && this.AcceptsTab )
					return;

				callEmbeddable = true;

                // Edit mode is left before focus moves, unless AlwaysInEditMode keeps the editor
                // active.
                if ( this.ControlEditor.IsInEditMode && ! this.AlwaysInEditMode )
					this.ControlEditor.ExitEditMode( true, true );
								
				bool goForwards = true;
				if ((ModifierKeys & Keys.Shift) == Keys.Shift)
                    goForwards = false;

				if ( TextEditorControlBase.IsOnUserControl( this ) )
				{
					// The control should not enter edit mode automatically when the focus
					// arrives through the tab key.
					//
					this.dontEnterEditModeOnFocus = true;					
					try
                    {
						if ( this.Focus( ) )
							args.Handled = this.ProcessDialogKey( args.KeyData );
                    }
					finally
					{
						this.dontEnterEditModeOnFocus = false;
					}
					return;
				}
				else
				{
                    this.SetFocusToNextControl( goForwards );
				}
			}

			// Keys that were not Tab are forwarded to the embedded editor; Tab has already been
			// handled above.
			if (!callEmbeddable)
			{
				// we must forward this to the embeddable
				//
				IEmbeddableTextBoxListener editCast = this.ControlEditor;

				editCast.OnKeyDown( args );
			}
		}

        #endregion OnEditorKeyDown

        #region OnEditorMouseDown
		
		/// <summary>
		/// Called when the Editable textboxui element is clicked
		/// </summary>     
		private void OnEditorMouseDown( object sender, EmbeddableMouseDownEventArgs e )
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

        #endregion OnEditorMouseDown

        #region OnEditorMouseUp
		
		/// <summary>
		/// Called when the mouse button is released over the Editable textboxui element
		/// </summary>     
		private void OnEditorMouseUp( object sender, EmbeddableMouseEventArgs e )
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

        #region About

        [LocalizedDescription("LD_UltraTextEditor_P_About"),
        LocalizedCategory("LC_Design"), 
        EditorBrowsable(EditorBrowsableState.Never),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
        ParenthesizePropertyName( true ),
        Editor(typeof(AboutDialogEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [DesignOnly(true)]
        public object About
        {
            get { return null; }
        }

        #endregion About

        #region UltraLicensedComponent

        UltraLicense IUltraLicensedComponent.License
        {
            get { return this.license; }
        }        
        #endregion        

        #region Public Overrides

        #region BackColor

        [EditorBrowsable(EditorBrowsableState.Never)]
        [Browsable(false)]
		public override Color BackColor 
        {
            get { return base.BackColor; }
            set
            {
                base.BackColor = value; 
                // The value is mirrored into Appearance, which is the source used when the control
                // draws.
                this.Appearance.BackColor = value;
            }
        }
        #endregion rendering BackColor

        #region BackgroundImage
        [EditorBrowsable(EditorBrowsableState.Never)]
        [Browsable(false)]
        public override Image BackgroundImage 
        {
            get { return base.BackgroundImage; }
            set
            {
                base.BackgroundImage = value; 
                this.Appearance.ImageBackground = value;
            }
        }
        #endregion

        #region Font
        [EditorBrowsable(EditorBrowsableState.Never)]
        [Browsable(false)]
        public override Font Font 
        {
            get { return base.Font; }
            set
            {				
                base.Font = value;
                // Each font attribute is copied into FontData so the resolved appearance matches
                // the control font.
                if ( this.Font != null )
                {
                    this.Appearance.FontData.Name = base.Font.Name;
                
					this.Appearance.FontData.SizeInPoints = base.Font.SizeInPoints;

					this.Appearance.FontData.Bold =
						base.Font.Bold ? DefaultableBoolean.True : DefaultableBoolean.False;

					this.Appearance.FontData.Italic = 
						base.Font.Italic ? DefaultableBoolean.True : DefaultableBoolean.False;

					this.Appearance.FontData.Strikeout = 
						base.Font.Strikeout ? DefaultableBoolean.True : DefaultableBoolean.False;
				
					this.Appearance.FontData.Underline = 
						base.Font.Underline ? DefaultableBoolean.True : DefaultableBoolean.False;
                }
            }
        }
        #endregion

        #region ForeColor
        [EditorBrowsable(EditorBrowsableState.Never)]
        [Browsable(false)]
        public override Color ForeColor 
        {
            get { return base.ForeColor; }
            set
            {
                base.ForeColor = value; 
                this.Appearance.ForeColor = value;
            }
        }
        #endregion rendering ForeColor

        #region Cursor
        [EditorBrowsable(EditorBrowsableState.Never)]
        [Browsable(false)]
        public override Cursor Cursor 
        {
            get { return base.Cursor; }
            set
            {
                base.Cursor = value; 
                this.Appearance.Cursor = value;
            }
        }

		#endregion
        #endregion Public Overrides

        #region Public Properties

		#region AcceptsReturn

		/// <summary>
		/// A value that determines if the return key is accepted as input by the control.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[LocalizedDescription("LD_UltraTextEditor_P_AcceptsReturn")]
		[LocalizedCategory("LC_Behavior")]
		public bool AcceptsReturn
		{
			get { return this.ControlEditor.AcceptsReturn; }

			set
			{
				if ( value != this.ControlEditor.AcceptsReturn )
				{
					// Both the control editor and the provided editor are updated so they stay in
					// step.
					this.ControlEditor.AcceptsReturn = value;
					this.ProvidedEditor.AcceptsReturn = value;

					this.NotifyPropChange( PropertyID.AcceptsReturn );
				}
			}
		}

		#endregion AcceptsReturn

		#region AcceptsTab

		/// <summary>
		/// A value that determines if the tab key is accepted as input by the control.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LD_UltraTextEditor_P_AcceptsTab")]
		public bool AcceptsTab
		{
			get { return this.ControlEditor.AcceptsTab; }

			set
			{
				if ( value != this.ControlEditor.AcceptsTab )
				{
					this.ControlEditor.AcceptsTab = value;
					this.ProvidedEditor.AcceptsTab = value;

					this.NotifyPropChange( PropertyID.AcceptsTab );
				}
			}
		}

		#endregion AcceptsTab

		#region Scrollbars

		/// <summary>
		/// Determines which scroll bars are displayed by the control.
		/// </summary>
		[LocalizedDescription("LD_UltraTextEditor_P_Scrollbars")]
		[LocalizedCategory("LC_Behavior")]
        public System.Windows.Forms.ScrollBars Scrollbars 
        { 
            get
            {
                return this.scrollBars;
            }

            set
            {
				if ( value != this.scrollBars )
				{
					this.scrollBars = value;

					this.NotifyPropChange( PropertyID.Scrollbars );
				}
            }
        }

        #endregion Scrollbars

		#region TextChanged

		/// <summary>
		/// Occurs when the text of the control changes.
		/// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        [Browsable(false)]
		public new event EventHandler TextChanged
		{
			add { base.TextChanged += value; }
			remove { base.TextChanged -= value; }
		}

		#endregion TextChanged

		#region Text
		
		/// <summary>
		/// The text assigned to the control.
		/// </summary>
        [LocalizedDescription("LD_UltraTextEditor_P_Text")]
		[LocalizedCategory("LC_Data")]
		[Bindable(true)]
		public override string Text
		{
            get
            {
                // Outside edit mode, the cached text is returned with casing applied; a null cache
                // becomes NullText.
                if ( ! this.ControlEditor.IsInEditMode )
                {
                    if ( null == this.textValue )
                        this.textValue = this.NullText;
                    else if ( CharacterCasing.Upper == this.CharacterCasing )
                        this.textValue = this.textValue.ToUpper( System.Globalization.CultureInfo.CurrentCulture );
                    else if ( CharacterCasing.Lower == this.CharacterCasing )
                        this.textValue = this.textValue.ToLower( System.Globalization.CultureInfo.CurrentCulture );
                    return this.textValue;
                }
                
                // The flag prevents a recursion while the value is being retrieved.
                if ( !this.isInGetValue && this.ControlEditor.IsValid && null != this.ControlEditor.Value )
				{
                    this.textValue = this.ControlEditor.Value.ToString ();
                    return this.textValue;
                }

				if ( null == this.textValue )
					this.textValue = NullText;

                return this.textValue;
            }
			set
			{
				if ( value == this.textValue )
					return;

                try
                {
                    // Outside edit mode, only the cache is updated and ValueChanged is raised
                    // here; in edit mode the editor's Value setter is left to report the change.
                    if ( ! this.ControlEditor.IsInEditMode )
                    {
                        this.textValue = value;

                        this.mainElement.DirtyChildElements( true );
                        
                        this.NotifyPropChange( PropertyID.Text );

                        this.FireValueChanged( new EventArgs() );

                        base.OnTextChanged (new EventArgs() );
						return;
                    }

                    if ( value != null )
                    {
                        this.textValue = value.ToString ();
                    }
                    else
                    {
                        this.textValue = null;
                    }

                    this.ControlEditor.Value = value;

                    this.mainElement.DirtyChildElements( true );

                    this.NotifyPropChange( PropertyID.Text );

                    // Fire the TextChanged
                    //
                    base.OnTextChanged (new EventArgs() );
                }
                finally
                {
                    // Runs on every exit path, so setting Text in code never leaves the control
                    // marked as modified.
                    this.Modified = false;
                }
            }
		}

		#endregion Text

        #endregion Public Properties


		#region EditorWithText class implementation

		#region CreateEditorWithText
		
		/// <summary>
		/// Creates an EditorWithText object 
		/// </summary>
		/// <returns>an EditorWithtText object</returns>
		protected override EditorWithText CreateEditorWithText( )
        {
            return new EditorWithText( );
        }
		
		#endregion CreateEditorWithText

		#region CreateEditorWithText
		
		/// <summary>
		/// Creates an EditorWithText object 
		/// </summary>
		/// <param name="owner">the ownerbase object to exist on the editor</param>
		/// <returns>an EditorWithText object</returns>
		protected override EditorWithText CreateEditorWithText( EmbeddableEditorOwnerBase owner )
        {
            return new EditorWithText( owner );
        }
		
		#endregion CreateEditorWithText

		#region CreateOwner
		
		/// <summary>
		/// returns an EditorWithTextOwner object to be the owner of the Editor object 
		/// </summary>
		/// <returns>an EditorWithTextOwner object</returns>
		protected override EmbeddableEditorOwnerBase CreateOwner( )
        {
            return new EditorWithTextOwner( this );
        }
		
		#endregion CreateOwner
        
		#endregion EditorWithText class implementation
	}

    #region EditorWithTextOwner


	/// <summary>
	/// The embedded editor owner to be used in conjunction with a UltraTextEditor control
	/// </summary>
	public class EditorWithTextOwner : TextEditorControlOwnerBase
	{
        private UltraTextEditor control = null;
		private EditorWithText editor = null;

        #region Constructor
		/// <summary>
		/// Constructor for the EditorWithTextOwner
		/// </summary>
		/// <param name="control">The owning control.</param>
		public EditorWithTextOwner( UltraTextEditor control ) : base(control)
        {
            // A null control is rejected here because the base call and ControlEditor both depend
            // on it.
            if ( control == null )
				throw new ArgumentException( SR.GetString("LE_V2_Exception_3") );

			// The cast adds nothing, since the parameter is already typed as UltraTextEditor.
			this.control = (UltraTextEditor)control;
			
			this.editor = this.control.ControlEditor;
		}
		#endregion Constructor

        #region GetPasswordChar
		/// <summary>
		/// Used to determine the PasswordChar to use for the embedded editors
		/// </summary>
		/// <param name="ownerContext"></param>
		/// <param name="passwordChar"></param>
		/// <returns></returns>
		public override bool GetPasswordChar(object ownerContext, out char passwordChar)
        {
            passwordChar = this.control.PasswordChar;
            return true;
        }
        #endregion GetPasswordChar

        #region WrapText
		/// <summary>
		/// Used to determine the WrapText setting to use for the embedded editors
		/// </summary>
		/// <param name="ownerContext"></param>
		/// <returns></returns>
		public override bool WrapText(object ownerContext)
        {
            return this.control.WordWrap;
        }
        #endregion WrapText

		#region DrawAsActive
        
		/// <summary>
		/// Determines whether the embeddable element should draw itself as active or inactive.
		/// </summary>
		/// <param name="ownerContext"></param>
		/// <returns></returns>
		public override DefaultableBoolean DrawAsActive( object ownerContext )
		{
            // We want to always draw active in the designer.
            //
			if ( this.DesignMode )
                return DefaultableBoolean.True;
            
			// In a non-standard display style with AlwaysInEditMode, the look follows focus and
			// hot tracking.
			if ( this.control.AlwaysInEditMode && this.control.DisplayStyle != EmbeddableElementDisplayStyle.Standard )
			{
				// Draw active if the control has focus or the mouse is over the element.
				//
                if ( this.control.ContainsFocus )
                    return DefaultableBoolean.True;

                UltraTextEditorUIElement mainElement = this.control.UIElement;
                if ( null != mainElement )
                {
                    if ( mainElement.IsMouseOverElement )
                        return DefaultableBoolean.True; 
                    else
                        return DefaultableBoolean.False; 
                }
			}

            // Get the form.
            //
            Form parentForm = TextEditorControlBase.GetParentForm( this.control );

            // If the display style is standard then always draw active. Otherwise draw inactive
            // when the control is not on the active form.
            //
            if ( this.control.DisplayStyle != EmbeddableElementDisplayStyle.Standard )
            {
                // Non-standard styles draw inactive when the control's form is not the active
                // form.
                if ( ! Utilities.IsControlOnActiveForm( this.control ) )
                    return DefaultableBoolean.False;
            }

			// Default leaves the choice to the editor's own rules.
			return DefaultableBoolean.Default;
		}
		#endregion DrawAsActive

        #region GetTextBoxScrollBars
		/// <summary>
		/// Used to determine the TextBoxScrollBars setting to use for the embedded editors
		/// </summary>
		/// <param name="ownerContext"></param>
		/// <returns></returns>
		public override ScrollBars GetTextBoxScrollBars(object ownerContext)
        {
            return this.control.Scrollbars;
        }
		#endregion GetTextBoxScrollBars
        
		#region IsKeyMapped

		/// <summary>
		/// Indicates if a given keystroke is mapped or not
		/// </summary>
		/// <param name="keyData">The key data to check</param>
		/// <param name="element">An optional element that can influence the result of the function</param>
		/// <returns></returns>
		public override bool IsKeyMapped( Keys keyData, EmbeddableUIElementBase element )
		{
            // Only a plain Tab is released to the text box here; Shift+Tab stays mapped below even
            // when tabs are accepted.
            if ( keyData == Keys.Tab && this.control.AcceptsTab && this.control.Multiline )
                return false;

			// Tab and Shift+Tab should be treated as key mapped.
			//
            if ( keyData == Keys.Tab || keyData == ( Keys.Shift | Keys.Tab ) )
                return true;
			
			// Return is not treated as key mapped in multiline mode when the control accepts return.
			//
			if ( keyData == Keys.Return && this.control.Multiline && this.control.AcceptsReturn )
				return false;

            // Space is never mapped, so it always reaches the text as a character.
            if ( keyData == Keys.Space )
                return false;

			return this.control.InternalIsInputKey( keyData );
		}

        #endregion IsKeyMapped
    }

    #endregion EditorWithTextOwner

    #region Designers

    #region UltraTextEditorDesigner

    /// <summary>
	/// Designer for the <see cref="UltraTextEditor"/> control
	/// </summary>
	public class UltraTextEditorDesigner: UltraControlDesigner
    {
		/// <summary>
		/// Returns the SelectionRules for the object being designed.
		/// </summary>
		public override SelectionRules SelectionRules
		{
			get
			{
				UltraTextEditor ultraTextEditor = this.Control as UltraTextEditor;

				// A single-line autosized control gets its height from the font, so only the
				// vertical handles are removed; width stays sizeable.
				if (ultraTextEditor != null && ultraTextEditor.AutoSize && !ultraTextEditor.Multiline)
				{
					// if autosize is true and the control is not multiline, then we don't want to allow 
					// the control to be resized vertically

					// clear the top and bottom SelectionRules members
					return (base.SelectionRules & ~(SelectionRules.BottomSizeable | SelectionRules.TopSizeable));
				}
				else
					return base.SelectionRules;
				
			}
		}
    }
    #endregion UltraTextEditorDesigner
    #endregion Designers
}
