#region Using directives

using System;

using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.Drawing.Drawing2D;

using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinMaskedEdit;
using Infragistics.Shared.Serialization;

#endregion Using directives

namespace Infragistics.Win.UltraWinEditors
{
	/// <summary>The UltraDateTimeEditor is a date and time editor control with masked input, spin buttons and a dropdown calendar.</summary>
	[LicenseProvider(typeof(UltraLicenseProvider))]
	[DesignerAttribute(typeof(UltraDateTimeEditorDesigner), typeof(IDesigner))]
	[ToolboxBitmap(typeof(UltraDateTimeEditor))]
	[UltraLicense("UltraDateTimeEditor")]
	[DefaultProperty("DateTime")]
	[DefaultEvent("ValueChanged")]
	public class UltraDateTimeEditor : Infragistics.Win.UltraWinEditors.UltraWinEditorMaskedControlBase, IProvidesEmbeddableEditor, IUltraLicensedComponent
	{
		#region Defaults class & constants

		private const UIElementBorderStyle defaultBorderStyle = UIElementBorderStyle.Default;

		private const ButtonAlignment defaultDropDownButtonAlignment = ButtonAlignment.Default;

		private const ButtonAlignment defaultSpinButtonAlignment = ButtonAlignment.Default;

		private const ButtonDisplayStyle defaultDropDownButtonDisplayStyle = ButtonDisplayStyle.OnMouseEnter;

		private const ButtonDisplayStyle defaultSpinButtonDisplayStyle = ButtonDisplayStyle.Always;

		private const EmbeddableElementDisplayStyle defaultDisplayStyle = EmbeddableElementDisplayStyle.Standard;

		private const MaskMode defaultDataMode = MaskMode.Raw;

		private const MaskMode defaultDisplayMode = MaskMode.IncludeBoth;

		private const MaskMode defaultClipMode = MaskMode.IncludeLiterals;

		private const UIElementButtonStyle defaultButtonStyle = UIElementButtonStyle.Default;

		/// <summary>
		/// These two bounds limit MinDate and MaxDate. Any date outside them is rejected by the
		/// setters.
		/// </summary>
		private readonly static DateTime defaultMinDate = new DateTime(1902, 1, 1, 0, 0, 0);

		private readonly static DateTime defaultMaxDate = new DateTime(2038, 1, 18, 23, 59, 59, 999);

		private const bool defaultAlwaysInEditMode = false;

		private const bool defaultNullable = true;
		internal const int defaultTextPadding = 4;

		private const DropDownListAlignment defaultDropDownCalendarAlignment = DropDownListAlignment.Right;

		private const char defaultPromptChar = '_';

		#endregion Defaults class & constants

		#region Private Vars

		#region Events

		private EventHandler valueChangedEvent = null;
		private CancelEventHandler beforeDropDownEvent = null;
		private EventHandler afterDropDownEvent = null;
		private EventHandler afterCloseUpEvent = null;
		private CancelEventHandler beforeEnterEditModeEvent = null;
		private BeforeExitEditModeEventHandler beforeExitEditModeEvent = null;
		private EventHandler afterEnterEditModeEvent = null;
		private EventHandler afterExitEditModeEvent = null;

		#endregion Events	
	
		private UltraLicense license = null;

        /// <summary>
        /// This is cleared on the first paint, so the AlwaysInEditMode check in OnPaint runs once.
        /// </summary>
        private bool firstDraw = true;

		/// <summary>
		/// This starts as today. OnLeave restores it when the typed date falls outside the range.
		/// </summary>
		private DateTime lastValidDate = DateTime.Today;

		private DateTime minDate = UltraDateTimeEditor.defaultMinDate;

		private DateTime maxDate = UltraDateTimeEditor.defaultMaxDate;

		/// <summary>
		/// This keeps the last date even while controlValue is null, so it can be restored when
		/// Nullable is turned off.
		/// </summary>
		private DateTime dateTime = DateTime.Today;

		private UIElement mainElement = null;

		private DateTimeEditorOwner embeddableOwner = null;

		private UIElementBorderStyle borderStyle = UIElementBorderStyle.Default;

		private ImageList imageList = null;

		private SubObjectPropChangeEventHandler subObjectPropChangeHandler = null;

		private PropertyChangedEventHandler propChangedEventHandler = null;

		protected EmbeddableEditorBase embeddableEditor = null;

		protected EmbeddableEditorBase embeddableEditorCopy = null;

		private EmbeddableElementDisplayStyle displayStyle = EmbeddableElementDisplayStyle.Standard;

		private MaskMode dataMode = MaskMode.Raw;

		private MaskMode displayMode = MaskMode.IncludeBoth;

		private MaskMode clipMode = MaskMode.IncludeLiterals;

		private string inputMask = null;

		private IFormatProvider formatProvider = null;

		private string formatString = null;

		private AppearanceHolder controlAppearance = null;

		private AppearanceHolder buttonAppearance = null;

		private AppearanceHolder dropdownAppearance = null;

		private ButtonAlignment dropDownButtonAlignment = ButtonAlignment.Default;

		private ButtonAlignment spinButtonAlignment = ButtonAlignment.Default;

		private ButtonDisplayStyle dropDownButtonDisplayStyle = ButtonDisplayStyle.OnMouseEnter;

		private ButtonDisplayStyle spinButtonDisplayStyle = ButtonDisplayStyle.Always;

		private UIElementButtonStyle buttonStyle = UIElementButtonStyle.Default;

		private DropDownListAlignment dropdownCalendarAlignment = DropDownListAlignment.Right;

		private bool alwaysInEditMode = false;

		private System.Drawing.Color transparentColor = System.Drawing.Color.Transparent;

		/// <summary>
		/// This holds the boxed date, or null or DBNull when the control has no value. Getters
		/// check it before reading dateTime.
		/// </summary>
		private object controlValue = DateTime.Today;

		private string nullText = string.Empty;

		private bool nullable = true;

		private char promptChar = '_';

		private EventHandler valueChangedEventHandler = null;
		private CancelEventHandler beforeDropDownEventHandler = null;
		private EventHandler afterDropDownEventHandler = null;
		private EventHandler afterCloseUpEventHandler = null;
		private CancelEventHandler beforeEnterEditModeEventHandler = null;
		private BeforeExitEditModeEventHandler beforeExitEditModeEventHandler = null;
		private EventHandler afterEnterEditModeEventHandler = null;
		private EventHandler afterExitEditModeEventHandler = null;
		private KeyEventHandler editorKeyDownEventHandler = null;
		private KeyPressEventHandler editorKeyPressEventHandler = null;
		private KeyEventHandler editorKeyUpEventHandler = null;

		#endregion Private Vars

		#region Public Vars

