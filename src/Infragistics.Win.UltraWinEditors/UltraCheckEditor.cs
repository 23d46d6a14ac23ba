namespace Infragistics.Win.UltraWinEditors
{
	#region Using directives

	using System;
	using System.Security;
	using System.Security.Permissions;
	using System.Windows.Forms;
	using System.Drawing;
	using System.Drawing.Design;
	using System.ComponentModel;
	using Microsoft.Win32;
	using Infragistics.Shared;
	
	using System.Runtime.CompilerServices;
	using System.Windows.Forms.Design;
	using System.Runtime.InteropServices;

	#endregion Using directives

	/// <summary>
	/// A control class that implements a radio button, checkbox, or toggle switch button.
	/// </summary>
	[DefaultEvent("CheckedChanged")]
	[UltraLicense("UltraCheckEditor")]
	[DefaultProperty("Checked")]
	[ToolboxBitmap(typeof(UltraCheckEditor))]
	[Designer(typeof(UltraControlDesigner))]
	[LicenseProvider(typeof(UltraLicenseProvider))]
	public class UltraCheckEditor : UltraControlBase, IProvidesEmbeddableEditor, IUltraLicensedComponent
	{
		// default properties		
		private const CheckState defaultCheckState = CheckState.Unchecked;
		private const bool defaultChecked = false;
		private const ContentAlignment defaultCheckAlign = ContentAlignment.MiddleLeft;
		private const EditCheckStyle defaultStyle = EditCheckStyle.CheckBox;
		private const bool defaultThreeState = false;
		private static readonly bool defaultUseMnemonics = false;

        // default control size
        private static readonly int defaultControlWidth = 120;
        private static readonly int defaultControlHeight = 20;

		// license help
		private UltraLicense license = null;
		 
		// transparency
		private Color transparentColor = Color.Transparent;

		// editor window is a private component since we dont want user to go clicking around
		// the editor appearance, etc. at design time
		private System.ComponentModel.Container components = null;

        // The CheckEditor instance.  This does the bulk of the work associated the the editor.
        private CheckEditor checkEditor = null;
				
		// the provided editor
		private CheckEditor providedEditor  = null;

		// appearance related
		SubObjectPropChangeEventHandler subObjectPropChangeHandler = null;
		private AppearanceHolder appearanceHolder = null;

        // Define fields for the events exposed on the CheckEditor.
        private CheckEditor.BeforeCheckStateChangedHandler beforeCheckStateChanged;
        private CheckEditor.AfterCheckStateChangedHandler afterCheckStateChanged;
        private CheckEditor.ValidateCheckStateHandler validateCheckState;

        // Define the private fields for the UltraCheckEditor events.
        private EventHandler checkedChanged;
        private EventHandler checkedValueChanged;
        private EventHandler checkStateChanged;
                
		// Element classes
		private UltraCheckControlUIElement mainElement = null;

		private CheckControlOwnerInfo ownerInfo = null;

		private EmbeddableMouseDownEventHandler editorMouseDownEventHandler = null;

		#region UseMnemonics

		private bool useMnemonics	 = UltraCheckEditor.defaultUseMnemonics;

		#endregion // UseMnemonics

		#region ButtonStyle

		private UIElementButtonStyle buttonStyle = UIElementButtonStyle.Default;

		#endregion

		/// <summary>
		/// Starts as false to match the default Unchecked state, so the first change to Checked
		/// raises CheckedChanged.
		/// </summary>
		private bool lastCheckedValue = false;
		/// <summary>
		/// Holds a bool or DBNull; the setter maps null to DBNull.
		/// </summary>
		private object checkedValue = false;

        /// <summary>
        /// Initializes a new instance of the <see cref="UltraCheckEditor"/> class.
        /// </summary>
		public UltraCheckEditor()
		{
			// license manager
			try
			{
				// A missing license file is ignored, which leaves license null.
				license = System.ComponentModel.LicenseManager.Validate(typeof(UltraCheckEditor), this) as UltraLicense;
			}
			catch( System.IO.FileNotFoundException )
			{
			}
	
			// Lets BackColor be set to a transparent color.
			this.SetStyle(ControlStyles.SupportsTransparentBackColor, true);
    
            this.InitializeComponent();

		}

		/// <summary>
		/// Each call adds the same cached handler again, so hooking an element twice makes the
		/// handler run twice.
		/// </summary>
		internal void HookIntoEditorMouseEvents(EmbeddableUIElementBase element)
		{
			element.MouseDown += this.EditorMouseDownEventHandler;
		}

		/// <summary>
		/// The delegate is cached so that the same instance is used for every hook.
		/// </summary>
		private EmbeddableMouseDownEventHandler EditorMouseDownEventHandler
		{
			get
			{
				if ( this.editorMouseDownEventHandler == null )
				{
					this.editorMouseDownEventHandler = new EmbeddableMouseDownEventHandler(this.Editor_MouseDown);
				}

				return this.editorMouseDownEventHandler;
			}
		}
	
		
		private void Editor_MouseDown( object sender, EmbeddableMouseDownEventArgs e)
		{
			// Marks mouse-down messages from hooked editor elements as handled.
			e.EatMessage = true;

		}

	
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// The components container is disposed only when disposing is true. The editors and
			// the element are disposed on both paths.
			if( disposing && this.components != null )
				this.components.Dispose();
				
			if (this.checkEditor != null)
			{
				this.checkEditor.Dispose();
				this.checkEditor = null;
			}

			if (this.providedEditor != null)
			{
				this.providedEditor.Dispose();
				this.providedEditor = null;
			}

			// cleanup the element
			if ( this.mainElement != null )
			{
				this.mainElement.Dispose();
				this.mainElement = null;
			}

			base.Dispose(disposing);
		}
		#region Component Designer generated code
		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();			
		}
		#endregion

		#region Base Class Overrides
		
		/// <summary>
		/// Called when the control receives focus
		/// </summary>
		/// <param name="e">An EventArgs that contains the event data</param>
		protected override void OnGotFocus(EventArgs e)
		{
			// Focus is handed to the editor before the base class raises GotFocus.
			this.CheckEditor.Focus();

			base.OnGotFocus(e);
		}

		/// <summary>
		/// Called when the control is painted.  Calls the primary element's Draw method.
		/// </summary>
		/// <param name="pe">PaintEventArgs (information re graphic area to be drawn).</param>
		protected override void OnPaint(PaintEventArgs pe)
		{
			base.OnPaint (pe);
		}

		/// <summary>
		/// Called when ControlUIElement property is requested.
		/// </summary>
		/// <remarks>
		/// <para class="body">
		/// We want our controls to notify the caller immediately after the requested item is 
		/// instantiated to allows caller to place hooks into the item before any initialization 
		/// is required. Base implementation returns initialized ControlUIElement.
		/// </para>
		/// </remarks>
		protected override ControlUIElementBase ControlUIElement 
		{
			// The element is created lazily on first request and then reused until Dispose.
			get 
			{
				if ( null == this.mainElement )
					this.mainElement = new UltraCheckControlUIElement(this);

				return this.mainElement;
			}
		}

		#endregion

		/// <summary>
		/// Processes a dialog box access key.
		/// </summary>
		/// <param name="ch">The character to process.</param>
		/// <returns>true if the character is processed as a mnemonic of the control; otherwise, false.</returns>
		/// <remarks><seealso cref="UseMnemonics"/></remarks>
		protected override bool ProcessMnemonic( char ch )
		{

			#region ProcessMnemonic
			// The access key counts only when UseMnemonics is on and the character matches the
			// mnemonic in Text; otherwise the base class handles it.
			if( this.UseMnemonics && Control.IsMnemonic(ch, this.Text) )
			{
				// The state is toggled only if the control can take focus. If focus is refused,
				// false reports the key as unhandled.
				if( this.Focus() )
				{
					this.DoCheck();
					return true;
				}

				return false;
			}
			else
				return base.ProcessMnemonic( ch );

			#endregion // ProcessMnemonic
		}

        /// <summary>
        /// Ensures that keyboard input is properly handled.
        /// </summary>
        /// <param name="charCode">The character to check.</param>
        /// <returns>A System.Boolean indicating whether the character is an input character that the control recognizes.</returns>
        protected override bool IsInputChar( char charCode )
        {
			// If the Alt key is pressed, the character is not an input character.
            if((int)Keys.Alt == ((int)ModifierKeys & (int)Keys.Alt))
                return false;

            return true;
        }
        #region Primitive Editor related properties 

		internal Infragistics.Win.EmbeddableEditorOwnerBase OwnerInfo
		{			
			get			
			{
				if ( ownerInfo == null )					
					ownerInfo = new CheckControlOwnerInfo( this );				

				return ownerInfo;			
			}			
		}
		[
		Browsable(false),
		EditorBrowsable(EditorBrowsableState.Advanced),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public EmbeddableEditorBase Editor
		{			
			// The provided editor is a clone bound to OwnerInfo, kept apart from the internal
			// CheckEditor. Both are disposed with the control.
			get			
			{
				if ( providedEditor == null )				
					providedEditor = this.CheckEditor.Clone( this.OwnerInfo ) as CheckEditor;

				return providedEditor;			
			}		
		}

		internal bool IsDesignMode 
		{ 
			get
			{
				return this.DesignMode;
			}
		}
		/// <summary>
		/// The editor is created on first use and its events are wired once. All later access goes
		/// through this property, so the handlers are attached exactly once.
		/// </summary>
		internal CheckEditor CheckEditor
		{
			get
			{
				if (this.checkEditor == null)
				{					
					// create the new editor
					this.checkEditor = new CheckEditor();
					this.checkEditor.BeforeCheckStateChanged += new CheckEditor.BeforeCheckStateChangedHandler(this.CheckEditor_BeforeCheckChanged);
					this.checkEditor.AfterCheckStateChanged += new CheckEditor.AfterCheckStateChangedHandler(this.CheckEditor_AfterCheckChanged);
					this.checkEditor.ValidateCheckState += new CheckEditor.ValidateCheckStateHandler(this.CheckEditor_ValidateCheckState);
				}
				return this.checkEditor;
			}
		}
		
		#endregion Primitive Editor related properties 
		
		#region Editor Properties 
		#region Text

		/// <summary>
		/// Gets or sets the text associated with this control.
		/// </summary>
		/// <remarks>
		/// <p class="body">The <b>Text</b> property is used to specify the caption text of the editor.</p>
		/// </remarks>
		public override string Text
		{
			get 
			{
				return this.CheckEditor.Text;
			}
			set
			{				
				this.CheckEditor.Text = value;
				
				//update/dirty element 
				this.ControlUIElement.DirtyChildElements( true );
			}		
		}
		#endregion Text
		#region ThreeState

		/// <summary>
		/// Gets/sets whether the control represents a 3 state check box.
		/// </summary>
		[LocalizedDescription("LD_UltraCheckEditor_P_ThreeState")]
		[LocalizedCategory("LC_Appearance")]
		[Bindable(false)]
		[RefreshProperties(RefreshProperties.All)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public bool ThreeState
		{
			get
			{
				return this.CheckEditor.ThreeState;
			}
			set
			{
				// local variables
				CheckEditor check = this.CheckEditor;	

				//set property
				check.ThreeState = value;				

				// Updates editor to use properties specified
				this.SynchronizeEditorProperties();	

				//update/dirty element 
				this.ControlUIElement.DirtyChildElements( true );
			}
		}


		#endregion ThreeState
		#region CheckState

		/// <summary>
		/// Gets or sets value indicating whether the element is checked
		/// </summary>
		[LocalizedDescription("LD_UltraCheckEditor_P_CheckState")]
		[LocalizedCategory("LC_Appearance")]
		[RefreshProperties(RefreshProperties.All)]
		[Bindable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public CheckState CheckState
		{
			get
			{
				// The editor state is passed through the data filter in the editor-to-owner
				// direction before it is returned.
				return (System.Windows.Forms.CheckState)
						this.CheckEditor.GetDataFilteredDestinationValue( 
									ConversionDirection.EditorToOwner, 
									this.OwnerInfo, 
									this );
			}
			set
			{
				// The incoming value is filtered in the owner-to-editor direction, and the result
				// is cast back to CheckState before it is applied.
				value = (System.Windows.Forms.CheckState)this.CheckEditor.GetDataFilteredDestinationValue( value, ConversionDirection.OwnerToEditor, 
					this.OwnerInfo, this );

				// local variable
				CheckEditor check = this.CheckEditor;

				// set property
				check.CheckState = value;								

				//update/dirty element 
				this.ControlUIElement.DirtyChildElements( true );
			}
		}
		#endregion CheckState
		#region Checked
		/// <summary>
		/// Gets/sets if checkstate is checked
		/// </summary>
		[LocalizedDescription("LD_UltraCheckEditor_P_Checked")]
		[LocalizedCategory("LC_Appearance")]
		[Bindable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[RefreshProperties(RefreshProperties.All)]
		public bool Checked
		{
			get
			{
				// Indeterminate counts as checked here, so Checked is true for both Checked and
				// Indeterminate.
				if ( this.CheckEditor.CheckState == CheckState.Checked || 
					 this.CheckEditor.CheckState == CheckState.Indeterminate)
				{
					return true;
				}
				return false;
			}
			set
			{
				// Only Checked or Unchecked can be set through this property; Indeterminate is
				// reachable only through CheckState, CheckedValue or DoCheck.
				if (value)
				{
					this.CheckState = CheckState.Checked;
				}
				else
				{
					this.CheckState = CheckState.Unchecked;
				}

				//update/dirty element 
				this.ControlUIElement.DirtyChildElements( true );
			}
		}
		#endregion Checked

		#region CheckedValue
		/// <summary>
		/// Gets/sets the value associated with the checked state of the control.
		/// </summary>
		/// <remarks>
		/// <p class="body">The <b>CheckedValue</b> property represents the underlying value associated with the checked <b>CheckState</b>, 
		/// and is not used for indeterminate states.</p>
		/// <p class="body">When set, the <b>CheckedValue</b> must be a boolean value.</p>
		/// </remarks>
		[Bindable( true )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public object CheckedValue
		{
			get { return this.checkedValue; }
			set
			{
				// The operands are typed object, so this is a reference comparison: a freshly
				// boxed bool never equals the stored box, so assigning the same bool again still
				// runs the whole body.
				if ( value != this.checkedValue )
				{
					// Only bool, DBNull and null are accepted; any other type throws before any
					// state is touched.
					if ( !( value is bool ) && value != DBNull.Value && value != null )
						throw new Exception( SR.GetString( "LER_Exception_UltraCheckEditor_Invalid_CheckedValue" ) );

					// A null value is stored as DBNull, so the field never holds null once it has
					// been set through here.
					object newCheckedValue = value == null ? DBNull.Value : value;					

					// DBNull maps to Indeterminate, true to Checked and false to Unchecked.
					CheckState newState = CheckState.Indeterminate;
					if ( newCheckedValue is bool )
						newState = ((bool)newCheckedValue) ? CheckState.Checked : CheckState.Unchecked;

					// This goes through the CheckState setter, so the data filter and the editor's
					// own checks apply to the new state.
					this.CheckState = newState;

					// The state is read back, and the new value is stored only if the requested
					// state actually took effect. If the state was filtered or refused, the
					// previous value stays.
					if ( this.CheckState == newState )
					{
						// CheckedValue is allowed to be DBNull unlike the generic 
						// public API where there is no such concept
						this.checkedValue = newCheckedValue;

                        this.NotifyPropChange(PropertyID.CheckedValue);

						if ( this.UIElement != null )
							this.UIElement.DirtyChildElements( );
					}
				}
			}
		}
		#endregion CheckedValue
		#region CheckAlign


		/// <summary>
		/// Gets/sets the CheckAlign property which determines checkbox placement.
		/// </summary>
		[LocalizedDescription("LD_UltraCheckEditor_P_CheckAlign")]
		[LocalizedCategory("LC_Behavior")]
		[Bindable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public ContentAlignment CheckAlign
		{
			get
			{
				return this.CheckEditor.CheckAlign;
			}
			set
			{
				// local variables
				CheckEditor check = this.CheckEditor;	

				//set property
				check.CheckAlign = value;				

				// Updates editor to use properties specified
				this.SynchronizeEditorProperties();	

				//update/dirty element 
				this.ControlUIElement.DirtyChildElements( true );
			}
		}
		#endregion CheckAlign
		#region Style

		/// <summary>
		/// Gets/sets the Style property which can be used to style radiobuttons and check boxes to appear like
		/// standard buttons
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[LocalizedDescription("LD_UltraCheckEditor_P_Style")]
		[LocalizedCategory("LC_Behavior")]
		[Bindable(false)]
		public EditCheckStyle Style
		{
			get
			{
				return this.CheckEditor.Style;
			}
			set
			{
				// local variables
				CheckEditor check = this.CheckEditor;								

				// set property
				check.Style = value;								

				// Updates editor to use properties specified
				this.SynchronizeEditorProperties();	

				//update/dirty element 
				this.ControlUIElement.DirtyChildElements( true );
			}
		}
		#endregion Style

		
		#region Appearance

		/// <summary>
		/// Gets/sets the appearance of the control.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraCheckEditor_P_Appearance")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public AppearanceBase Appearance
		{
			get
			{
				// create appearance holder if needed
				if (this.appearanceHolder == null)
				{
					// The handler is attached once, at the time the holder is created.
					this.appearanceHolder = new AppearanceHolder();
					this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
				return this.appearanceHolder.Appearance;
			}
			set
			{
				// The new value is applied when there is no holder, the holder has no appearance,
				// or the reference differs. Assigning the same instance again raises no
				// notification.
				if (this.appearanceHolder == null || !this.appearanceHolder.HasAppearance || value != this.appearanceHolder.Appearance)
				{
					// create appearance holder if needed
					if (this.appearanceHolder == null)
					{
						this.appearanceHolder = new AppearanceHolder();
						this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.appearanceHolder.Appearance = value;   
					this.NotifyPropChange ( CheckEditorPropertyIds.Appearance );
				}
			}
		}


		/// <summary>
		/// Indicates whether the object has an appearance instance
		/// </summary>
		[Browsable (false), EditorBrowsable( EditorBrowsableState.Advanced )]
		public bool HasAppearance
		{
			get
			{
				return ( this.appearanceHolder != null && this.appearanceHolder.HasAppearance );
			}
		}


		#endregion Appearance

		#region HotTrackingAppearance

		/// <summary>
		/// Indicates whether the object has a hot tracking appearance instance
		/// </summary>
		[Browsable (false), EditorBrowsable( EditorBrowsableState.Advanced )]
		public bool HasHotTrackingAppearance
		{
			get
			{
				return this.CheckEditor.HasHotTrackingAppearance;
			}
		}


		/// <summary>
		/// Indicates the appearance that is used when the check box or radio button is hot-tracked
		/// </summary>
		[LocalizedDescription("LD_UltraCheckEditor_P_HotTrackingAppearance")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public AppearanceBase HotTrackingAppearance
		{
			get
			{
				return this.CheckEditor.HotTrackingAppearance;
			}
			set
			{
				this.CheckEditor.HotTrackingAppearance = value;
			}
		}

		#endregion HotTrackingAppearance

		#region ImageTransparentColor

		/// <summary>
		/// Determines which color in the image (bitmap) to treat as transparent
		/// </summary>
		[LocalizedDescription("LD_UltraTextEditor_P_ImageTransparentColor")]
		[LocalizedCategory("LC_Appearance")]
		public Color ImageTransparentColor
		{
			get
			{
                return this.transparentColor;
			}
			set
			{
                if ( value != this.transparentColor )
                {
                    this.transparentColor = value;

                    // set and instruct the check box to draw again
                    this.ControlUIElement.DirtyChildElements(true);
                    this.NotifyPropChange(PropertyID.ImageTransparentColor);
                }
			}
		}

		/// <summary>
		/// Returns true whena a non-default value has been applied.
		/// </summary>
		protected bool ShouldSerializeImageTransparentColor()
		{
            // Only a color other than Transparent is written out.
            return this.transparentColor != Color.Transparent;
		}
		
		#endregion ImageTransparentColor

		#region CheckedAppearance
		/// <summary>
		/// Determines the appearance of the control in the checked or pushed state.
		/// </summary>
		/// <remarks>
		/// <p class="body">In order to make a control appear in the pushed state at runtime, the <see cref="ContentAlignment"/> must be one of the following Windows 'Top', 'Bottom', 'Left', or 'Right' (aka Internet Explorer) <see cref="ContentAlignment"/> values.</p>
		/// </remarks>
		[LocalizedDescription("LD_UltraCheckEditor_P_CheckedAppearance")]
		[LocalizedCategory("LC_Appearance")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public AppearanceBase CheckedAppearance
		{
			get
			{
				return this.CheckEditor.CheckedAppearance;
			}
			set
			{
				this.CheckEditor.CheckedAppearance = value;
			}
		}
		#endregion CheckedAppearance
		
		#region IndeterminateAppearance
		/// <summary>
		/// Determines the appearance of the control when it is in the Indeterminate state.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// When set to 'Indeterminate', the <see cref="CheckState.Indeterminate"/> state exhibits the appearance specified by the <see cref="IndeterminateAppearance"/>. When set to any other value, the control will exhibit the appearance specified by the <see cref="Appearance"/> property.
		/// </p>
		/// <p class="body">
		/// In order to make a control appear in the Indeterminate state at runtime, the <see cref="ContentAlignment"/> must be one of the following Windows 'Top', 'Bottom', 'Left', or 'Right' (aka Internet Explorer) <see cref="ContentAlignment"/> values.
		/// </p>
		/// </remarks>
		[LocalizedDescription("LD_UltraCheckEditor_P_IndeterminateAppearance")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public AppearanceBase IndeterminateAppearance
		{
			get
			{
				return this.CheckEditor.IndeterminateAppearance;
			}
			set
			{
				this.CheckEditor.IndeterminateAppearance = value;
			}
		}
		#endregion IndeterminateAppearance

		#region UseMnemonics

		/// <summary>
		/// Indicates whether a hotkey is enabled using the 
		/// ampersand (&amp;) character in the text.
		/// </summary>
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LD_UltraCheckEditor_P_UseMnemonics")]
		public bool UseMnemonics
		{
			get
			{
				return this.useMnemonics;
			}
			set
			{
				if ( value != this.useMnemonics )
				{
					this.useMnemonics = value;

                    this.NotifyPropChange( PropertyID.UseMnemonics );

					if( this.UIElement != null )
						this.UIElement.DirtyChildElements( true );
				}
			}
		}

		/// <summary>
		/// Returns false if UseMnemonics is wasn't set by user explicitely.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public bool ShouldSerializeUseMnemonics()
		{
			return ( this.UseMnemonics != UltraCheckEditor.defaultUseMnemonics );
		}

		/// <summary>
		/// Resets the UseMnemonics property to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetUseMnemonics()
		{
			this.UseMnemonics = UltraCheckEditor.defaultUseMnemonics;
		}

		#endregion // UseMnemonics

		#region ButtonStyle
		/// <summary>
		/// Determines the 3d visual style of the checkbox element.
		/// </summary>
		/// <remarks>
		/// <p><b>Note: </b>The <see cref="ButtonStyle"/> will work fine by default with the <see cref="EditCheckStyle.RadioButton"/> style, however it may not be visiable with the <see cref="EditCheckStyle.CheckBox"/> style unless a background image is applied. <see cref="UIElementButtonStyle.Flat"/> or <see cref="UIElementButtonStyle.FlatBorderless"/> needs to be used to achieve the desired effect.</p>
		/// </remarks>
		[LocalizedDescription("LD_UltraCheckEditor_P_ButtonStyle")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue(UIElementButtonStyle.Default)]
		public UIElementButtonStyle ButtonStyle
		{
			get
			{
				return this.buttonStyle; 
			}

			set
			{
				if ( this.buttonStyle != value )
				{
					this.buttonStyle = value;

					// Before the handle exists, only the value is stored; the element is not
					// dirtied.
					if ( this.IsHandleCreated )
					{
						// refresh the checkbox element
						this.UIElement.DirtyChildElements();
					}
                    this.NotifyPropChange( PropertyID.ButtonStyle );
				}
			}
		}

		/// <summary>
		/// Returns the resolved 3d visual style of the checkbox element.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public UIElementButtonStyle ButtonStyleResolved
		{
			get
			{
				// Default resolves to Button.
				if ( this.buttonStyle == UIElementButtonStyle.Default )
					return UIElementButtonStyle.Button;

				return this.buttonStyle;
			}
		}
		#endregion ButtonStyle

		#region ResolveAppearance
		/// <summary>
		/// Resolve the appearance.
		/// </summary>
		/// <param name="appearance">The appearance data into which the resolved values are merged.</param>
		/// <param name="requestedProps">The properties that still need to be resolved.</param>
		public void ResolveAppearance( ref AppearanceData appearance, 
			ref AppearancePropFlags requestedProps )
		{
			// Checked and Indeterminate appearances are merged before the base Appearance, so they
			// take precedence. MergeData fills requested properties and clears them from
			// requestedProps, which leaves less for later sources to fill.
			if( 0 != requestedProps && this.CheckState == CheckState.Checked &&
				 this.CheckEditor.HasCheckedAppearance )
			{
				this.CheckEditor.CheckedAppearance.MergeData( ref appearance, ref requestedProps );
			}
			else if ( 0 != requestedProps && this.CheckState == CheckState.Indeterminate &&
					   this.CheckEditor.HasIndeterminateAppearance )
			{
				this.CheckEditor.IndeterminateAppearance.MergeData( ref appearance, ref requestedProps );
			}

			// The base Appearance fills only the properties that the state appearances left
			// unresolved.
			if ( 0 != requestedProps && this.HasAppearance )
				this.Appearance.MergeData( ref appearance, ref requestedProps );

			// If no source has set TextVAlign, it falls back to Middle, and that flag is then
			// removed from the request so later resolvers skip it.
			if ( 0 != ( (long)AppearancePropFlags.TextVAlign & (long)requestedProps ) 
				 && ! appearance.HasPropertyBeenSet( AppearancePropFlags.TextVAlign ) )
			{
				appearance.TextVAlign = VAlign.Middle;
				requestedProps &= ~(AppearancePropFlags.TextVAlign);
			}
				
		}

		#endregion ResolveAppearance

		#region SubObjectPropChangeHandler
		/// <summary>
		/// Returns an event handler for subobject property change 
		/// notifications.
		/// </summary>
		protected SubObjectPropChangeEventHandler SubObjectPropChangeHandler
		{
			get
			{
				if (this.subObjectPropChangeHandler == null)
					this.subObjectPropChangeHandler = new SubObjectPropChangeEventHandler(this.OnSubObjectPropChanged);

				return this.subObjectPropChangeHandler;
			}
		}
		#endregion SubObjectPropChangeHandler
	
		#region OnSubObjectPropChanged

		/// <summary>
		/// Handles change notifications from a subobject.
		/// </summary>
		/// <param name="propChangeInfo">Information about the property change.</param>
		protected void OnSubObjectPropChanged(PropChangeInfo propChangeInfo)
		{
            // Notifications arriving before the control is created are dropped.
            if (this.Created)
            {
                CheckEditorPropertyIds enumPropID;

                // Only changes to the root appearance are passed on; changes from any other source
                // are ignored.
                if (this.HasAppearance &&
                    propChangeInfo.Source == this.appearanceHolder.RootAppearance)
                {
                    enumPropID = CheckEditorPropertyIds.Appearance;
                    this.ControlUIElement.DirtyChildElements();
                }
                else
                {
                    return;
                }

                this.NotifyPropChange(enumPropID, propChangeInfo);
            }
		}
		#endregion OnSubObjectPropChanged

		#endregion Editor Properties
		#region Private/Internal/Protected

		#region SynchronizeEditorProperties
		/// <summary>
		/// Copies only CheckAlign, ThreeState and Style to the provided editor. Any other setting
		/// changed on CheckEditor is not mirrored by this method.
		/// </summary>
		internal void SynchronizeEditorProperties()
		{
			// Reading Editor creates the clone lazily, so this call can allocate it.
			CheckEditor editor = this.Editor as CheckEditor;
			if (editor != null)
			{
				editor.CheckAlign = this.CheckEditor.CheckAlign;
				editor.ThreeState = this.CheckEditor.ThreeState;
				editor.Style = this.CheckEditor.Style;
			}
		}

		#endregion SynchronizeEditorProperties
		#region DoCheck
		/// <summary>
		/// Advances the state in a fixed cycle: Unchecked goes to Checked, Indeterminate goes to
		/// Unchecked, and Checked goes to Indeterminate when ThreeState is on, otherwise to
		/// Unchecked.
		/// </summary>
		internal void DoCheck( )
		{
			CheckState newCheckState = CheckState.Unchecked;

			if ( CheckState.Unchecked == this.CheckState )
				newCheckState = CheckState.Checked;
			else if ( CheckState.Indeterminate == this.CheckState )
				newCheckState = CheckState.Unchecked;
			else
			{
				if ( this.ThreeState )
					newCheckState = CheckState.Indeterminate;
				else
					newCheckState = CheckState.Unchecked;
			}

			// The assignment goes through the filtered CheckState setter, so the resulting state
			// can differ from the computed one.
			this.CheckState = newCheckState;
		}

		#endregion DoCheck
		#region Event handlers
        private void CheckEditor_BeforeCheckChanged(object sender, CancelEventArgs e)
        {
            if (this.beforeCheckStateChanged != null)
            {
                this.beforeCheckStateChanged(this, e);
            }
        }
		
		/// <summary>
		/// The steps run in a fixed order: forward the editor event, raise CheckStateChanged, raise
		/// CheckedChanged when needed, then update checkedValue and raise CheckedValueChanged.
		/// Handlers of the later events therefore see the values that are already updated.
		/// </summary>
		private void CheckEditor_AfterCheckChanged(object sender, EventArgs e)
		{
            if (this.afterCheckStateChanged != null)
            {
                this.afterCheckStateChanged(this, e);
            }

			// fire CheckStateChanged event
			this.OnCheckStateChanged( );

			// Fire the Checked and CheckedValue changed events if values changed as
			// a result of the change in check state.
			// 
			if ( this.lastCheckedValue != this.Checked )
				this.OnCheckedChanged( );
			// This field must be refreshed after every change, or the next comparison would be
			// made against a stale value.
			this.lastCheckedValue = this.Checked;

			// Keeps CheckedValue in step with state changes made outside the CheckedValue setter:
			// Indeterminate becomes DBNull and the other states become a bool.
			CheckState cs = this.CheckState;
			if ( cs == CheckState.Indeterminate )
				this.checkedValue = DBNull.Value;
			else
				this.checkedValue = CheckState.Checked == cs ? true : false;
			// Raised on every state change, even when the resulting value is equal to the previous
			// one.
			this.OnCheckedValueChanged( );
		}

        private void CheckEditor_ValidateCheckState(object sender, ValidateCheckStateEventArgs e)
        {
            if (this.validateCheckState != null)
            {
                this.validateCheckState(this, e);
            }
        }

        /// <summary>
        /// Occurs before the check state of the checkbox changes as a result of user interaction.
        /// </summary>
        /// <remarks>
        /// <para class="body">This event allows you to provide your own specialized action when the check state of an editor's 
        /// check box changes as a result of user interaction.</para>
        /// </remarks>
        [LocalizedDescription("LD_UltraCheckEditor_E_BeforeCheckStateChanged")]
        public event CheckEditor.BeforeCheckStateChangedHandler BeforeCheckStateChanged
        {
            // The synchronized accessors lock on the instance while adding or removing handlers.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.beforeCheckStateChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.beforeCheckStateChanged -= value;
            }
        }

        /// <summary>
        /// Occurs after the check state of the checkbox changes as a result of user interaction.
        /// </summary>
        /// <remarks>
        /// <para class="body">This event allows you to provide your own specialized action when the check state of an editor's 
        /// check box has changed as a result of user interaction.</para>
        /// </remarks>
        [LocalizedDescription("LD_UltraCheckEditor_E_AfterCheckStateChanged")]
        public event CheckEditor.AfterCheckStateChangedHandler AfterCheckStateChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.afterCheckStateChanged += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.afterCheckStateChanged -= value;
            }
        }

        /// <summary>
        /// Occurs when the check state of the checkbox is validated.
        /// </summary>
        [LocalizedDescription("LD_UltraCheckEditor_E_ValidateCheckState")]
        public event CheckEditor.ValidateCheckStateHandler ValidateCheckState
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.validateCheckState += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.validateCheckState -= value;
            }
        }

		/// <summary>
		/// Occurs when the check state of the object is changed either by clicking its checkbox or setting the Checked property.
		/// </summary>
		[LocalizedDescription("LD_UltraCheckEditor_E_CheckedChanged")]
		public event EventHandler CheckedChanged
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				this.checkedChanged += value;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				this.checkedChanged -= value;
			}
		}
		
		/// <summary>
		/// Occurs when the underlying value associate with the object's <see cref="CheckState"/> is changed either by clicking its checkbox or setting the <see cref="CheckedValue"/> property.
		/// </summary>
		[LocalizedDescription("LD_UltraCheckEditor_E_CheckedValueChanged")]
		public event EventHandler CheckedValueChanged
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				this.checkedValueChanged += value;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				this.checkedValueChanged -= value;
			}
		}

		/// <summary>
		/// Occurs after the check state of the checkbox has changed.
		/// </summary>
		[LocalizedDescription("LD_UltraCheckEditor_E_AfterCheckStateChanged")]
		public event EventHandler CheckStateChanged
		{
		   [MethodImpl(MethodImplOptions.Synchronized)]
		   add
		   {
			   this.checkStateChanged += value;
		   }
		   [MethodImpl(MethodImplOptions.Synchronized)]
		   remove
		   {
			   this.checkStateChanged -= value;
		   }
		}
		#endregion Event handlers

		#region Events Firing
		/// <summary>
		/// This function raises the CheckStateChanged event.
		/// </summary>
		protected internal void OnCheckStateChanged( )
		{
			if ( this.checkStateChanged != null )
			{
				this.checkStateChanged(this, new EventArgs() );
			}
		}

		/// <summary>
		/// This function raises the CheckedChanged event.
		/// </summary>
		protected internal void OnCheckedChanged( )
		{
			if ( this.checkedChanged != null )
			{
				this.checkedChanged(this, new EventArgs() );
			}
		}

		/// <summary>
		/// This function raises the CheckedValueChanged event.
		/// </summary>
		/// <remarks>Classes which inherit from UltraCheckEditor can override this function to hook into the event.</remarks>
		protected virtual void OnCheckedValueChanged( )
		{
			if ( this.checkedValueChanged != null )
			{
				this.checkedValueChanged(this, new EventArgs() );
			}
		}
		#endregion Events Firing
		#endregion Private/Internal/Protected
		#region Instance Reset/ShouldSerialize
		#region CheckState
		
		/// <summary>
		/// Determines whether the CheckState property needs to be serialized
		/// </summary>
		/// <returns>true if CheckState value has been changed from default.
		/// <seealso cref="ResetCheckState()"/>
		/// <seealso cref="CheckState"/></returns>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public bool ShouldSerializeCheckState()
		{
			// return false if nothing changed...
			return this.CheckState != UltraCheckEditor.defaultCheckState;			
		}
		#endregion CheckState
		#region CheckAlign

		/// <summary>
		/// Determines whether the CheckAlign property needs to be serialized
		/// </summary>
		/// <returns>true if CheckAlign value has been changed from default.
		/// <seealso cref="ResetCheckAlign()"/>
		/// <seealso cref="CheckAlign"/></returns>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public bool ShouldSerializeCheckAlign()
		{
			// return false if nothing changed...
			return this.CheckAlign != UltraCheckEditor.defaultCheckAlign;			
		}
		#endregion CheckAlign
		#region Style

		/// <summary>
		/// Determines whether the Style property needs to be serialized
		/// </summary>
		/// <returns>true if Style value has been changed from default.
		/// <seealso cref="ResetStyle()"/>
		/// <seealso cref="Style"/></returns>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public bool ShouldSerializeStyle()
		{
			// return false if nothing changed...
			return this.Style != UltraCheckEditor.defaultStyle;			
		}
		#endregion Style

		#region Appearance

		/// <summary>
		/// Returns true when appearanceholder has an instance and we need to serialize it.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public bool ShouldSerializeAppearance()
		{
			// Serialized only when an appearance exists and the holder reports something to save.
			return this.HasAppearance && this.appearanceHolder.ShouldSerialize();
		}
		#endregion Appearance

		#region HotTrackingAppearance

		/// <summary>
		/// Returns true when hot tracking appearance instance needs to be serialized.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public bool ShouldSerializeHotTrackingAppearance()
		{
			return this.CheckEditor.ShouldSerializeHotTrackingAppearance();
		}
		#endregion HotTrackingAppearance

		#region CheckedAppearance

		/// <summary>
		/// Returns true when checked appearance instance needs to be serialized.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public bool ShouldSerializeCheckedAppearance()
		{
			return this.CheckEditor.ShouldSerializeCheckedAppearance();
		}
		#endregion CheckedAppearance

		#region IndeterminateAppearance

		/// <summary>
		/// Returns true when indeterminate appearance instance needs to be serialized.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public bool ShouldSerializeIndeterminateAppearance()
		{
			return this.CheckEditor.ShouldSerializeIndeterminateAppearance();
		}
		#endregion IndeterminateAppearance

		#region ResetCheckState
		/// <summary>
		/// Resets the control to its default appearance
		/// </summary>
		/// <remarks>
		/// <p class="body">The default value assigned to this property is 'Unchecked'.</p>
		/// </remarks>
		/// <seealso cref="CheckState"/>
		/// <seealso cref="ShouldSerializeCheckState()"/>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetCheckState()
		{
			this.CheckState = UltraCheckEditor.defaultCheckState;
		}
		#endregion ResetCheckState

		#region ResetCheckAlign
		/// <summary>
		/// Resets the control align to its default appearance
		/// </summary>
		/// <remarks>
		/// <p class="body">The default value assigned to this property is 'MiddleLeft'.</p>
		/// </remarks>
		/// <seealso cref="CheckAlign"/>
		/// <seealso cref="ShouldSerializeCheckAlign()"/>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetCheckAlign()
		{
			this.CheckAlign = UltraCheckEditor.defaultCheckAlign;
		}
		#endregion ResetCheckAlign

		#region ResetImageTransparentColor
		/// <summary>
		/// Resets the control's Image Transparency to its default state
		/// </summary>
		/// <remarks>
		/// <p class="body">The default value assigned to this property is 'Color.Transparent'.</p>
		/// </remarks>
		/// <seealso cref="ImageTransparentColor"/>
		/// <seealso cref="ShouldSerializeImageTransparentColor()"/>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetImageTransparentColor()
		{
            this.transparentColor = Color.Transparent;

			this.ControlUIElement.DirtyChildElements();
		}
		#endregion ResetImageTransparentColor

		#region ResetChecked
		/// <summary>
		/// Resets the control to its default appearance
		/// </summary>
		/// <remarks>
		/// <p class="body">The default value assigned to this property is 'false'.</p>
		/// </remarks>
		/// <seealso cref="Checked"/>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetChecked()
		{
			this.Checked = false;
		}
		#endregion ResetChecked
		#region ResetStyle

		/// <summary>
		/// Resets the control to its default style
		/// </summary>
		/// <remarks>
		/// <p class="body">The default value assigned to this property is 'CheckBox'.</p>
		/// </remarks>
		/// <seealso cref="Style"/>
		/// <seealso cref="ShouldSerializeStyle()"/>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetStyle()
		{
			this.Style = UltraCheckEditor.defaultStyle;
		}
		#endregion ResetStyle

		#region ResetThreeState
		/// <summary>
		/// Resets the control to its default appearance
		/// </summary>
		/// <remarks>
		/// <p class="body">The default value assigned to this property is 'false'.</p>
		/// </remarks>
		/// <seealso cref="ThreeState"/>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetThreeState()
		{
			this.ThreeState = UltraCheckEditor.defaultThreeState;
		}
		#endregion ResetThreeState

		#region ResetAppearance

		/// <summary>
		/// Resets the appearance to default.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetAppearance()
		{
			if (this.HasAppearance)
			{
				this.appearanceHolder.Reset ();
                this.NotifyPropChange( CheckEditorPropertyIds.Appearance );
				this.Invalidate();
			}
		}
		#endregion ResetAppearance

		#region ResetCheckedAppearance

		/// <summary>
		/// Resets the checked appearance to default.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetCheckedAppearance()
		{
			this.CheckEditor.ResetCheckedAppearance();
		}
		#endregion ResetCheckedAppearance

		#region ResetHotTrackingAppearance
		/// <summary>
		/// Resets the hot tracking appearance to default.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetHotTrackingAppearance()
		{
			this.CheckEditor.ResetHotTrackingAppearance();
		}
		#endregion ResetHotTrackingAppearance

		#region ResetIndeterminateAppearance
		/// <summary>
		/// Resets the Indeterminate appearance to default.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetIndeterminateAppearance()
		{
			this.CheckEditor.ResetIndeterminateAppearance();
		}
		#endregion ResetIndeterminateAppearance

		#endregion Instance Reset/ShouldSerialize
		#region Overrides
        /// <summary>
        /// Determines whether the specified key is a regular input key or a special key that requires preprocessing.
        /// </summary>
        /// <param name="keyData">One of the <see cref="Keys"/> values.</param>
        /// <returns><b>true</b> if the specified key is a regular input key; otherwise, <b>false</b>.</returns>
		protected override bool IsInputKey( Keys keyData )
		{
			// Input-key handling is left entirely to the editor.
			return this.CheckEditor.IsInputKey( keyData );
        }
		#endregion Overrides

		#region About

		/// <summary>
		/// Displays the About dialog at design time.
		/// </summary>
		[Editor(typeof(AboutDialogEditor), typeof(UITypeEditor))]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[ParenthesizePropertyName(true)]
		[DesignOnly(true)]
		[LocalizedDescription("LD_UltraCheckEditor_P_About")]
		[LocalizedCategory("LC_Design")]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public object About
		{
			get
			{
				return null;
			}
		}

		#endregion About

		#region IUltraLicensedComponent Members

		/// <summary>
		/// Specifies the license.
		/// </summary>
		Infragistics.Shared.UltraLicense IUltraLicensedComponent.License 
		{ 
			get { return license; } 
		}

		#endregion
		#region OnKeyUp
		/// <summary>
		/// Exposes this internal method out to the editor.
		/// </summary>
		/// <param name="e">A <see cref="System.Windows.Forms.KeyEventArgs"/> that contains the event data.</param>
		protected override void OnKeyUp( System.Windows.Forms.KeyEventArgs e )
		{
			// The base class handles the key first. The key is then forwarded to the owner only
			// when the editor treats it as an input key.
			base.OnKeyUp (e);

			if ( this.CheckEditor.IsInputKey(e.KeyData ) )
				this.OwnerInfo.RaiseKeyUp( e );

		}	
		#endregion OnKeyUp

		#region Hidden Properties

		#region ForeColor
		/// <summary>
		/// Returns or sets the foreground color for this object.
		/// </summary>
		/// <remarks>
		/// <p class="body">The <see cref="ForeColor"/> property is used to set or retrieve the foreground color of the control.</p>
		/// <p class="body">The color can be set to any displayable color and it is exposed in the same way as the VB color property when the control is placed on a form at design time. The foreground color of the checkbox is the color of any checkmark image exposed when the checkbox has an appearance of checked.</p>
		/// </remarks>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		[Browsable(false)]
		public override Color ForeColor
		{
			get
			{
				return base.ForeColor;
			}
			set
			{
				base.ForeColor = value;
			}
		}
		#endregion ForeColor

		#region Font
		/// <summary>
		/// Returns or sets the current font for this object.
		/// </summary>
		/// <remarks>
		/// <p class="body">The <see cref="Font"/> property is used to set or retrieve the font of the associated text.</p>
		/// </remarks>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		[Browsable(false)]
		public override Font Font
		{
			get
			{
				return base.Font;
			}
			set
			{
				base.Font = value;
			}
		}
		#endregion Font
		#region BackgroundImage
		/// <summary>
		/// Gets/sets the image for the control's background
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		[Browsable(false)]
		public override Image BackgroundImage
		{
			get
			{
				return base.BackgroundImage;
			}
			set
			{
				base.BackgroundImage = value;
			}
		}
		#endregion Image

        /// <summary>
        /// Returns the default size for the control.
        /// </summary>
		protected override System.Drawing.Size DefaultSize
		{
			get
			{
				// 120 by 20 pixels.
				return new Size(UltraCheckEditor.defaultControlWidth, UltraCheckEditor.defaultControlHeight);
			}
		}
		#endregion Hidden Properties

		#region UIElement

		/// <summary>
		/// Returns the main element of the control.
		/// </summary>
		/// <remarks>
		/// 	<para>Returns the base class for a derived set elements bastd on the UIElement
		/// base class. The UltraControlBase calls the Draw method of this UIElement-derived class to
		/// draw the control's user interface.</para>
		/// </remarks>
		[Browsable(false)]
		public UIElement UIElement
		{
			get
			{
				return this.ControlUIElement;
			}
		}
		#endregion UIElement

		#region CreateAccessibilityInstance
        /// <summary>
        /// Creates a new accessibility object for this <see cref="UltraCheckEditor"/>.
        /// </summary>
        /// <returns>The accessible object for the control.</returns>
		protected override System.Windows.Forms.AccessibleObject CreateAccessibilityInstance()
		{
			return new UltraCheckEditorAccessibleObject(this);
		}

		#region  UltraCheckEditorAccessibleObject Class


		/// <summary>
		/// Represents a UIElementAccessibleObject
		/// </summary>
		/// <remarks>
		/// This is the Accessibility object that is used to give
		/// state, role etc for the UIElement
		///</remarks>
		protected class UltraCheckEditorAccessibleObject : System.Windows.Forms.Control.ControlAccessibleObject
		{
			private AccessibleObject editor = null;

			#region UltraCheckEditorAccessibleObject constructor


			/// <summary>
			/// Constructor for UltraCheckEditorAccessibleObject class
			/// </summary>
			/// <param name="ownerControl">The control that owns this accessible object.</param>
			public UltraCheckEditorAccessibleObject(UltraCheckEditor ownerControl) : base(ownerControl)
			{
			}

			#endregion UltraCheckEditorAccessibleObject constructor

		    #region Role
			/// <summary>
			/// Role of the Accessibility object
			/// </summary>
			public override AccessibleRole Role
			{
				get
				{
					// A value of -1 means no explicit AccessibleRole was set, so the role falls
					// back to CheckButton.
					if ( -1 != (int)((UltraCheckEditor)this.Owner).AccessibleRole )
						return ((UltraCheckEditor)this.Owner).AccessibleRole;
					else
						return AccessibleRole.CheckButton;
				}
			}
			#endregion Role
			
			#region GetChild
			/// <summary>
			/// Returns Accessibility object corresponding to the given index.
			/// </summary>
			/// <param name="index">Index of the child object</param>
			/// <returns>Accessible object at the given index </returns>
			/// <remarks>
			/// This function when overriden should return an Accessibility object at a given index
			/// </remarks>
			public override AccessibleObject GetChild(int index)
			{
				// Index 0 is the editor's accessible object, created on first request and cached.
				// Other indexes are left to the base class.
				if ( 0 == index ) 
				{ 
					if ( null == this.editor )
						this.editor = ((UltraCheckEditor)this.Owner).CheckEditor.CreateAccessibilityInstance ( this, ((UltraCheckEditor)this.Owner).OwnerInfo, this.Owner );							
				
					return this.editor;
				}
				else
				{
					return base.GetChild ( index );
				}					
			}			
			#endregion GetChild

			#region GetChildCount
			/// <summary>
			/// Gets the number of accessible child objects of the UIElement
			/// </summary>
			/// <returns>Child count - Number of children</returns>
			public override int GetChildCount()
			{				
				// Always reports exactly one child, the editor.
				return 1;
			}

			#endregion GetChildCount

			#region State
			/// <summary>
			/// Gets the state of the UltraCheckEditor
			/// </summary>
			public override AccessibleStates State
			{
				get
				{
					AccessibleStates	states = base.State;
					CheckState			checkState = ((UltraCheckEditor)this.Owner).CheckState;

					// Checked and Indeterminate add their matching accessible state flag;
					// Unchecked adds none.
					if ( CheckState.Checked == checkState )
						states |= AccessibleStates.Checked;
					else
					if ( CheckState.Indeterminate == checkState )
						states |= AccessibleStates.Indeterminate;

					return states;
				}
			}
			#endregion State

			#region GetFocused
			/// <summary>
			/// Retrieves the currently focused child.
			/// </summary>
			/// <returns>The focused accessible object.</returns>
			/// <remarks>
			/// The Framework calls this to determine whether an IAccessible object within this IAccessible object has the keyboard focus. 
			/// </remarks>
			public override AccessibleObject GetFocused()
			{
				// The focus query is delegated to the editor child.
				return this.GetChild( 0 ).GetFocused();
			}
			#endregion GetFocused

			#region Name
			/// <summary>
			/// Gets the name of the accessible object.
			/// </summary>
			/// <returns>Name of the UltraCheckEditor</returns>
			public override string Name
			{
				get 
				{ 
					string name = base.Name;
					// When the control has no accessible name, the editor child's name is used.
					if ( null == name )
						name = this.GetChild(0).Name;

					return name;
				}			
				set
				{
					base.Name = value;
				}
			}
			#endregion Name

		}
		
		#endregion UltraCheckEditorAccessibleObject Class

		#region OnEditorAccessibleEventOccurred

		// Since this control actually "hosts" the CheckEditor, it should
		// be the one to raise the events, not the CheckEditor.
		/// <summary>
		/// Used to raise accessible events associated with the control.
		/// </summary>
		/// <param name="eventId">Accessible event that occurred.</param>
		/// <remarks>
		/// <para>This function is provided since certain events are separated from the actual state change of the control.</para>
		/// </remarks>
		protected internal virtual void OnEditorAccessibleEventOccurred( AccessibleEvents eventId )
		{
			// Without a window handle no clients can be notified, so the event is dropped.
			if ( !this.IsHandleCreated )
				return;

			switch ( eventId )
			{
					// AccessibilityNotifyClients only works for direct children, which is why we need to do this
				case AccessibleEvents.Reorder:
				case AccessibleEvents.ValueChange:
					this.AccessibilityNotifyClients( eventId, -1 );
					// A value change is also reported as a state change, because the checked state
					// is exposed through State. Events other than Reorder and ValueChange are
					// ignored.
					if ( eventId == AccessibleEvents.ValueChange )
						this.AccessibilityNotifyClients( AccessibleEvents.StateChange, -1 );
					return;
			}
		}

		#endregion OnEditorAccessibleEventOccurred

		#endregion CreateAccessibilityInstance

		#region  DataFilter 
		/// <summary>
		/// Used to set a filter object that can be used to perform format conversions when getting or setting the underlying data source values.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[DefaultValue( null )]
		public IEditorDataFilter DataFilter
		{
			// The control editor and the provided editor must share one data filter. A mismatch
			// throws here, so the filter must always be assigned through this setter.
			get
			{
				EmbeddableEditorBase editor = this.Editor;
				IEditorDataFilter dataFilter = editor.DataFilter;			
				if ( dataFilter != this.CheckEditor.DataFilter )
				{
					throw new Exception( "Internal error: internal and external editors don't have same data filter. " );				
				}
				
				return dataFilter;
			}
			set
			{				
				// Reading Editor creates the cloned editor if it does not exist yet, so both
				// editors receive the filter.
				EmbeddableEditorBase editor = this.Editor;

				editor.DataFilter = value;
				this.CheckEditor.DataFilter = value;			
			}	
		}

		#endregion DataFilter 
	
	}
}