		/// <summary>The BeforeDropDown event occurs before the editor drops down.</summary>
		[LocalizedDescription("LD_UltraDateTimeEditor_E_BeforeDropDown")]
		public event CancelEventHandler BeforeDropDown
		{
			// Synchronized locks on the instance, so concurrent add and remove calls cannot lose a
			// delegate in Combine or Remove.
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.beforeDropDownEvent = (CancelEventHandler)Delegate.Combine(this.beforeDropDownEvent, value); }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.beforeDropDownEvent = (CancelEventHandler)Delegate.Remove(this.beforeDropDownEvent, value); }
		}
		
		/// <summary>The AfterDropDown event occurs after the editor drops down.</summary>
		[LocalizedDescription("LD_UltraDateTimeEditor_E_AfterDropDown")]
		public event EventHandler AfterDropDown
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.afterDropDownEvent = (EventHandler)Delegate.Combine(this.afterDropDownEvent, value); }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.afterDropDownEvent = (EventHandler)Delegate.Remove(this.afterDropDownEvent, value); }
		}
		
		/// <summary>The AfterCloseUp event occurs after the editor closes up.</summary>
		[LocalizedDescription("LD_UltraDateTimeEditor_E_AfterCloseUp")]
		public event EventHandler AfterCloseUp
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.afterCloseUpEvent = (EventHandler)Delegate.Combine(this.afterCloseUpEvent, value); }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.afterCloseUpEvent = (EventHandler)Delegate.Remove(this.afterCloseUpEvent, value); }
		}

		/// <summary>The ValueChanged event occurs after the Value property has changed.</summary>
		[LocalizedDescription("LD_UltraDateTimeEditor_E_ValueChanged")]
		public event EventHandler ValueChanged
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.valueChangedEvent = (EventHandler)Delegate.Combine(this.valueChangedEvent, value); }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.valueChangedEvent = (EventHandler)Delegate.Remove(this.valueChangedEvent, value); }
		}
		
		/// <summary>The BeforeEnterEditMode event occurs before the control enters edit mode.</summary>
		[LocalizedDescription("LD_UltraDateTimeEditor_E_BeforeEnterEditMode")]
		public event CancelEventHandler BeforeEnterEditMode
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.beforeEnterEditModeEvent = (CancelEventHandler)Delegate.Combine(this.beforeEnterEditModeEvent, value); }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.beforeEnterEditModeEvent = (CancelEventHandler)Delegate.Remove(this.beforeEnterEditModeEvent, value); }
		}

		/// <summary>The BeforeExitEditMode event occurs before the control gets out of the edit mode.</summary>
		[LocalizedDescription("LD_UltraDateTimeEditor_E_BeforeExitEditMode")]
		public event BeforeExitEditModeEventHandler BeforeExitEditMode
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.beforeExitEditModeEvent = (BeforeExitEditModeEventHandler)Delegate.Combine(this.beforeExitEditModeEvent, value); }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.beforeExitEditModeEvent = (BeforeExitEditModeEventHandler)Delegate.Remove(this.beforeExitEditModeEvent, value); }
		}
		
		/// <summary>
		/// Occurs after the control enters edit mode.
		/// </summary>
		[LocalizedDescription("LD_UltraDateTimeEditor_E_AfterEnterEditMode")]
		public event EventHandler AfterEnterEditMode
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.afterEnterEditModeEvent = (EventHandler)Delegate.Combine(this.afterEnterEditModeEvent, value); }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.afterEnterEditModeEvent = (EventHandler)Delegate.Remove(this.afterEnterEditModeEvent, value); }
		}
		
		/// <summary>
		/// Occurs after the control exits edit mode.
		/// </summary>
		[LocalizedDescription("LD_UltraDateTimeEditor_E_AfterExitEditMode")]
		public event EventHandler AfterExitEditMode
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { this.afterExitEditModeEvent = (EventHandler)Delegate.Combine(this.afterExitEditModeEvent, value); }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { this.afterExitEditModeEvent = (EventHandler)Delegate.Remove(this.afterExitEditModeEvent, value); }
		}

		#endregion Public Vars

		#region Constructor

		/// <summary>
		/// Creates an instance of the UltraDateTimeEditor class.
		/// </summary>
		public UltraDateTimeEditor() : base()
		{
			// A missing license file is ignored and the license stays null. Any other validation
			// exception still escapes the constructor.
			try
			{
				this.license = LicenseManager.Validate( typeof(UltraDateTimeEditor), this ) as UltraLicense;
			}
			catch( System.IO.FileNotFoundException )
			{
			}

			this.SetStyle( ControlStyles.Selectable, true );
			
			// The initial date comes from DefaultDateTime, which uses the default range, so it
			// lies between 1902 and 2038.
			this.dateTime = this.DefaultDateTime;

			// Initialize the controlValue member var instead of setting the Value property
			// so that the editor does not fire a value changed notification while the
			// control is being created.
			//
			this.controlValue = this.dateTime;

			// Intialize the UI element
			//
			this.mainElement = new UltraDateTimeEditorUIElement( this );
			
			// Instantiate the owner 
			//
			this.embeddableOwner = new DateTimeEditorOwner( this );

			// Hook into the editor's events
			//
			this.DateTimeEditor.ValueChanged += this.ValueChangedEventHandler;
			this.DateTimeEditor.BeforeDropDown += this.BeforeDropDownEventHandler;
			this.DateTimeEditor.AfterCloseUp += this.AfterCloseUpEventHandler;
			this.DateTimeEditor.AfterDropDown += this.AfterDropDownEventHandler;

			this.DateTimeEditor.BeforeEnterEditMode += this.BeforeEnterEditModeEventHandler;

			this.DateTimeEditor.BeforeExitEditMode += this.BeforeExitEditModeEventHandler;

			this.DateTimeEditor.AfterEnterEditMode += this.AfterEnterEditModeEventHandler;
			this.DateTimeEditor.AfterExitEditMode += this.AfterExitEditModeEventHandler;
						
			// Key events on the control
			//
			this.DateTimeEditor.KeyDown		+= this.EditorKeyDownEventHandler;
			this.DateTimeEditor.KeyPress	+= this.EditorKeyPressEventHandler;
			this.DateTimeEditor.KeyUp		+= this.EditorKeyUpEventHandler;
		}
		
		#endregion Constructor

		#region MainElement

		/// <summary>
		/// Get's the mainElement for this control.
		/// </summary>
		protected override ControlUIElementBase ControlUIElement
		{
			get 
			{ 
				return (UltraDateTimeEditorUIElement)this.mainElement;
			}
		}

		internal protected virtual DateTimeEditor DateTimeEditor
		{
			get 
			{
				// The editor is not created once disposal has started, so the result can be null
				// during Dispose. Callers in setters assume that it is not null.
				if ( null == this.embeddableEditor && !this.Disposing )
				{
					this.embeddableEditor = new DateTimeEditor( );

					this.OnEditorCreated( this.embeddableEditor, true );
				}

				return this.embeddableEditor as DateTimeEditor;
			}
		}

		/// <summary>
		/// The copy is a clone of the main editor bound to Owner. It is handed out through
		/// IProvidesEmbeddableEditor and as ExternalEditor, so property setters update both the
		/// editor and the copy.
		/// </summary>
		internal protected virtual DateTimeEditor DateTimeEditorCopy
		{
			get
			{
				if ( this.Disposing )
					return null;

				if ( null == this.embeddableEditorCopy )
				{
					// Cloning reads DateTimeEditor, so this also creates the main editor if it
					// does not exist yet.
					this.embeddableEditorCopy = this.DateTimeEditor.Clone( this.Owner ) as DateTimeEditor;

					this.OnEditorCreated( this.embeddableEditorCopy, false );
				}

				return this.embeddableEditorCopy as DateTimeEditor;
			}
		}

		#endregion MainElement

		#region Owner

		internal DateTimeEditorOwner Owner
		{
			get
			{
				if ( null == this.embeddableOwner )	
					this.embeddableOwner = new DateTimeEditorOwner( this );

				return this.embeddableOwner;
			}
		}

		protected internal override EmbeddableEditorOwnerBase GetOwner()
		{ 
			return this.Owner; 
		}

		#endregion Owner

		#region Methods & Properties

		/// <summary>
		/// Specifies minimum date value to support for the embeddable element
		/// </summary>
		[LocalizedDescription("LD_UltraDateTimeEditor_P_MinDate")]
		[LocalizedCategory("LC_Behavior")]
		public DateTime MinDate
		{
			get{ return this.minDate; }
			set
			{
				if ( this.minDate != value )
				{
					// Throw an exception if the user set minDate to the value that's 
					// greater than or equal to maxDate. Also ensure that MinDate is not
					// out of its range.
					if ( value >= this.MaxDate )
						throw new Exception( SR.GetString( "LER_UltraDateTimeEditor_Exception_MinDate" ) );

					// This is the lowest MinDate accepted, 1902-01-01 00:00:00.
					if ( value < UltraDateTimeEditor.defaultMinDate )
						throw new Exception( SR.GetString( "LER_UltraDateTimeEditor_Exception_DateOutOfRange" ) );

					// The current dateTime is not checked against the new bound. A stored date can
					// end up outside the range until it is next set.
					this.minDate = value;

					this.NotifyPropChange( PropertyID.MinDate );
				}
			}
		}

		/// <summary>
		/// Specifies maximum date value to support for the embeddable element
		/// </summary>
		[LocalizedDescription("LD_UltraDateTimeEditor_P_MaxDate")]
		[LocalizedCategory("LC_Behavior")]
		public DateTime MaxDate
		{
			get{ return this.maxDate; }
			set
			{
				if ( this.maxDate != value )
				{
					// Throw an exception if the user set the maxDate to the value that's 
					// less than or equal to minDate. Also ensure that MaxDate is not
					// out of its range.
					if ( value <= this.MinDate )
						throw new Exception( SR.GetString( "LER_UltraDateTimeEditor_Exception_MaxDate" ) );

					// This is the highest MaxDate accepted, 2038-01-18 23:59:59.999.
					if ( value > UltraDateTimeEditor.defaultMaxDate )
						throw new Exception( SR.GetString( "LER_UltraDateTimeEditor_Exception_DateOutOfRange" ) );

					this.maxDate = value;

					this.NotifyPropChange( PropertyID.MaxDate );
				}
			}
		}

		/// <summary>
		/// Specifies the display style of the drop down button.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraDateTimeEditor_P_DropDownButtonDisplayStyle")]
		public ButtonDisplayStyle DropDownButtonDisplayStyle
		{
			get
			{ 
				return this.dropDownButtonDisplayStyle; 
			}
			set
			{
				if ( this.dropDownButtonDisplayStyle != value )
				{
					this.dropDownButtonDisplayStyle = value;

					// Both editors get the new style, so the control and any consumer of the copy
					// stay in step.
					this.DateTimeEditor.DropDownButtonDisplayStyle = value;
					this.DateTimeEditorCopy.DropDownButtonDisplayStyle = value;

					this.mainElement.DirtyChildElements( true );

					this.NotifyPropChange( PropertyID.DropDownButtonDisplayStyle );
				}
			}
		}

		/// <summary>
		/// Specifies the display style of the spin button.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraDateTimeEditor_P_SpinButtonDisplayStyle")]
		public ButtonDisplayStyle SpinButtonDisplayStyle
		{
			get
			{ 
				return this.spinButtonDisplayStyle; 
			}
			set
			{
				if ( this.spinButtonDisplayStyle != value )
				{
					this.spinButtonDisplayStyle = value;
					// The spin style goes through SetSpinButtonDisplayStyle rather than a
					// property, on both editor instances.
					this.DateTimeEditor.SetSpinButtonDisplayStyle( value );
					this.DateTimeEditorCopy.SetSpinButtonDisplayStyle( value );
					this.mainElement.DirtyChildElements( true );
					this.NotifyPropChange( PropertyID.SpinButtonDisplayStyle );
				}
			}
		}

		/// <summary>
		/// Determines the button style of the ultraDateTime editor button.
		/// </summary>
		[LocalizedDescription("LD_UltraDateTimeEditor_P_ButtonStyle")]
		[LocalizedCategory("LC_Appearance")]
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

					this.mainElement.DirtyChildElements( true );

					this.NotifyPropChange ( PropertyID.ButtonStyle );
				}
			}
		}

		/// <summary>
		/// Returns or sets the alignment of the drop down button which overrides the default button alignment.
		/// </summary>
		/// <remarks>
		/// <p class="body">Use the <b>DropDownButtonAlignment</b> property to override the default button alignment for the current control. By default, dropdown buttons are aligned to the right side of the control.</p>
		/// <p class="note"><b>Note:</b> Reset the <b>DropDownButtonAlignment</b> property to handle switching between languages that can have left to right or right to left orientation. You can reset it using the ResetDropDownButtonAlignment method.</p>
		/// </remarks>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraDateTimeEditor_P_DropDownButtonAlignment")]
		public ButtonAlignment DropDownButtonAlignment
		{
			get
			{ 
				return this.dropDownButtonAlignment; 
			}
			set
			{
				if ( this.dropDownButtonAlignment != value )
				{
					this.dropDownButtonAlignment = value;

					this.DateTimeEditor.DropDownButtonAlignment = value;
					this.DateTimeEditorCopy.DropDownButtonAlignment = value;

					this.mainElement.DirtyChildElements( true );

					this.NotifyPropChange( PropertyID.DropDownButtonAlignment );
				}
			}
		}

		/// <summary>
		/// Returns or sets the alignment of the spin button which overrides the default button alignment.
		/// </summary>
		/// <remarks>
		/// <p class="body">Use the <b>SpinButtonAlignment</b> property to override the default button alignment for the current control.</p>
		/// <p class="note"><b>Note:</b> Reset the <b>SpinButtonAlignment</b> property to handle switching between languages that can have left to right or right to left orientation. You can reset it using the ResetSpinButtonAlignment method.</p>
		/// </remarks>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraDateTimeEditor_P_SpinButtonAlignment")]
		public ButtonAlignment SpinButtonAlignment
		{
			get
			{ 
				return this.spinButtonAlignment; 
			}
			set
			{
				if ( this.spinButtonAlignment != value )
				{
					this.spinButtonAlignment = value;

					this.DateTimeEditor.SpinButtonAlignment = value;
					this.DateTimeEditorCopy.SpinButtonAlignment = value;

					this.mainElement.DirtyChildElements( true );

					this.NotifyPropChange( PropertyID.SpinButtonAlignment );
				}
			}
		}

		/// <summary>
		/// Returns the UltraDateTimeEditorUIElement object.
		/// </summary>
		/// <remarks>
		/// <p class="body">The <b>UIElement</b> property provides access to the UltraDateTimeEditorUIElement object, e.g. to set the border style of elements.</p>
		/// </remarks>
		[Browsable(false)]
		public UltraDateTimeEditorUIElement UIElement
		{
			get
			{ 
				return this.mainElement as UltraDateTimeEditorUIElement;
			}
		}

		/// <summary>
		/// Specifies the display style of the embeddable element
		/// </summary>
		[LocalizedDescription("LD_UltraDateTimeEditor_P_DisplayStyle")]
		[LocalizedCategory("LC_Appearance")]
		public EmbeddableElementDisplayStyle DisplayStyle
		{
			get{ return this.displayStyle; }
			set
			{
				if ( value != this.displayStyle )
				{
					this.displayStyle = value;

					// Call AutoSizeControl to resize the control
					//
					this.AutoSizeControl( );

					this.NotifyPropChange( PropertyID.DisplayStyle );
				}
			}
		}

		/// <summary>
		/// Returns or sets an input mask that can be used to edit a specific date by explicitly defining the valid characters and their positions.
		/// </summary>
		[LocalizedDescription("LD_UltraDateTimeEditor_P_MaskInput")]
		[LocalizedCategory("LC_Behavior")]
		public string MaskInput
		{
			get
			{ 
				return this.inputMask; 
			}
			set
			{
				if ( this.inputMask != value )
				{
					this.inputMask = value;

					this.mainElement.DirtyChildElements( );

					this.NotifyPropChange( PropertyID.MaskInput );
				}
			}
		}

		/// <summary>
		/// Specifies the mode the editor is in when returning or setting the Value property.
		/// </summary>
        /// <remarks>
        /// <p class="note"><b>Note:</b> This property is obsolete and is no longer used.</p>
        /// </remarks>
		[Browsable(false)]
		[Obsolete("This property is no longer supported and will be removed in a future version of control.")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[EditorBrowsable( EditorBrowsableState.Never )]
		public Infragistics.Win.UltraWinMaskedEdit.MaskMode MaskDataMode
		{
			get{ return this.dataMode; }
			set
			{
				if ( this.dataMode != value )
				{
					this.dataMode = value;

					this.mainElement.DirtyChildElements( );

					this.NotifyPropChange( PropertyID.DataMode );
				}
			}
		}

		/// <summary>
		/// Returns or sets the mode of the <see cref="UltraDateTimeEditor"/> when displaying characters.
		/// </summary>
		[LocalizedDescription("LD_UltraDateTimeEditor_P_MaskDisplayMode")]
		[LocalizedCategory("LC_Behavior")]
		public Infragistics.Win.UltraWinMaskedEdit.MaskMode MaskDisplayMode
		{
			get{ return this.displayMode; }
			set
			{
				if ( this.displayMode != value )
				{
					this.displayMode = value;

					this.mainElement.DirtyChildElements( );

					this.NotifyPropChange( PropertyID.DisplayMode );
				}
			}
		}

		/// <summary>
		/// Specifies the mode on how characters are clipped when focus is transfered between controls.
		/// </summary>
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LD_UltraDateTimeEditor_P_MaskClipMode")]
		public Infragistics.Win.UltraWinMaskedEdit.MaskMode MaskClipMode
		{
			get{ return this.clipMode; }
			set
			{
				if ( this.clipMode != value )
				{
					this.clipMode = value;

					this.mainElement.DirtyChildElements( );

					this.NotifyPropChange( PropertyID.ClipMode );
				}
			}
		}

		/// <summary>
		/// Specifies the format provider to use in determining date/time formatting and parsing.
		/// </summary>
		[Editor(typeof(FormatProviderEditor), typeof(System.Drawing.Design.UITypeEditor))]
		[TypeConverter(typeof(FormatProviderTypeConverter))]
		[LocalizedDescription("LD_UltraDateTimeEditor_P_FormatProvider")]
		[LocalizedCategory("LC_Behavior")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
		public IFormatProvider FormatProvider
		{
			get{ return this.formatProvider; }
			set{ 
				if( this.formatProvider != value )
				{
					this.formatProvider = value;

					this.mainElement.DirtyChildElements( );

					this.NotifyPropChange( PropertyID.FormatProvider );
				}
			}
		}

		/// <summary>
		/// Specifies whether to use the default format or a custom format string to display the date and time.
		/// </summary>
		[LocalizedDescription("LD_UltraDateTimeEditor_P_FormatString")]
		[LocalizedCategory("LC_Behavior")]
		public string FormatString
		{
			get { return this.formatString; }
			set
			{
				if ( this.formatString != value )
				{
					this.formatString = value;

					this.mainElement.DirtyChildElements( );

					this.NotifyPropChange( PropertyID.FormatString );
				}
			}
		}

		/// <summary>
		/// Specifies the ImageList to use when working with images.
		/// </summary>
		[LocalizedCategory("LC_Data")]
		[LocalizedDescription("LD_UltraDateTimeEditor_P_ImageList")]
		public System.Windows.Forms.ImageList ImageList
		{
			get { return this.imageList; }
			set
			{
				if (value != this.imageList)
				{
					this.imageList = value;

					this.mainElement.DirtyChildElements(true);

					this.NotifyPropChange(PropertyID.Text);
				}
			}
		}

		/// <summary>
		/// Indicates whether the control is in edit mode all the time or not.
		/// </summary>
		[LocalizedDescription("LD_UltraDateTimeEditor_P_AlwaysInEditMode")]
		[LocalizedCategory("LC_Behavior")]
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

					// Entering edit mode can fail quietly, for example in design mode or before
					// the elements exist. OnPaint retries on the first draw.
					if ( this.alwaysInEditMode )
						this.EnterEditMode( );
				}
			}
		}

		/// <summary>
		/// Overridden. Returns the default size of the control.
		/// </summary>
		[Browsable(false)]
		protected override System.Drawing.Size DefaultSize
		{
			get
			{
				return new Size( 
					EditorWithTextDropDownControlBase.defaultDropDownBasedControlWidth,
					EditorWithTextDropDownControlBase.defaultDropDownBasedControlHeight );
			}
		}

		/// <summary>
		/// Returns or sets the color of the image that is treated as transparent.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraDateTimeEditor_P_ImageTransparentColor")]
		public System.Drawing.Color ImageTransparentColor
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

					this.mainElement.DirtyChildElements( true );

					this.NotifyPropChange( PropertyID.ImageTransparentColor );
				}
			}
		}

		/// <summary>
		/// Returns or sets the value of the control. Null is returned when the control holds no date.
		/// </summary>
		[LocalizedCategory("LC_Data")]
		[TypeConverter(typeof(StringConverter))]
		[Bindable( true )]
		[LocalizedDescription("LD_UltraDateTimeEditor_P_Value")]
		public object Value
		{
			get
			{
				// Null and DBNull both read back as null. Otherwise the value is the DateTime
				// property, not the stored object.
				if ( null == this.controlValue || DBNull.Value == this.controlValue )
					return null;

				return this.DateTime;
			}
			// This setter accepts null, DBNull, DateTime, or a string parsed with FormatProvider.
			// Any other type changes nothing, but it still fires ValueChanged and repaints,
			// because isValid stays true.
			set
			{
				// In edit mode let the editor take the value.
				//
				if ( this.DateTimeEditor.IsInEditMode )
				{
					this.DateTimeEditor.Value = value;
					this.controlValue = value;
					return;
				}

				bool isValid = true;

				// This is a reference comparison on boxed objects. Two equal DateTime values in
				// separate boxes still count as a change, so setting the same date again fires
				// ValueChanged.
				if ( value != this.controlValue )
				{
					if ( null == value || DBNull.Value == value )
					{
						// Null and DBNull are rejected before anything is stored when Nullable is
						// false. controlValue keeps its old value.
						if ( !this.Nullable )
							throw new Exception( SR.GetString( "LER_UltraDateTimeEditor_Exception_ValueNotNullable" ) );

						this.controlValue = value;

						this.NotifyPropChange( PropertyID.Value );
					}
					else
					{
						if ( value is System.DateTime )
						{
							// InternalSetDateTime throws when the date is outside
							// MinDate..MaxDate. In that case controlValue is left unchanged and no
							// notification is sent.
							this.InternalSetDateTime( (System.DateTime)value );

							this.controlValue = this.dateTime;

							this.NotifyPropChange( PropertyID.Value );
						}

						if ( value is string )
						{
							string text = value as string;

							// An empty string means null if the control is nullable.
							//
							if ( null != text && text.Length == 0 && this.nullable )
							{
								// The recursion returns straight away, so the ValueChanged and
								// repaint below happen once, inside the nested call.
								this.Value = null;
								return;
							}

							System.DateTime parsedDate = this.dateTime;

							try
							{
								// DateTime.Parse with a null FormatProvider uses the current
								// culture. Unparseable text sets isValid to false, so the value
								// stays unchanged and no ValueChanged is fired.
								parsedDate = DateTime.Parse( text, this.FormatProvider );
							}
							catch
							{
								isValid = false;
							}

							if ( isValid )
							{
								this.InternalSetDateTime( parsedDate );

								this.controlValue = this.dateTime;

								this.NotifyPropChange( PropertyID.Value );
							}
						}
					}

					// The edit-mode check is repeated because InternalSetDateTime and
					// NotifyPropChange run in between.
					if ( isValid && !this.DateTimeEditor.IsInEditMode )
						this.FireValueChanged( new System.EventArgs( ) );

					if ( null != this.mainElement )
					{
						this.mainElement.DirtyChildElements( true );
						this.Update( );
					}
				}
			}
		}

		/// <summary>
		/// Indicates whether the control accepts null values.
		/// </summary>
		[LocalizedDescription("LD_UltraNumericEditor_P_Nullable")]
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

					// Turning Nullable off turns a null value back into the stored dateTime, so
					// Value never reads null on a non-nullable control.
					if ( !this.nullable )
						this.controlValue = this.dateTime;

					this.mainElement.DirtyChildElements( true );

					this.NotifyPropChange( PropertyID.Nullable );
				}
			}
		}

		/// <summary>
		/// Returns or sets the text displayed when the value is null.
		/// </summary>
		[LocalizedDescription("LD_UltraNumericEditor_P_NullText")]
		[LocalizedCategory("LC_Appearance")]
		public string NullText
		{
			get
			{
				return this.nullText;
			}
			set
			{
				if ( value != this.nullText )
				{
					this.nullText = value;

					this.NotifyPropChange( PropertyID.NullText );
				}
			}
		}

		/// <summary>
		/// Returns or sets the mask character to be used for the prompt character.
		/// </summary>
		[LocalizedDescription("LD_UltraDateTimeEditor_P_PromptChar")]
		[LocalizedCategory("Appearance")]
		public char PromptChar
		{
			get
			{
				return this.promptChar;
			}
			set
			{
				if ( value != this.promptChar )
				{
					// If value is 0 then use a space as the prompt char. Also ensure that
					// the prompt char is not a control char.
					//
					if ( '\0' == value )
						value = ' ';

					// Prompt characters that are among the listed control characters are rejected.
					// A '\0' value has already been changed to a space above.
					if ( "\b\t\u0013".IndexOf( value ) >= 0 )
						throw new Exception( SR.GetString( "LE_V2_Exception_39" ) );

					this.promptChar = value;
					this.UIElement.DirtyChildElements( );

					this.NotifyPropChange( PropertyIds.PromptChar );
				}
			}
		}

		/// <summary>
		/// Returns true if the control is in edit mode.
		/// </summary>
        [DesignerSerializationVisibility ( DesignerSerializationVisibility.Hidden )]
        [Browsable( false )]
		public bool IsInEditMode
		{
			get 
			{ 
				// In design mode always return false.
				//
				if ( this.IsDesignMode )
					return false;

				// At design time this is always false, so the designer never treats the control as
				// editing.
				return this.DateTimeEditor.IsInEditMode; 
			}
		}

		/// <summary>
		/// Returns the embeddable editor object who's properties need to be shared amongst all the embeddable elements
		/// using this embeddable editor.
		/// </summary>
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable( false )]
		public virtual EmbeddableEditorBase Editor
		{
			get { return this.DateTimeEditor; }
		}

		/// <summary>
		/// Displays Calendar dropdown if the control is in edit mode.
		/// </summary>
		/// <returns>True if the dropdown was shown, otherwise false.</returns>
		public bool DropDown()
		{
			// Focus is set first, since the control normally enters edit mode on focus. The
			// calendar opens only if edit mode was actually entered.
			this.Focus();

			if ( !this.DateTimeEditor.IsInEditMode )
				return false;

			return this.DateTimeEditor.DropDown( );
		}

		/// <summary>
		/// Closes up the dropdown
		/// </summary>
		public void CloseUp( )
		{
			if ( !this.DateTimeEditor.IsInEditMode )
				return;

			this.DateTimeEditor.CloseUp( );
		}

		#region IProvidesEmbeddableEditor Implementation

		/// <summary>
		/// Returns the copy of the embeddable editor object.
		/// </summary>
		EmbeddableEditorBase IProvidesEmbeddableEditor.Editor 
		{ 
			get
			{
				IProvidesEmbeddableEditor ipee = this;

				// External consumers get the copy, not the editor that this control uses for its
				// own input.
				return this.DateTimeEditorCopy;
			}
		}

		#endregion IProvidesEmbeddableEditor Implementation

		/// <summary>
		/// Overridden. Adds property changed event handler.
		/// </summary>
		protected override void OnCreateControl()
		{
			// Prop change events are fired when the properties are changed in the main
			// panel element.
			//
			this.PropertyChanged += this.PropertyChangedHandler;

			// Resize the control.
			//
			this.AutoSizeControl( );

			// The form's Activated and Deactivate events trigger a repaint, so the element can
			// reflect the window's active state.
			System.Windows.Forms.Form parentForm = TextEditorControlBase.GetParentForm(this);
			
			// Hook into the form's activate and deactivate events so the element
			// gets refreshed when the form's activation changes.
			//
			if ( null != parentForm )
			{
				parentForm.Activated += new EventHandler( this.OnFormActivate );
				parentForm.Deactivate += new EventHandler( this.OnFormDeactivate );
			}

			// The base call comes last, after sizing and hooks are in place.
			base.OnCreateControl();
		}

		/// <summary>
		/// Overridden. Disposes of the embeddable editor, property change event handler and property change event.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Nothing is released on a finalizer call, and base.Dispose is not reached in that
			// case either.
			if ( !disposing )
				return;
			
			System.Windows.Forms.Form parentForm = TextEditorControlBase.GetParentForm(this);
			
			// Unhook from the form's activate and deactivate events.
			//
			if ( null != parentForm )
			{
				// A new delegate for the same method and target compares equal, so -= removes the
				// handler added in OnCreateControl. This assumes the parent form is still the same
				// one.
				parentForm.Activated -= new EventHandler( this.OnFormActivate );
				parentForm.Deactivate -= new EventHandler( this.OnFormDeactivate );
			}

			// Only the main editor is disposed here. embeddableEditorCopy is not touched in this
			// method.
			if ( null != this.embeddableEditor && !this.embeddableEditor.Disposed )
				this.embeddableEditor.Dispose( );

			if ( !this.mainElement.Disposed )
				this.mainElement.Dispose( );

			// PropertyChangedHandler returns the cached delegate, so the same instance that was
			// added is removed. The cache is then cleared.
			this.PropertyChanged -= this.PropertyChangedHandler;
			this.propChangedEventHandler = null;

			base.Dispose( disposing );
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint (e);
			
			// AlwaysInEditMode is applied on the first paint. EnterEditMode needs the
			// DateTimeEditorUIElement, which exists only once the element tree has been built.
			if ( this.firstDraw )
			{
				this.firstDraw = false;

				// Enter the edit mode if the AlwaysInEditMode is set to true.
				//
				if ( this.AlwaysInEditMode && !this.DateTimeEditor.IsInEditMode )
					this.EnterEditMode( );
			}
		}

		internal bool InternalIsInputKey( Keys keyData )
		{
			return this.IsInputKey( keyData );
		}

		/// <summary>
		/// Overridden. Returns a value indicating whether the specified key is a regular input key that should be handled by the control or a special key that is processed by the control's container.
		/// </summary>
		/// <param name="keyData">A Keys value that represents the keyboard input.</param>
		/// <returns>True if the specified key is a regular input key; otherwise, false.</returns>
		protected override bool IsInputKey( Keys keyData )
		{
			// If the drop down is dropped down and Tab or Tab + Shift keys are pressed,
			// treat them as a regular input keys so that we can process them ourselves
			// and close up the dropdown and then advance to the next control. 
			//
			if ( this.DateTimeEditor.IsDroppedDown
				&& ( keyData == ( Keys.Tab | Keys.Shift ) || keyData == Keys.Tab ) )
				return true;

			return this.DateTimeEditor.IsInputKey( keyData );
		}

		/// <summary>
		/// Overridden. Called to determine if a character is an input character that the control recognizes.
		/// </summary>
		/// <param name="charCode">The character to test.</param>
		/// <returns>true if the character should be sent directly to the control; otherwise, else.</returns>
		protected override bool IsInputChar( char charCode )
		{
			// If the ALT key is down, then return false so that the character is left
			// to the rest of the code.
			//
			if ( Keys.Alt == ( Control.ModifierKeys & Keys.Alt ) )
				return false;

			return true;
		}

		/// <summary>
		/// Overridden. Called when the control gets focus. Enters the edit mode.
		/// </summary>
		protected override void OnGotFocus(EventArgs e)
		{
			if ( !this.DateTimeEditor.IsInEditMode )
			{
				// The edit area may not be built yet when focus arrives. In that case edit mode is
				// skipped, and OnEnter tries again after verifying the elements.
				DateTimeEditorUIElement daEle = this.mainElement.GetDescendant( typeof( DateTimeEditorUIElement ) ) 
					as DateTimeEditorUIElement;
				// If we cannot find the edit area element, don't enter edit mode
				//
				if ( null != daEle )
					this.DateTimeEditor.EnterEditMode( daEle );
			}

			base.OnGotFocus( e );
		}

		/// <summary>
		/// Overridden. Called when the control is being activated. Enters the edit mode.
		/// </summary>
		protected override void OnEnter(EventArgs e)
		{
			// The element tree is rebuilt before looking for the edit area, so a control that has
			// not painted yet still gets its DateTimeEditorUIElement.
			mainElement.DirtyChildElements( true );
			mainElement.VerifyChildElements( true );
			// When no child elements exist yet, Update forces a paint before the lookup.
			if ( this.mainElement.ChildElements.Count == 0 )
				this.Update( );

			DateTimeEditorUIElement daEle = this.mainElement.GetDescendant( typeof( DateTimeEditorUIElement ) ) 
				as DateTimeEditorUIElement;
			// If we cannot find the edit area element, don't enter edit mode
			//
			if ( null != daEle )
				this.DateTimeEditor.EnterEditMode( daEle );

			base.OnEnter( e );
		}

		/// <summary>
		/// Overridden. Exit edit mode.
		/// </summary>
		protected override void OnLeave(EventArgs e)
		{
			// Outside edit mode the control's Text is parsed. In edit mode the raw editor text is
			// parsed instead, because the value may not have been committed yet.
			string text = this.Text;
			if ( this.DateTimeEditor.IsInEditMode )
				text = this.DateTimeEditor.CurrentEditText;

			// Always exit the edit mode on leave when the AlwaysInEditMode is set to
			// false.
			//
			if ( !this.alwaysInEditMode && this.DateTimeEditor.IsInEditMode )
			{
				// If the entered date is out of range, restore the last valid date.
				//
				try 
				{
					DateTime dt = DateTime.Parse( text, this.FormatProvider );
					if ( dt < this.MinDate || dt > this.MaxDate )
					{
						this.InternalSetDateTime( this.lastValidDate );
						
						this.controlValue = this.dateTime;
						
						// The inner editor is still in edit mode here, so it is given the restored
						// date before ExitEditMode commits its text. Otherwise the out-of-range
						// text would be committed afterwards.
						this.DateTimeEditor.Value = this.dateTime;
					}
				}
				catch ( Exception ) { }

				// Edit mode is left only when AlwaysInEditMode is false. When it is true, the
				// control stays editable after losing focus, and only the stored date is
				// corrected.
				this.DateTimeEditor.ExitEditMode( true, true );
			}
			else
			{
				try 
				{
					DateTime dt = DateTime.Parse( text, this.FormatProvider );
					if ( dt < this.MinDate || dt > this.MaxDate )
					{
						// This branch also runs when the editor is not in edit mode at all. Only
						// the stored fields are reset; the inner editor's value is not touched.
						this.InternalSetDateTime( this.lastValidDate );
						
						this.controlValue = this.dateTime;
					}
				}
				catch ( Exception ) { }
			}
						
			this.mainElement.DirtyChildElements( true );

			base.OnLeave(e);
		}

		/// <summary>
		/// Overridden. On key down, makes sure that the tab/shift+tab are handled properly. Normally they would've been filtered by IsInputKey.
		/// </summary>
		protected override void OnKeyDown(KeyEventArgs e)
		{
			// The base handler raises KeyDown to subscribers first. A handler that sets Handled
			// stops the tab handling and the forwarding to Owner.
			base.OnKeyDown(e);

			// Raise the KeyDown has been called. If handled return.
			//
			if ( e.Handled )
				return;

			// Handle tab and tab+shift. IsInputKey prevents the tab keys from being regular
			// keys, thus ProcessDialogKey won't see them and hence we have to manually
			// handle them here.
			//
			if ( e.KeyData == ( Keys.Tab | Keys.Shift ) || e.KeyData == Keys.Tab )
			{
				this.ProcessDialogKey( e.KeyData );
				return;
			}

			// Only input keys are forwarded to the owner. Dialog keys such as Enter or Escape are
			// left to the form unless the editor claims them.
			if ( this.IsInputKey( e.KeyData ) )			
				this.Owner.RaiseKeyDown( e );
		}

		/// <summary>
		/// Overridden. On key up, raises the KeyUp event.
		/// </summary>
		protected override void OnKeyUp(KeyEventArgs e)
		{
			base.OnKeyUp(e);
			
			// Raise the KeyUp has been called. If handled return.
			//
			if ( e.Handled )
				return;

			if ( this.IsInputKey( e.KeyData ) )	
				this.Owner.RaiseKeyUp( e );
		}

		/// <summary>
		/// Overridden. On key press, raises the KeyPress event.
		/// </summary>
		protected override void OnKeyPress( KeyPressEventArgs e )
		{
			base.OnKeyPress(e);

			// Raise the KeyPress has been called. If handled return.
			//
			if ( e.Handled )
				return;

			this.Owner.RaiseKeyPress( e );
		}

		#region Masked Edit Code

		/// <summary>
		/// Returns or sets the border style of the control.
		/// </summary>
		[LocalizedDescription("LD_UltraDateTimeEditor_P_BorderStyle")]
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
					this.NotifyPropChange( PropertyID.BorderStyle );
				}
			}
		}

		/// <summary>
		/// Returns or sets the Mask Date Time object associated with this object.
		/// </summary>
		[LocalizedDescription("LD_UltraDateTimeEditor_P_DateTime")]
		[LocalizedCategory("LC_Data")]
		[Bindable( true )]
		public DateTime DateTime
		{
			get	
			{ 
				// If the value is null and the control is nullable, return the min date
				// just like we do in the Value property.
				//
				if ( null == this.controlValue || DBNull.Value == this.controlValue )
				{
					// A null value reads as MinDate on a nullable control. On a non-nullable
					// control the last stored dateTime is returned instead.
					if (this.Nullable)
						return this.MinDate;
				}

				return this.dateTime; 
			}

			set	
			{ 
				// In edit mode the editor is given the new value before the range check below. If
				// that check then throws, the editor may already show a date that the control did
				// not store.
				if ( this.DateTimeEditor.IsInEditMode )
					this.DateTimeEditor.Value = value;

				// The null check lets the same date be reapplied after the control was null, so
				// that the control becomes non-null again.
				if ( this.dateTime != value || null == this.controlValue )
				{
					// Throw an exception if the date is not in the valid range.
					//
					if ( value < this.minDate || value > this.maxDate )
						throw new System.ArgumentException( SR.GetString("LE_V2_Exception_5") );

					this.InternalSetDateTime( value );
					
					this.controlValue = this.dateTime;

					if ( null != this.mainElement )
					{
						// Invalidate the UI element which will take care of setting the text and
						// other properties of the elements.
						//
						this.mainElement.DirtyChildElements( true );
						this.Update( );
					}

					if ( !this.DateTimeEditor.IsInEditMode )
						this.FireValueChanged( new System.EventArgs( ) );

					this.NotifyPropChange( PropertyID.DateTime );
				}
			}
		}

		/// <summary>
		/// returns true if the date is valid
		/// </summary>
		[Browsable(false)]
        [DesignerSerializationVisibility ( DesignerSerializationVisibility.Hidden )]
		public bool IsDateValid
		{
			// Outside edit mode the stored date is always counted as valid. Only text typed during
			// editing can be invalid.
			get { return (!this.DateTimeEditor.IsInEditMode || this.DateTimeEditor.IsValid); }
		}

		/// <summary>
		/// Determines how the dropdown calendar is aligned within the editor element.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraDateTimeEditor_P_DropDownCalendarAlignment")]
		public DropDownListAlignment DropDownCalendarAlignment
		{
			get
			{ 
				return this.dropdownCalendarAlignment; 
			}
			set
			{
				if ( this.dropdownCalendarAlignment != value )
				{
					this.dropdownCalendarAlignment = value;

					// No repaint is requested here; the alignment is only pushed to both editors.
					this.DateTimeEditor.DropDownListAlignment = this.dropdownCalendarAlignment;
					this.DateTimeEditorCopy.DropDownListAlignment = this.dropdownCalendarAlignment;

					this.NotifyPropChange( PropertyID.DropDownCalendarAlignment );
				}
			}
		}

		#endregion Masked Edit Code

		internal bool IsDesignMode
		{
			get
			{
				return this.DesignMode;
			}
		}

		/// <summary>
		/// Resolved border style.
		/// </summary>
		internal UIElementBorderStyle BorderStyleResolved
		{
			get
			{
				// Default resolves to Inset for the border and to WindowsXPCommandButton for the
				// buttons.
				return this.borderStyle == UIElementBorderStyle.Default ?
					UIElementBorderStyle.Inset : this.borderStyle;
			}
		}
		
		/// <summary>
		/// Resolved button style.
		/// </summary>
		internal UIElementButtonStyle ButtonStyleResolved 
		{
			get
			{
				return this.buttonStyle == UIElementButtonStyle.Default ?
					UIElementButtonStyle.WindowsXPCommandButton : this.buttonStyle;
			}
		}

		/// <summary>
		/// This returns false in design mode, before the element tree exists, or when no edit area
		/// is found. Otherwise it returns what the editor reports.
		/// </summary>
		internal bool EnterEditMode( )
		{
			if ( this.IsDesignMode )
				return false;

			if ( null == this.UIElement )
				return false;

			DateTimeEditorUIElement daEle = this.UIElement.GetDescendant( typeof( DateTimeEditorUIElement ) ) 
				as DateTimeEditorUIElement;

			if ( null == daEle )
				return false;

			return this.DateTimeEditor.EnterEditMode( daEle );
		}

		#region ResetBorderStyle

		/// <summary>
		/// Resets the <b>borderStyle</b> property to its default value
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetBorderStyle()
		{
			this.borderStyle = UIElementBorderStyle.Default;

			this.mainElement.DirtyChildElements( );
		}

		#endregion ResetBorderStyle

		#region Reset methods

		#region ResetDropDownButtonAlignment

		/// <summary>
		/// Resets DropDownButtonAlignment property to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetDropDownButtonAlignment( )
		{
			this.DropDownButtonAlignment = UltraDateTimeEditor.defaultDropDownButtonAlignment;
		}

		#endregion ResetDropDownButtonAlignment

		#region ResetSpinButtonAlignment

		/// <summary>
		/// Resets SpinButtonAlignment property to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetSpinButtonAlignment( )
		{
			this.SpinButtonAlignment = UltraDateTimeEditor.defaultSpinButtonAlignment;
		}

		#endregion ResetSpinButtonAlignment

		#region ResetDropDownButtonDisplayStyle

		/// <summary>
		/// Resets DropDownButtonDisplayStyle property to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetDropDownButtonDisplayStyle( )
		{
			this.dropDownButtonDisplayStyle = UltraDateTimeEditor.defaultDropDownButtonDisplayStyle;

			this.mainElement.DirtyChildElements( true );
		}

		#endregion ResetDropDownButtonDisplayStyle

		#region ResetSpinButtonDisplayStyle
		
		/// <summary>
		/// Resets SpinButtonDisplayStyle property to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetSpinButtonDisplayStyle( )
		{
			this.spinButtonDisplayStyle = UltraDateTimeEditor.defaultSpinButtonDisplayStyle;

			this.mainElement.DirtyChildElements( true );
		}

		#endregion ResetSpinButtonDisplayStyle

		#region ResetButtonStyle

		/// <summary>
		/// Resets ButtonStyle property to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetButtonStyle( )
		{
			this.buttonStyle = UltraDateTimeEditor.defaultButtonStyle;

			this.mainElement.DirtyChildElements( true );
		}

		#endregion ResetButtonStyle

		#region ResetMinDate

		/// <summary>
		/// Resets the MinDate property to the default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetMinDate( )
		{
			// Reset writes the field directly and skips the MinDate < MaxDate check and the
			// property change notification.
			this.minDate = UltraDateTimeEditor.defaultMinDate;
			this.mainElement.DirtyChildElements( );
		}

		#endregion ResetMinDate

		#region ResetMaxDate

		/// <summary>
		/// Resets the MaxDate property to the default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetMaxDate( )
		{
			this.maxDate = UltraDateTimeEditor.defaultMaxDate;
			this.mainElement.DirtyChildElements( );
		}

		#endregion ResetMaxDate

		#region ResetDateTime

		/// <summary>
		/// Resets the DateTime property to the default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetDateTime( )
		{
			// The range check and ValueChanged are skipped, since DefaultDateTime always lies
			// within MinDate..MaxDate.
			this.dateTime = this.DefaultDateTime;
			this.controlValue = this.dateTime;
			this.mainElement.DirtyChildElements( );
		}

		#endregion ResetDateTime

		#region ResetDisplayStyle

		/// <summary>
		/// Resets DisplayStyle property to the default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetDisplayStyle( )
		{
			this.displayStyle = UltraDateTimeEditor.defaultDisplayStyle;
			this.mainElement.DirtyChildElements( );
		}

		#endregion ResetDisplayStyle

		#region ResetMaskInput

		/// <summary>
		/// Resets MaskInput property to the default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetMaskInput( )
		{
			this.inputMask = null;
			
			this.mainElement.DirtyChildElements( );
		}

		#endregion ResetMaskInput

		#region ResetMaskDataMode

		/// <summary>
		/// Resets the MaskDataMode property to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetMaskDataMode( )
		{
			this.dataMode = UltraDateTimeEditor.defaultDataMode;
			this.mainElement.DirtyChildElements( );
		}

		#endregion ResetMaskDataMode

		#region ResetMaskDisplayMode

		/// <summary>
		/// Resets the MaskDisplayMode property to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetMaskDisplayMode( )
		{
			this.displayMode = UltraDateTimeEditor.defaultDisplayMode;
			this.mainElement.DirtyChildElements( );
		}

		#endregion ResetMaskDisplayMode

		#region ResetMaskClipMode

		/// <summary>
		/// Resets the MaskClipMode to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetMaskClipMode( )
		{
			this.clipMode = UltraDateTimeEditor.defaultClipMode;
			this.mainElement.DirtyChildElements( );
		}

		#endregion ResetMaskClipMode

		#region ResetFormatProvider

		/// <summary>
		/// Resets the FormatProcvider property to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetFormatProvider( )
		{
			this.formatProvider = null;
			
			this.mainElement.DirtyChildElements( );
		}

		#endregion ResetFormatProvider

		#region ResetFormatString

		/// <summary>
		/// Resets the FormatString property to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetFormatString( )
		{
			this.formatString = null;
			
			this.mainElement.DirtyChildElements( );
		}

		#endregion ResetFormatString

		#region ResetImageList

		/// <summary>
		/// Resets the Image List Property to its default.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetImageList()
		{
			this.imageList = null;

			this.mainElement.DirtyChildElements();
		}

		#endregion ResetImageList

		#region ResetDropDownCalendarAlignment

		/// <summary>
		/// Resets DropDownCalendarAlignment property to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetDropDownCalendarAlignment( )
		{
			this.dropdownCalendarAlignment = UltraDateTimeEditor.defaultDropDownCalendarAlignment;
		}

		#endregion ResetDropDownCalendarAlignment

		#region ResetAlwaysInEditMode

		/// <summary>
		/// Resets AlwaysInEditMode property to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetAlwaysInEditMode()
		{
			this.alwaysInEditMode = UltraDateTimeEditor.defaultAlwaysInEditMode;
			this.mainElement.DirtyChildElements( );
		}

		#endregion ResetAlwaysInEditMode

		#region ResetImageTransparentColor

		/// <summary>
		/// Resets ImageTransparentColor property to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetImageTransparentColor( )
		{
			this.transparentColor = System.Drawing.Color.Transparent;
			this.mainElement.DirtyChildElements( );
		}

		#endregion ResetImageTransparentColor

		#region ResetValue

		/// <summary>
		/// Resets the Value property to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetValue( )
		{
			this.dateTime = this.DefaultDateTime;
			// This also clears a null value back to a date.
			this.controlValue = this.dateTime;

			this.mainElement.DirtyChildElements( );
		}

		#endregion ResetValue

		#region ResetNullText

		/// <summary>
		/// Resets the NullText property to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetNullText()
		{
			this.nullText = string.Empty;

			// A repaint is needed only while the null text is actually shown.
			if ( null == this.controlValue || DBNull.Value == this.controlValue )
				this.mainElement.DirtyChildElements( );
		}

		#endregion ResetNullText
		
		#region ResetNullable

		/// <summary>
		/// Resets the Nullable property to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetNullable()
		{
			this.nullable = UltraDateTimeEditor.defaultNullable;
		}

		#endregion ResetNullable

		/// <summary>
		/// Resets the PromptChar property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetPromptChar()
		{
			this.promptChar = UltraDateTimeEditor.defaultPromptChar;
			this.UIElement.DirtyChildElements();
		}

		#endregion Reset methods

		#region ShouldSerialize methods

		#region ShoudSerializeBorderStyle
		
		/// <summary>
		/// Called during design time to determine whether the BorderStyle property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeBorderStyle()
		{
			return UltraDateTimeEditor.defaultBorderStyle != this.borderStyle;
		}

		#endregion ShoudSerializeBorderStyle
	   
		#region ShouldSerializeMinDate

		/// <summary>
		/// Called during design time to determine whether the MinDate property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeMinDate()
		{
			return UltraDateTimeEditor.defaultMinDate != this.minDate;
		}

		#endregion ShouldSerializeMinDate

		#region ShouldSerializeDateTime

		/// <summary>
		/// Called during design time to determine whether the DateTime property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeDateTime()
		{
			// DefaultDateTime depends on today's date, so a DateTime equal to today is not
			// serialized. Reopening the form on another day resets it to that day.
			return ( this.dateTime != this.DefaultDateTime );
		}

		#endregion ShouldSerializeDateTime

		#region ShouldSerializeMaxDate

		/// <summary>
		/// Called during design time to determine whether the MaxDate property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeMaxDate()
		{
			return UltraDateTimeEditor.defaultMaxDate != this.maxDate;
		}

		#endregion ShouldSerializeMaxDate

		#region ShouldSerializeDropDownButtonAlignment

		/// <summary>
		/// Called during design time to determine whether the DropDownButtonAlignment property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeDropDownButtonAlignment( )
		{
			return UltraDateTimeEditor.defaultDropDownButtonAlignment != this.DropDownButtonAlignment;
		}

		#endregion ShouldSerializeDropDownButtonAlignment

		#region ShouldSerializeSpinButtonAlignment

		/// <summary>
		/// Called during design time to determine whether the SpinButtonAlignment property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeSpinButtonAlignment( )
		{
			return UltraDateTimeEditor.defaultSpinButtonAlignment != this.SpinButtonAlignment;
		}

		#endregion ShouldSerializeSpinButtonAlignment

		#region ShouldSerializeDropDownButtonDisplayStyle

		/// <summary>
		/// Called during design time to determine whether the DropDownButtonDisplayStyle property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeDropDownButtonDisplayStyle( )
		{
			return UltraDateTimeEditor.defaultDropDownButtonDisplayStyle != this.dropDownButtonDisplayStyle;
		}

		#endregion ShouldSerializeDropDownButtonDisplayStyle

		#region ShouldSerializeSpinButtonDisplayStyle

		/// <summary>
		/// Called during design time to determine whether the SpinButtonDisplayStyle property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeSpinButtonDisplayStyle( )
		{
			return UltraDateTimeEditor.defaultSpinButtonDisplayStyle != this.spinButtonDisplayStyle;
		}

		#endregion ShouldSerializeSpinButtonDisplayStyle

		#region ShouldSerializeButtonStyle

		/// <summary>
		/// Called during design time to determine whether the ButtonStyle property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeButtonStyle( )
		{
			return UltraDateTimeEditor.defaultButtonStyle != this.buttonStyle;
		}

		#endregion ShouldSerializeButtonStyle

		#region ShouldSerializeDisplayStyle

		/// <summary>
		/// Called during design time to determine whether the DisplayStyle property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeDisplayStyle( )
		{
			return UltraDateTimeEditor.defaultDisplayStyle != this.displayStyle;
		}

		#endregion ShouldSerializeDisplayStyle

		#region ShouldSerializeMaskInput

		/// <summary>
		/// Called during design time to determine whether the MaskInput property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeMaskInput( )
		{
			// A null mask means the editor builds a default mask from FormatProvider. An empty
			// string is still serialized.
			return null != this.inputMask;
		}

		#endregion ShouldSerializeMaskInput

		#region ShouldSerializeMaskDataMode

		/// <summary>
		/// Called during design time to determine whether MaskDataMode property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeMaskDataMode( )
		{
			return UltraDateTimeEditor.defaultDataMode != this.dataMode;
		}

		#endregion ShouldSerializeMaskDataMode

		#region ShouldSerializeMaskDisplayMode

		/// <summary>
		/// Called during design time to determine whether MaskDisplayMode property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeMaskDisplayMode()
		{
			return UltraDateTimeEditor.defaultDisplayMode != this.displayMode;
		}

		#endregion ShouldSerializeMaskDisplayMode

		#region ShouldSerializeMaskClipMode

		/// <summary>
		/// Called during design time to determine whether MaskClipMode property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeMaskClipMode( )
		{
			return UltraDateTimeEditor.defaultClipMode != this.clipMode;
		}

		#endregion ShouldSerializeMaskClipMode

		#region ShouldSerializeFormatProvider

		/// <summary>
		/// Called during design time to determine whether the FormatProvider property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeFormatProvider( )
		{
			return null != this.formatProvider;
		}

		#endregion ShouldSerializeFormatProvider

		#region ShouldSerializeFormatString

		/// <summary>
		/// Called during design time to determine whether the FormatString property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeFormatString( )
		{
			return null != this.formatString;
		}

		#endregion ShouldSerializeFormatString

		#region ShouldSerializeImageList

		/// <summary>
		/// Called during design time to determine whether the ImageList property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeImageList()
		{
			return null != this.imageList;
		}

		#endregion ShouldSerializeImageList

		#region ShouldSerializeDropDownCalendarAlignment

		/// <summary>
		/// Called during design time to determine whether the DropDownCalendarAlignment property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeDropDownCalendarAlignment( )
		{
			return UltraDateTimeEditor.defaultDropDownCalendarAlignment != this.dropdownCalendarAlignment;
		}

		#endregion ShouldSerializeDropDownCalendarAlignment

		#region ShouldSerializeAlwaysInEditMode

		/// <summary>
		/// Called during design time to determine whether the AlwaysInEditMode property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeAlwaysInEditMode()
		{
            // The default is false, so only true is written.
            return this.alwaysInEditMode;
		}

		#endregion ShouldSerializeAlwaysInEditMode

		#region ShouldSerializeImageTransparentColor

		/// <summary>
		/// Called during design time to determine whether the ImageTransparentColor property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeImageTransparentColor( )
		{
			return System.Drawing.Color.Transparent != this.transparentColor;
		}

		#endregion ShouldSerializeImageTransparentColor

		#region ShouldSerializeValue

		/// <summary>
		/// Called during design time to determine whether the Value property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeValue()
		{
			// When the user sets the value to null, the persisted value should be DBNull.
			//
			if ( null == this.controlValue || DBNull.Value == this.controlValue )
				return true;

			return this.ShouldSerializeDateTime();
		}
        
		#endregion ShouldSerializeValue

		#region ShouldSerializeNullable

		/// <summary>
		/// Called during design time to determine whether the Nullable property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeNullable()
		{
			bool def = true;
			return def != this.nullable;
		}

		#endregion ShouldSerializeNullable

		#region ShouldSerializeNullText

		/// <summary>
		/// Called during design time to determine whether the NullText property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeNullText()
		{
			// This compares references; an empty string from a different source still equals
			// string.Empty after interning in most cases, but null is always serialized.
			return string.Empty != this.nullText;
		}

		#endregion ShouldSerializeNullText
		
		#region ShouldSerializePromptChar

		/// <summary>
		/// Called during design time to determine whether the PromptChar property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializePromptChar()
		{
			return UltraDateTimeEditor.defaultPromptChar != this.PromptChar;
		}

		#endregion ShouldSerializePromptChar

		#endregion ShouldSerialize methods


		/// <summary>
		/// Internaly called to resize the control.
		/// </summary>
		internal protected override void AutoSizeControl()
		{
			// Height is only adjusted when AutoSize is on; width is never changed. For example, a
			// text height of 13 plus 4 padding gives 17, Office2000 adds 2 to make 19, a 16-pixel
			// image needs 18, so the maximum is 19, and borders of 2 and 2 give 23.
			if ( !this.AutoSize )
				return;

			Font fnt = this.Font;

			// Resolve font using the appearance.
			//
			Font tmpFont = null;
			if ( this.Appearance.HasFontData )
			{
				// A temporary font made from the appearance must be disposed. The control's own
				// Font must not be, which is why tmpFont is tracked on its own.
				tmpFont = this.Appearance.CreateFont( fnt );
				if ( null != tmpFont )
					fnt = tmpFont;
			}
			
			// With no image, imageHeight stays 0 and does not affect the maximum below.
			int imageHeight = 0;
			Image img = this.Appearance.GetImage( this.ImageList );
			// The 2 extra pixels leave a margin above and below the image.
			if ( null != img )
				imageHeight = img.Height + 2;

			// Use the cached Graphics object via DrawUtility instead of the
			// control's CreateGraphics.
			//
			System.Drawing.Graphics graphics = DrawUtility.GetCachedGraphics( this );
			// "Wj" measures a tall capital together with a descender, so the height covers the
			// full glyph range.
			int height = graphics.MeasureString( "Wj", fnt ).ToSize( ).Height;
			
			height += UltraDateTimeEditor.defaultTextPadding;

			// The Office2000 display style needs 2 more pixels than the standard style.
			if ( EmbeddableElementDisplayStyle.Office2000 == this.DisplayStyle )
				height += 2;

			height = Math.Max( height, imageHeight );
			
			UIElementBorderWidths borderWidths = DrawUtility.CalculateBorderWidths(
				this.BorderStyleResolved, 
				   Border3DSide.Bottom |
				Border3DSide.Left|
				Border3DSide.Right |
				Border3DSide.Top |
				Border3DSide.Middle,
				this.mainElement );
			
			// Only the top and bottom border widths add to the height.
			height += borderWidths.Bottom + borderWidths.Top;

			this.SetBounds( this.Left, this.Top, this.Width, height, BoundsSpecified.Height );

			if ( null != tmpFont )
				tmpFont.Dispose( );

			// The cached Graphics object is borrowed and must be given back on every path after
			// GetCachedGraphics. An exception before this line would skip the release.
			DrawUtility.ReleaseCachedGraphics( graphics );
		}

		/// <summary>
		/// This method gets called by the embeddable element doPaint method to get the resolved image.
		/// </summary>
		internal Image GetImageFromAppearanceData( AppearanceData appData )
		{ 
			// An image given as an int is an index into ImageList. An index out of range, or a
			// missing ImageList, gives null rather than an exception.
			if ( !appData.HasPropertyBeenSet( AppearancePropFlags.Image ) )
				return null;

			if ( appData.Image is System.Drawing.Image )
				return appData.Image as System.Drawing.Image;
			else if ( appData.Image is int )
			{
				int index = (int)appData.Image;

				if ( null == this.imageList )
					return null;

				if ( index >= 0 && index < this.imageList.Images.Count )
					return this.imageList.Images[ index ];
			}

			return null;
		}


        #region OnFormActivate & OnFormDeactivate

		/// <summary>
		/// Activation changes only mark the elements dirty, so the next paint rebuilds them.
		/// </summary>
		protected internal void OnFormActivate( object sender, EventArgs e )
		{
			if ( null != this.mainElement )
				this.mainElement.DirtyChildElements( true );
		}

		protected internal void OnFormDeactivate( object sender, EventArgs e )
		{
			if ( null != this.mainElement )
				this.mainElement.DirtyChildElements( true );
		}

		#endregion // OnFormActivate & OnFormDeactivate


		#region Appearance

		/// <summary>
		/// Returns or sets the appearance object which defines the state, image and other appearance data.
		/// </summary>
		[LocalizedDescription("LD_UltraDateTimeEditor_P_Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
		[LocalizedCategory("LC_Appearance")]
		public AppearanceBase Appearance 
		{
			get	
			{ 
				if ( null == this.controlAppearance )
				{
					this.controlAppearance = new AppearanceHolder( );
					// The holder is created lazily with the shared handler. Reading Appearance is
					// therefore enough to subscribe to its changes.
					this.controlAppearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
				return this.controlAppearance.Appearance;
			}
			set
			{
				// The assignment goes ahead whenever there is no holder or no appearance yet, even
				// if the value is the same, so that the holder is created and the handler is
				// hooked exactly once.
				if ( null == this.controlAppearance || !this.controlAppearance.HasAppearance 
					|| ( value != this.controlAppearance.Appearance ) )
				{
					if ( null == this.controlAppearance )
					{
						this.controlAppearance = new AppearanceHolder( );
						this.controlAppearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.controlAppearance.Appearance = value;
					this.mainElement.Invalidate( );
				}
			}
		}

		/// <summary>
		/// Returns true of this control has an appearance.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable(false)]
		public bool HasAppearance
		{
			get{ return null != this.controlAppearance; }
		}

		/// <summary>
		/// Called during design time to determine whether the Appearance property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeAppearance()
		{                                           
			return this.HasAppearance &&
				this.controlAppearance.ShouldSerialize( );
		}
		
		/// <summary>
		/// Resets the Appearance property.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetAppearance()
		{
			if ( this.HasAppearance )
			{
				// If font data or image were set, the control needs to be resized.
				//
				bool fontDataChanged = this.Appearance.ShouldSerializeFontData( ) 
					|| null != this.Appearance.Image;

				this.controlAppearance.Reset( );

				if ( fontDataChanged )
					this.AutoSizeControl( );

				this.ControlUIElement.DirtyChildElements( );
			}
		}

		#endregion Appearance

		#region SubObjectPropChangeHandler

		/// <summary>
		/// The subobject prop change event handler.
		/// </summary>
		protected SubObjectPropChangeEventHandler SubObjectPropChangeHandler
		{
			get
			{
				if ( null == this.subObjectPropChangeHandler )
					this.subObjectPropChangeHandler = new SubObjectPropChangeEventHandler( this.OnSubObjectPropChanged );

				return this.subObjectPropChangeHandler;
			}
		}

		#endregion SubObjectPropChangeHandler

		#region ButtonAppearance

		/// <summary>
		/// This method resolves appearance of the drop down button element. The drop down button element 
		/// has a property of type AppearanceData which is used to resolve the appearance of the element.
		/// </summary>
		/// <param name="appearance">
		/// In / Out parameter: The AppearanceData struct containing the resolved apperance properties is passed in. This method resolves the property which are not resolved asd isneeded and updates it before returning.
		/// </param>
		/// <param name="requestedProps">
		/// In / Out parameter: AppearancePropFlags specifies one or more flags to indicate the properties that need to be
		/// resolved. When the required properties are resolved, the flags are also update in the return value.
		/// For example, assume that the caller sets up the requestProps var as follows:
		/// AppearancePropFlags requestedProps = AppearancePropFlags.BackColor | AppearancePropFlags.ForeColor;
		///
		/// When this method returns, requestedProps var is update as follows:
		/// requestedProps &amp;= ~AppearancePropFlags.BackColor;
		///
		/// Before returning, this method also updates the appearance var as follows:
		/// 1) It checks if the back color was set on the control. If so then it set it to the return value.
		/// 2) If the back color was not set on the control, and , requestedProps contains AppearancePropFlags.BackColor and if the back color has not already been resolved then it sets it to the appropriate system color.
		/// </param>
		public void ResolveButtonAppearance( ref AppearanceData appearance, 
			ref AppearancePropFlags requestedProps )
		{
			// Values merged from ButtonAppearance take priority. Each block below fills in a
			// system default only for a property that was requested and is still unset, and then
			// clears its flag.
			if ( this.HasButtonAppearance )
				this.ButtonAppearance.MergeData( ref appearance, ref requestedProps );

			if ( 0 != ( requestedProps & AppearancePropFlags.BackColor ) 
				&& !appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
			{
				appearance.BackColor = SystemColors.ControlLight;

				requestedProps &= ~AppearancePropFlags.BackColor;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.BackColorDisabled ) 
				&& !appearance.HasPropertyBeenSet( AppearancePropFlags.BackColorDisabled ) )
			{
				appearance.BackColorDisabled = SystemColors.Control;

				requestedProps &= ~AppearancePropFlags.BackColorDisabled;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.ForeColor ) 
				&& !appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) )
			{
				appearance.ForeColor = SystemColors.ControlText;

				requestedProps &= ~AppearancePropFlags.ForeColor;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.ForeColorDisabled ) 
				&& !appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColorDisabled ) )
			{
				appearance.ForeColorDisabled = SystemColors.ControlDark;

				requestedProps &= ~AppearancePropFlags.ForeColorDisabled;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.BorderColor ) 
				&& !appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor ) )
			{
				appearance.BorderColor = SystemColors.ControlDark;

				requestedProps &= ~AppearancePropFlags.BorderColor;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.BorderColor3DBase ) 
				&& !appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor3DBase ) )
			{
				appearance.BorderColor3DBase = SystemColors.Control;

				requestedProps &= ~AppearancePropFlags.BorderColor3DBase;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.TextHAlign ) 
				&& !appearance.HasPropertyBeenSet( AppearancePropFlags.TextHAlign ) )
			{
				appearance.TextHAlign = HAlign.Center;

				requestedProps &= ~AppearancePropFlags.TextHAlign;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.TextVAlign ) 
				&& !appearance.HasPropertyBeenSet( AppearancePropFlags.TextVAlign ) )
			{
				appearance.TextVAlign = VAlign.Middle;

				requestedProps &= ~AppearancePropFlags.TextVAlign;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.ImageHAlign ) 
				&& !appearance.HasPropertyBeenSet( AppearancePropFlags.ImageHAlign ) )
			{
				appearance.ImageHAlign = HAlign.Center;

				requestedProps &= ~AppearancePropFlags.ImageHAlign;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.ImageVAlign ) 
				&& !appearance.HasPropertyBeenSet( AppearancePropFlags.ImageVAlign ) )
			{
				appearance.ImageVAlign = VAlign.Middle;

				requestedProps &= ~AppearancePropFlags.ImageVAlign;
			}

			// Font properties the button did not set fall back to the control's appearance, not to
			// a system font.
			this.ResolveRemainingFontSettings( ref appearance, ref requestedProps );	
		}

		/// <summary>
		/// This method resolves appearance of the drop down list. The drop down list has a property
		/// of type AppearanceData which is used to resolve the appearance of the drop down list.
		/// </summary>
		/// <param name="appearance">
		/// In / Out parameter: The AppearanceData struct containing the resolved apperance properties is passed in. This method resolves the property which are not resolved asd isneeded and updates it before returning.
		/// </param>
		/// <param name="requestedProps">
		/// In / Out parameter: AppearancePropFlags specifies one or more flags to indicate the properties that need to be
		/// resolved. When the required properties are resolved, the flags are also update in the return value.
		/// For example, assume that the caller sets up the requestProps var as follows:
		/// AppearancePropFlags requestedProps = AppearancePropFlags.BackColor | AppearancePropFlags.ForeColor;
		///
		/// When this method returns, requestedProps var is update as follows:
		/// requestedProps &amp;= ~AppearancePropFlags.BackColor;
		///
		/// Before returning, this method also updates the appearance var as follows:
		/// 1) It checks if the back color was set on the control. If so then it set it to the return value.
		/// 2) If the back color was not set on the control, and , requestedProps contains AppearancePropFlags.BackColor and if the back color has not already been resolved then it sets it to the appropriate system color.
		/// </param>
		public void ResolveDropDownAppearance( ref AppearanceData appearance, 
			ref AppearancePropFlags requestedProps )
		{
			if ( this.HasDropDownAppearance )
				this.DropDownAppearance.MergeData( ref appearance, ref requestedProps );

			AppearanceData tmpAppData = new AppearanceData( );

			// BackColor, ForeColor and Cursor are resolved first through the control's appearance,
			// so an unset drop-down colour follows the editor's own colour.
			AppearancePropFlags tmpFlags = 
				AppearancePropFlags.BackColor	|	
				AppearancePropFlags.ForeColor	|	
				AppearancePropFlags.Cursor;
		
			// Resolve appearance for the elements with embeddable editor.
			//
			this.ResolveAppearance( ref tmpAppData, ref tmpFlags );

			if ( 0 != ( requestedProps & AppearancePropFlags.BackColor ) 
				&& !appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
			{
				appearance.BackColor = tmpAppData.BackColor;

				requestedProps &= ~AppearancePropFlags.BackColor;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.ForeColor ) 
				&& !appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) )
			{
				appearance.ForeColor = tmpAppData.ForeColor;

				requestedProps &= ~AppearancePropFlags.ForeColor;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.Cursor ) 
				&& !appearance.HasPropertyBeenSet( AppearancePropFlags.Cursor ) )
			{
				appearance.Cursor = tmpAppData.Cursor;

				requestedProps &= ~AppearancePropFlags.Cursor;
			}

			this.ResolveRemainingFontSettings( ref appearance, ref requestedProps );	
		}

		/// <summary>
		/// This method resolves appearance of the embeddable element. The embeddable element has a property
		/// of type AppearanceData which is used to resolve the appearance of the elements.
		/// </summary>
		/// <param name="appearance">
		/// In / Out parameter: The AppearanceData struct containing the resolved apperance properties is passed in. This method resolves the property which are not resolved asd isneeded and updates it before returning.
		/// </param>
		/// <param name="requestedProps">
		/// In / Out parameter: AppearancePropFlags specifies one or more flags to indicate the properties that need to be
		/// resolved. When the required properties are resolved, the flags are also update in the return value.
		/// For example, assume that the caller sets up the requestProps var as follows:
		/// AppearancePropFlags requestedProps = AppearancePropFlags.BackColor | AppearancePropFlags.ForeColor;
		///
		/// When this method returns, requestedProps var is update as follows:
		/// requestedProps &amp;= ~AppearancePropFlags.BackColor;
		///
		/// Before returning, this method also updates the appearance var as follows:
		/// 1) It checks if the back color was set on the control. If so then it set it to the return value.
		/// 2) If the back color was not set on the control, and , requestedProps contains AppearancePropFlags.BackColor and if the back color has not already been resolved then it sets it to the appropriate system color.
		/// </param>
		public void ResolveAppearance(ref AppearanceData appearance, 
			ref AppearancePropFlags requestedProps)
		{
			if ( this.HasAppearance )
				this.Appearance.MergeData( ref appearance, ref requestedProps );

			if ( 0 != ( requestedProps & AppearancePropFlags.BackColor ) 
				&& !appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
			{
				// A read-only control shows the Control system colour instead of Window as its
				// default background.
				if ( this.ReadOnly )
					appearance.BackColor = SystemColors.Control;
				else
					appearance.BackColor = SystemColors.Window;

				requestedProps &= ~AppearancePropFlags.BackColor;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.BackColorDisabled ) 
				&& !appearance.HasPropertyBeenSet( AppearancePropFlags.BackColorDisabled ) )
			{
				appearance.BackColorDisabled = SystemColors.Control;

				requestedProps &= ~AppearancePropFlags.BackColorDisabled;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.ForeColor ) 
				&& !appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) )
			{
				appearance.ForeColor = SystemColors.ControlText;

				requestedProps &= ~AppearancePropFlags.ForeColor;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.ForeColorDisabled ) 
				&& !appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColorDisabled ) )
			{
				appearance.ForeColorDisabled = SystemColors.ControlDark;

				requestedProps &= ~AppearancePropFlags.ForeColorDisabled;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.BorderColor ) 
				&& !appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor ) )
			{
				appearance.BorderColor = SystemColors.WindowText;

				requestedProps &= ~AppearancePropFlags.BorderColor;
			}
                        
			if ( 0 != ( requestedProps & AppearancePropFlags.BorderColor3DBase ) 
				&& !appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor3DBase ) )
			{
				appearance.BorderColor3DBase = SystemColors.Control;

				requestedProps &= ~AppearancePropFlags.BorderColor3DBase;
			}


			if ( 0 != ( requestedProps & AppearancePropFlags.TextHAlign ) 
				&& !appearance.HasPropertyBeenSet( AppearancePropFlags.TextHAlign ) )
			{
				appearance.TextHAlign = HAlign.Left;

				requestedProps &= ~AppearancePropFlags.TextHAlign;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.TextVAlign ) 
				&& !appearance.HasPropertyBeenSet( AppearancePropFlags.TextVAlign ) )
			{
				appearance.TextVAlign = VAlign.Middle;

				requestedProps &= ~AppearancePropFlags.TextVAlign;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.ImageHAlign ) 
				&& !appearance.HasPropertyBeenSet( AppearancePropFlags.ImageHAlign ) )
			{
				appearance.ImageHAlign = HAlign.Left;

				requestedProps &= ~AppearancePropFlags.ImageHAlign;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.ImageVAlign ) 
				&& !appearance.HasPropertyBeenSet( AppearancePropFlags.ImageVAlign ) )
			{
				appearance.ImageVAlign = VAlign.Middle;

				requestedProps &= ~AppearancePropFlags.ImageVAlign;
			}

			this.ResolveRemainingFontSettings( ref appearance, ref requestedProps );	
		}

		/// <summary>
		/// This method resolves remaining font settings.
		/// </summary>
		/// <param name="appData">
		/// In / Out parameter: The AppearanceData struct containing the resolved apperance properties is passed in. This method resolves the property which are not resolved asd isneeded and updates it before returning.
		/// </param>
		/// <param name="requestedProps">
		/// In / Out parameter: AppearancePropFlags specifies one or more flags to indicate the properties that need to be
		/// resolved. When the required properties are resolved, the flags are also update in the return value.
		/// </param>
		internal void ResolveRemainingFontSettings( ref AppearanceData appData,
			ref AppearancePropFlags requestedProps )
		{
			// Each font flag is resolved on its own against the control appearance, using a local
			// flag set. Only the matching bit of the caller's requestedProps is cleared.
			if ( ( 0 != ( requestedProps & AppearancePropFlags.FontData ) 
				&& !appData.HasPropertyBeenSet( AppearancePropFlags.FontData ) ) )
			{
				AppearancePropFlags flags = AppearancePropFlags.FontData;

				this.ResolveControlAppearance( ref appData, ref flags );

				requestedProps &= ~AppearancePropFlags.FontData;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.FontName ) 
				&& !appData.HasPropertyBeenSet( AppearancePropFlags.FontName ) )
			{
				AppearancePropFlags flags = AppearancePropFlags.FontName;

				this.ResolveControlAppearance( ref appData, ref flags );

				requestedProps &= ~AppearancePropFlags.FontName;
			}
			
			if ( 0 != ( requestedProps & AppearancePropFlags.FontBold ) 
				&& !appData.HasPropertyBeenSet( AppearancePropFlags.FontBold ) )
			{
				AppearancePropFlags flags = AppearancePropFlags.FontBold;

				this.ResolveControlAppearance( ref appData, ref flags );

				requestedProps &= ~AppearancePropFlags.FontBold;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.FontItalic ) 
				&& !appData.HasPropertyBeenSet( AppearancePropFlags.FontItalic ) )
			{
				AppearancePropFlags flags = AppearancePropFlags.FontItalic;

				this.ResolveControlAppearance( ref appData, ref flags );

				requestedProps &= ~AppearancePropFlags.FontItalic;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.FontSize ) 
				&& !appData.HasPropertyBeenSet( AppearancePropFlags.FontSize ) )
			{
				AppearancePropFlags flags = AppearancePropFlags.FontSize;

				this.ResolveControlAppearance( ref appData, ref flags );

				requestedProps &= ~AppearancePropFlags.FontSize;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.FontStrikeout ) 
				&& !appData.HasPropertyBeenSet( AppearancePropFlags.FontStrikeout ) )
			{
				AppearancePropFlags flags = AppearancePropFlags.FontStrikeout;

				this.ResolveControlAppearance( ref appData, ref flags );

				requestedProps &= ~AppearancePropFlags.FontStrikeout;
			}
		}
	
		/// <summary>
		/// This method resolves appearance of the control. The control has a property
		/// of type AppearanceData which is used to resolve the appearance of the elements.
		/// </summary>
		/// <param name="appData">
		/// In / Out parameter: The AppearanceData struct containing the resolved apperance properties is passed in. This method resolves the property which are not resolved asd isneeded and updates it before returning.
		/// </param>
		/// <param name="requestedProps">
		/// In / Out parameter: AppearancePropFlags specifies one or more flags to indicate the properties that need to be
		/// resolved. When the required properties are resolved, the flags are also update in the return value.
		/// </param>
		internal void ResolveControlAppearance( ref AppearanceData appData,
			ref AppearancePropFlags requestedProps )
		{
			if( this.HasAppearance )
				this.Appearance.MergeData( ref appData, ref requestedProps );

			if ( 0 != ( requestedProps & AppearancePropFlags.BackColor ) 
				&& !appData.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
			{
				if (this.ReadOnly)
					appData.BackColor = SystemColors.Control;
				else
					appData.BackColor = SystemColors.Window;

				requestedProps &= ~AppearancePropFlags.BackColor;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.BackColorDisabled ) 
				&& !appData.HasPropertyBeenSet( AppearancePropFlags.BackColorDisabled ) )
			{
				appData.BackColorDisabled = SystemColors.GrayText;

				requestedProps &= ~AppearancePropFlags.BackColorDisabled;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.BorderColor ) 
				&& !appData.HasPropertyBeenSet( AppearancePropFlags.BorderColor ) )
			{
				// An unset border colour follows ForeColor.
				appData.BorderColor = this.ForeColor;

				requestedProps &= ~AppearancePropFlags.BorderColor;
			}
            
			if ( 0 != ( requestedProps & AppearancePropFlags.ImageBackground ) 
				&& !appData.HasPropertyBeenSet( AppearancePropFlags.ImageBackground ) )
			{
				// The background image and cursor fall back to the control's own properties only
				// when the merged data left them null.
				if ( null == appData.ImageBackground )
					appData.ImageBackground = this.BackgroundImage;

				requestedProps &= ~AppearancePropFlags.ImageBackground;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.Cursor ) 
				&& !appData.HasPropertyBeenSet( AppearancePropFlags.Cursor ) )
			{
				if ( null == appData.Cursor )
					appData.Cursor = this.Cursor;

				requestedProps &= ~AppearancePropFlags.Cursor;
			}
		}

		#endregion Appearance

		#region ButtonAppearance

		/// <summary>
		/// Returns or sets the apperance object which defines state, image and other appearance data
		/// for the button element.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraDateTimeEditor_P_ButtonAppearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
		public AppearanceBase ButtonAppearance 
		{
			get	
			{ 
				if ( null == this.buttonAppearance )
				{
					this.buttonAppearance = new AppearanceHolder( );
					this.buttonAppearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.buttonAppearance.Appearance;
			}
			set
			{
				if ( null == this.buttonAppearance || !this.buttonAppearance.HasAppearance 
					|| ( value != this.buttonAppearance.Appearance ) )
				{
					if ( null == this.buttonAppearance )
					{
						this.buttonAppearance = new AppearanceHolder( );
						this.buttonAppearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.buttonAppearance.Appearance = value;
					this.mainElement.Invalidate( );
				}
			}
		}
		
		/// <summary>
		/// Specifies whether this object has the appearance set.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable(false)]
		public bool HasButtonAppearance
		{
			get{ return null != this.buttonAppearance; }
		}

		/// <summary>
		/// Called during design time to determine whether the ButtonAppearance property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeButtonAppearance()
		{                                           
			return this.HasButtonAppearance &&
				this.buttonAppearance.ShouldSerialize( );
		}
		
		/// <summary>
		/// Resets the value of ButtonAppearance to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetButtonAppearance()
		{
			if ( this.HasButtonAppearance )
			{
				this.buttonAppearance.Reset( );
				this.ControlUIElement.DirtyChildElements( );
			}
		}

		#endregion ButtonAppearance

		#region DropDownAppearance

		/// <summary>
		/// Returns or sets the apperance object which defines state, image and other appearance data
		/// for the drop down element.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraDateTimeEditor_P_DropDownAppearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
		public AppearanceBase DropDownAppearance 
		{
			get	
			{ 
				if ( null == this.dropdownAppearance )
				{
					this.dropdownAppearance = new AppearanceHolder( );
					this.dropdownAppearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.dropdownAppearance.Appearance;
			}
			set
			{
				if ( null == this.dropdownAppearance || !this.dropdownAppearance.HasAppearance 
					|| ( value != this.dropdownAppearance.Appearance ) )
				{
					if ( null == this.dropdownAppearance )
					{
						this.dropdownAppearance = new AppearanceHolder( );
						this.dropdownAppearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.dropdownAppearance.Appearance = value;
					this.mainElement.Invalidate( );
				}
			}
		}
		
		/// <summary>
		/// Specifies whether this object has the appearance set.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable(false)]
		public bool HasDropDownAppearance
		{
			get{ return null != this.DropDownAppearance; }
		}

		/// <summary>
		/// Called during design time to determine whether the DropDownAppearance property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeDropDownAppearance()
		{                                           
			return this.HasDropDownAppearance &&
				this.DropDownAppearance.ShouldSerialize( );
		}
		
		/// <summary>
		/// Resets the value of DropDownAppearance to its default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetDropDownAppearance()
		{
			if ( this.HasDropDownAppearance )
			{
				this.DropDownAppearance.Reset( );
				this.ControlUIElement.DirtyChildElements( );
			}
		}

		#endregion DropDownAppearance

		#region OnSubObjectPropChanged

		/// <summary>
		/// Called when a sub object which appearance is linked to a control gets modified. The main purpose of this method i to redraw the control.
		/// </summary>
		/// <param name="propChangeInfo">Specifies information about the property that changed and the object whose property chagned.</param>
		protected virtual void OnSubObjectPropChanged(PropChangeInfo propChangeInfo)
		{
			// Before the handle exists nothing is resized or repainted. Sizing happens later in
			// OnCreateControl.
			if (this.Created)
			{
				// A font or image change alters the needed height, so the control is resized
				// before the repaint.
				if ( null != propChangeInfo.FindPropId( AppearancePropIds.FontData ) 
					|| null != propChangeInfo.FindPropId( AppearancePropIds.Image ) )
					this.AutoSizeControl( );

				{
					this.mainElement.DirtyChildElements( true );

					// PropId is the direct property only, while FindPropId also searches nested
					// changes. A font change can therefore resize twice, which does no harm.
					if ( AppearancePropIds.FontData == (AppearancePropIds)propChangeInfo.PropId
						|| AppearancePropIds.Image == (AppearancePropIds)propChangeInfo.PropId )
						this.AutoSizeControl( );
				}

				// Notify prop change of the subobject if the propid in the prop change info
				// is an appearance property id.
				//
				if (propChangeInfo.Source == this.Appearance || propChangeInfo.Source == this.ButtonAppearance)
					if (propChangeInfo.PropId is AppearancePropIds)
						this.NotifyPropChange((Enum)propChangeInfo.PropId);
			}
		}

		#endregion OnSubObjectPropChanged

		#region OnPropChanged event subscription

		/// <summary>
		/// The property change event handler.
		/// </summary>
		protected PropertyChangedEventHandler PropertyChangedHandler
		{
			get
			{
				if ( null == this.propChangedEventHandler )
					this.propChangedEventHandler = new PropertyChangedEventHandler( this.OnPropChanged );

				return this.propChangedEventHandler;
			}
		}

		/// <summary>
		/// Called to notify a property change.
		/// </summary>
		/// <remarks>
		/// <p class="body">Sets the dirty flag on the element so that the element is resized/repositioned.</p>
		/// </remarks>
		protected virtual void OnPropChanged(object sender, PropertyChangedEventArgs args)
		{
			// Invalidate the child elements since the change in properties in one
			// of the elements in the main element can affect the other elements.
			//
			this.mainElement.DirtyChildElements( true );
		}

		#endregion OnPropChanged event subscription

		#region Main element event subscriptions

		protected EventHandler ValueChangedEventHandler
		{
			get
			{
				if ( null == this.valueChangedEventHandler )
					this.valueChangedEventHandler = new EventHandler( this.OnValueChanged );

				return this.valueChangedEventHandler;
			}
		}
		
		protected virtual void OnValueChanged( object sender, EventArgs args )
		{
			// Always call base.OnTextChanged
			//
			base.OnTextChanged( new EventArgs( ) );

			// Only a value the inner editor reports as valid is copied into the control. While the
			// user is typing a partial date, dateTime, controlValue and ValueChanged stay as they
			// were, apart from TextChanged, which is raised above.
			if ( this.DateTimeEditor.IsValid )
			{
				bool isOk = true;

				// A null or DBNull value from the editor clears the control's value without
				// touching dateTime.
				if (null == this.DateTimeEditor.Value || DBNull.Value == this.DateTimeEditor.Value)
				{
					this.controlValue = null;
				}
				else
				{
					// Determine whether all the positions of the year section
					// have been entered.
					YearSection ys = null;
					// Only the first YearSection is checked, because the loop breaks after it. If
					// the mask has no year section, isOk stays true and every valid value becomes
					// the last valid date.
					foreach ( SectionBase section in this.DateTimeEditor.Sections )
					{
						ys = section as YearSection;
						if (null != ys)
						{
							string yearText = ys.GetText();
							// A year typed with fewer characters than the mask allows is still
							// accepted as the current value, but it is not remembered as
							// lastValidDate. For example, "20" typed into a "yyyy" mask gives 2 <
							// 4, so the previous valid date is kept for OnLeave to restore.
							if ( (null != yearText) &&
								 (yearText.Length < this.NumberOfMaskPositionsInYearPortionOfMask ) )
							{
								isOk = false;
							}
							break;
						}
					}

					// The cast assumes the inner editor's non-null value is always a boxed
					// DateTime. Any other type would throw InvalidCastException here.
					this.dateTime = (System.DateTime)this.DateTimeEditor.Value;
					this.controlValue = this.dateTime;

					// An incomplete year does not stop the value from being stored, only from
					// becoming the fallback date.
					if (isOk)
					{
						// Store the last valid date
						this.lastValidDate = this.dateTime;
					}
				}				

				// Fire value changed in the control.
				//
				this.FireValueChanged( args );
			}
		}

		/// <summary>
		/// This counts the longest run of 'y' characters in the mask, from MaskInput or else from
		/// the editor's default mask for FormatProvider. For example, "mm/dd/yyyy" gives 4 and
		/// "dd.mm.yy" gives 2. The result is capped at 4 and is 0 when the mask has no 'y'.
		/// </summary>
		internal int NumberOfMaskPositionsInYearPortionOfMask
		{
			get
			{
				string calculatedMask;
				if ((null != this.MaskInput) && (this.MaskInput.Length > 0))
				{
					calculatedMask = this.MaskInput;
				}
				else
				{
					calculatedMask = this.DateTimeEditor.CalcDefaultDateMask(this.FormatProvider);
				}

				// now parse the calculatedMask for the number of 'y's in a row
				if (calculatedMask.IndexOf("yyyy") >= 0)
					return 4;
				if (calculatedMask.IndexOf("yyy") >= 0)
					return 3;
				if (calculatedMask.IndexOf("yy") >= 0)
					return 2;
				if (calculatedMask.IndexOf("y") >= 0)
					return 1;
				return 0;
			}

		}

		/// <summary>
		/// The delegate is read at the point of the check. A handler that unsubscribes during the
		/// call does not affect the handlers already in the list.
		/// </summary>
		protected internal virtual void FireValueChanged(EventArgs e)
		{
			if ( null != this.valueChangedEvent )
				this.valueChangedEvent( this, e );
		}

		/// <summary>
		/// Called when the dropdown control is about to be dropped down.
		/// </summary>
		/// <param name="sender">Event sender.</param>
		/// <param name="args">System.ComponentModel.CancelEventArgs object that contains event data.</param>
		protected virtual void OnBeforeDropDown( object sender, CancelEventArgs args )
		{
			this.FireBeforeDropDown( args );
		}

		protected virtual void OnAfterDropDown( object sender, EventArgs args )
		{
			this.FireAfterDropDown( args );
		}

		protected virtual void OnAfterCloseUp( object sender, EventArgs args )
		{
			this.FireAfterCloseUp( args );
		}

		protected virtual void OnBeforeEnterEditMode( object sender, CancelEventArgs args )
		{
			this.FireBeforeEnterEditMode( args );
		}

		protected virtual void OnBeforeExitEditMode( object sender, BeforeExitEditModeEventArgs args )
		{
			this.FireBeforeExitEditMode( args );
		}

		protected virtual void OnAfterEnterEditMode( object sender, EventArgs args )
		{
			this.FireAfterEnterEditMode( args );
		}

		protected virtual void OnAfterExitEditMode( object sender, EventArgs args )
		{
			this.FireAfterExitEditMode( args );
		}

		internal protected virtual void FireBeforeDropDown( CancelEventArgs e )
		{
			if ( null != this.beforeDropDownEvent )
				this.beforeDropDownEvent( this, e );
		}

		internal protected virtual void FireAfterDropDown( EventArgs e )
		{
			if ( null != this.afterDropDownEvent )
				this.afterDropDownEvent( this, e );
		}

		internal protected virtual void FireAfterCloseUp( EventArgs e )
		{
			if ( null != this.afterCloseUpEvent )
				this.afterCloseUpEvent( this, e );
		}

		internal protected virtual void FireBeforeEnterEditMode( CancelEventArgs e )
		{
			if ( null != this.beforeEnterEditModeEvent )
				this.beforeEnterEditModeEvent( this, e );
		}

		internal protected virtual void FireBeforeExitEditMode( BeforeExitEditModeEventArgs e )
		{
			if ( null != this.beforeExitEditModeEvent )
				this.beforeExitEditModeEvent( this, e );
		}

		internal protected virtual void FireAfterEnterEditMode( EventArgs e )
		{
			if ( null != this.afterEnterEditModeEvent )
				this.afterEnterEditModeEvent( this, e );
		}

		internal protected virtual void FireAfterExitEditMode( EventArgs e )
		{
			if ( null != this.afterExitEditModeEvent )
				this.afterExitEditModeEvent( this, e );
		}

		protected CancelEventHandler BeforeEnterEditModeEventHandler
		{
			get
			{
				if ( null == this.beforeEnterEditModeEventHandler )
					this.beforeEnterEditModeEventHandler = new CancelEventHandler( this.OnBeforeEnterEditMode );

				return this.beforeEnterEditModeEventHandler;
			}
		}

		protected BeforeExitEditModeEventHandler BeforeExitEditModeEventHandler
		{
			get
			{
				if ( null == this.beforeExitEditModeEventHandler )
					this.beforeExitEditModeEventHandler = new BeforeExitEditModeEventHandler( this.OnBeforeExitEditMode );

				return this.beforeExitEditModeEventHandler;
			}
		}

		protected EventHandler AfterEnterEditModeEventHandler
		{
			get
			{
				if ( null == this.afterEnterEditModeEventHandler )
					this.afterEnterEditModeEventHandler = new EventHandler( this.OnAfterEnterEditMode );

				return this.afterEnterEditModeEventHandler;
			}
		}

		protected EventHandler AfterExitEditModeEventHandler
		{
			get
			{
				if ( null == this.afterExitEditModeEventHandler )
					this.afterExitEditModeEventHandler = new EventHandler( this.OnAfterExitEditMode );

				return this.afterExitEditModeEventHandler;
			}
		}

		protected CancelEventHandler BeforeDropDownEventHandler
		{
			get
			{
				if ( null == this.beforeDropDownEventHandler )
					this.beforeDropDownEventHandler = new CancelEventHandler( this.OnBeforeDropDown );

				return this.beforeDropDownEventHandler;
			}
		}

		protected EventHandler AfterDropDownEventHandler
		{
			get
			{
				if ( null == this.afterDropDownEventHandler )
					this.afterDropDownEventHandler = new EventHandler( this.OnAfterDropDown );

				return this.afterDropDownEventHandler;
			}
		}

		protected EventHandler AfterCloseUpEventHandler
		{
			get
			{
				if ( null == this.afterCloseUpEventHandler )
					this.afterCloseUpEventHandler = new EventHandler( this.OnAfterCloseUp );

				return this.afterCloseUpEventHandler;
			}
		}

		// Handlers for subscribing to KeyDown, KeyUp, and KeyPress events of the
		// editor.
		//
		protected KeyEventHandler EditorKeyDownEventHandler
		{
			get
			{
				if ( null == this.editorKeyDownEventHandler )
					this.editorKeyDownEventHandler = new KeyEventHandler( this.OnEditorKeyDown );

				return this.editorKeyDownEventHandler;
			}
		}

		protected KeyPressEventHandler EditorKeyPressEventHandler
		{
			get
			{
				if ( null == this.editorKeyPressEventHandler )
					this.editorKeyPressEventHandler = new KeyPressEventHandler( this.OnEditorKeyPress );

				return this.editorKeyPressEventHandler;
			}
		}

		protected KeyEventHandler EditorKeyUpEventHandler
		{
			get
			{
				if ( null == this.editorKeyUpEventHandler )
					this.editorKeyUpEventHandler = new KeyEventHandler( this.OnEditorKeyUp );

				return this.editorKeyUpEventHandler;
			}
		}

		/// <summary>
		/// Called when a key is pressed down.
		/// </summary>
		/// <param name="sender">Event sender.</param>
		/// <param name="args">Key event arguments.</param>
		protected virtual void OnEditorKeyDown( object sender, KeyEventArgs args )
		{
			// Tab and tab+shift close up the dropdown and move the focus.
			//
			if ( args.KeyData == ( Keys.Tab | Keys.Shift ) || args.KeyData == Keys.Tab )
			{
				// The calendar is closed before focus moves, so it does not stay open on a control
				// that has lost focus.
				if ( this.DateTimeEditor.IsDroppedDown )
					this.CloseUp( );

				// Movement is forward unless Shift is held.
				bool forwards = true;
				// The direction comes from the live modifier state, not from KeyData. Both give
				// the same result for Shift+Tab.
				if ( Keys.Shift == ( Control.ModifierKeys & Keys.Shift ) )
					forwards = false;
				
				this.SetFocusToNextControl( forwards );

				// Handled stops the editor from processing the Tab itself after focus has moved.
				args.Handled = true;
			}
			
			base.OnKeyDown( args );
		}

		/// <summary>
		/// Called when a key is let up.
		/// </summary>
		/// <param name="sender">Event sender.</param>
		/// <param name="args">Key event args.</param>
		protected virtual void OnEditorKeyUp( object sender, KeyEventArgs args )
		{
			base.OnKeyUp( args );
		}

		/// <summary>
		/// Called when a key is pressed.
		/// </summary>
		/// <param name="sender">Event sender.</param>
		/// <param name="args">Key event args.</param>
		protected virtual void OnEditorKeyPress( object sender, KeyPressEventArgs args )
		{
			base.OnKeyPress( args );
		}

		#endregion Main element event subscriptions

		#region MISC

		#region Designer specific misc properties

		/// <summary>
		/// About box.
		/// </summary>
		[ DesignOnly( true )]
		[ EditorBrowsable( EditorBrowsableState.Never )]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[ ParenthesizePropertyName( true )]
		[LocalizedDescription("LD_UltraDateTimeEditor_P_About")]
		[LocalizedCategory("LC_Design")]
		[Editor( typeof( AboutDialogEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
		public object About 
		{
			get
			{
				return null;
			}
		}

		#endregion Designer specific misc properties

		#region IUltraLicensedComponent Implementation

		/// <summary>
		/// Returns the object that contains the licensing info.
		/// </summary>
		UltraLicense IUltraLicensedComponent.License
		{ 
			get
			{
				return this.license;
			}
		}

		#endregion IUltraLicensedComponent Implementation

		#region overshadowed properties

		/// <summary>
		/// This property overshadows the BackColor property of the base control.
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public override Color BackColor
		{
			get
			{
				return base.BackColor;
			}

			set
			{
				base.BackColor = value;
				// Setting these base control properties also writes into Appearance, which takes
				// priority when painting. Clearing the appearance later does not restore the base
				// value.
				this.Appearance.BackColor = value;
			}
		}

		/// <summary>
		/// This property overshadows the BackgroundImage property of the base control.
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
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

		/// <summary>
		/// This property overshadows the Font property of the base control.
		/// </summary>
		// Font property sets the appearance to the new font.
		//
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public override Font Font
		{
			get 
			{ 
				return base.Font;
			}
			set 
			{ 
				// Every font attribute is copied into Appearance.FontData. From then on the
				// appearance holds an explicit font and is serialized with it.
				base.Font = value; 

				if ( null != this.Font )
				{
					this.Appearance.FontData.Name = this.Font.Name;
					this.Appearance.FontData.SizeInPoints = this.Font.SizeInPoints;
					this.Appearance.FontData.Bold = this.Font.Bold ? DefaultableBoolean.True : DefaultableBoolean.False;
					this.Appearance.FontData.Italic = this.Font.Italic ? DefaultableBoolean.True : DefaultableBoolean.False;
					this.Appearance.FontData.Strikeout = this.Font.Strikeout ? DefaultableBoolean.True : DefaultableBoolean.False;
					this.Appearance.FontData.Underline = this.Font.Underline ? DefaultableBoolean.True : DefaultableBoolean.False;
				}
			}
		}

		/// <summary>
		/// This property overshadows the ForeColor property of the base control.
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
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
		
		/// <summary>
		/// This property overshadows the Cursor property of the base control.
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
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

		#endregion overshadowed properties

		#region Masked Edit code

		#region Methods

		/// <summary>
		/// Returns the editor object.
		/// </summary>
		/// <returns>
		/// Returns the main editor that's wrapped by this control.
		/// </returns>
		protected internal override EditorWithMask GetEditor( )
		{
			return this.DateTimeEditor;
		}

		/// <summary>
		/// Gets the mask display mode of this control.
		/// </summary>
		/// <returns>Returns the mask mode telling the edit control how to display the masked edit text.</returns>
		protected internal override MaskMode GetMaskDisplayMode( )
		{
			return this.MaskDisplayMode;
		}

		/// <summary>
		/// Returns whether the nullable property is true or not.
		/// </summary>
		/// <returns>Whether the control is nullable.</returns>
		protected internal override bool GetNullable( )
		{
			return this.Nullable;
		}

		/// <summary>
		/// Returns the null text.
		/// </summary>
		/// <returns>The text to display on null.</returns>
		protected internal override string GetNullText( )
		{
			return this.NullText;
		}

		/// <summary>
		/// Returns the control's value in a boxed object.
		/// </summary>
		/// <returns>The control's value.</returns>
		protected internal override object GetValue( )
		{
			return this.Value;
		}

		/// <summary>
		/// Sets the control's value from a boxed object.
		/// </summary>
		/// <param name="newVal">The new value to set.</param>
		protected internal override void SetValue( object newVal )
		{
			this.Value = newVal;
		}

		/// <summary>
		/// Gets the UIElement.
		/// </summary>
		/// <returns>Returns the embeddable ui element object.</returns>
		protected internal override UIElement GetUIElement( )
		{
			return this.UIElement;
		}

		#endregion Methods

		#region Properties

		/// <summary>
		/// This is the single place where dateTime is range-checked on assignment. Callers assign
		/// controlValue only after this returns, so a throw leaves both fields unchanged.
		/// </summary>
		internal void InternalSetDateTime(System.DateTime newVal)
		{
			if (newVal < MinDate || newVal > MaxDate)
			{
				throw new ArgumentException( SR.GetString("LER_UltraDateTimeEditor_DateTimeOutOfRange_Exception"));
			}

			this.dateTime = newVal;
		}

		/// <summary>
		/// Today is used when it lies within MinDate..MaxDate, otherwise MinDate. This keeps the
		/// initial value and the reset value inside the range, for example today with MaxDate set
		/// to a past year.
		/// </summary>
		internal DateTime DefaultDateTime
		{
			get 
			{ 
				// Return Today if it is a valid date, otherwise the minimum date.
				//
				if ( DateTime.Today >= this.minDate && DateTime.Today <= this.maxDate )
					return DateTime.Today;
				else
					return this.minDate;
			}
		}

		/// <summary>
		/// These report whether each editor exists without creating it, unlike the DateTimeEditor
		/// and DateTimeEditorCopy getters.
		/// </summary>
		protected override bool HasInternalEditor
		{
			get
			{
				return null != this.embeddableEditor;
			}
		}

		protected override EmbeddableEditorButtonBase ExternalEditor
		{
			get
			{
				// Reading this creates the copy if needed, which also creates the main editor.
				return this.DateTimeEditorCopy;
			}
		}

		protected override bool HasExternalEditor
		{
			get
			{
				return null != this.embeddableEditorCopy;
			}
		}

		#endregion Properties

		#endregion Masked Edit code

		#endregion MISC

		#endregion Methods & Properties

	}
}
