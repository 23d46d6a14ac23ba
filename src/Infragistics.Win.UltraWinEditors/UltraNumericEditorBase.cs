using System;
using System.Globalization;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Text;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.Security.Permissions;
using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinMaskedEdit;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinEditors.Design;
using Microsoft.VisualBasic;
using System.Windows.Forms.Design;


namespace Infragistics.Win.UltraWinEditors
{
	#region UltraNumericEditorBase

	/// <summary>
	/// Base class for numeric editors - specifically UltraNumericEditor, UltraCurrencyEditor and UltraPercentEditor.
	/// </summary>
	[ToolboxItem(false)]
	public class UltraNumericEditorBase : UltraWinEditorMaskedControlBase, IProvidesEmbeddableEditor
	{
		private const UIElementBorderStyle defaultBorderStyle = Infragistics.Win.UIElementBorderStyle.Default;

		private const EmbeddableElementDisplayStyle defaultDisplayStyle = EmbeddableElementDisplayStyle.Default;

		private const ButtonAlignment defaultSpinButtonAlignment = Infragistics.Win.ButtonAlignment.Left;

		private const ButtonDisplayStyle defaultSpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Default;

		private const UltraWinMaskedEdit.MaskMode defaultDataMode = UltraWinMaskedEdit.MaskMode.Raw;

		private const UltraWinMaskedEdit.MaskMode defaultDisplayMode = UltraWinMaskedEdit.MaskMode.IncludeBoth;

		// In numeric editors the clip mode includes literals by default.
		//
		private const UltraWinMaskedEdit.MaskMode defaultClipMode = UltraWinMaskedEdit.MaskMode.IncludeLiterals;

		private const UIElementButtonStyle defaultButtonStyle = UIElementButtonStyle.Default;

		private const bool defaultAlwaysInEditMode = false;

		private const char defaultPromptChar = '_';

		internal const int defaultTextPadding = 4;

		#region ValueChanged Event

		private EventHandler valueChanged;

		/// <summary>
		/// The ValueChanged event is fired when the numerical editor value is changed.
		/// </summary>
		[ LocalizedDescription("LD_UltraNumericEditorBase_E_ValueChanged") ]
		public event EventHandler ValueChanged
		{
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add 
			{
				this.valueChanged += value;
			}

			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove
			{
				this.valueChanged -= value;
			}
		}
		#endregion // ValueChanged Event

		#region BeforeEnterEditMode Event

		private System.ComponentModel.CancelEventHandler beforeEnterEditMode;

		/// <summary>
		/// The event that is called before the numeric editor is entered edit mode.
		/// </summary>
		[ LocalizedDescription("LD_UltraNumericEditorBase_E_BeforeEnterEditMode") ]
		public event System.ComponentModel.CancelEventHandler BeforeEnterEditMode
		{
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add 
			{
				this.beforeEnterEditMode += value;
			}

			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove
			{
				this.beforeEnterEditMode -= value;
			}
		}
		#endregion BeforeEnterEditMode Event

		#region BeforeExitEditMode Event

		private Infragistics.Win.BeforeExitEditModeEventHandler beforeExitEditMode;

		/// <summary>
		/// The event that is called when the numeric editor is exiting edit mode.
		/// </summary>
		[ LocalizedDescription("LD_UltraNumericEditorBase_E_BeforeExitEditMode") ]
		public event Infragistics.Win.BeforeExitEditModeEventHandler BeforeExitEditMode
		{
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add 
			{
				this.beforeExitEditMode += value;
			}

			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove
			{
				this.beforeExitEditMode -= value;
			}
		}
		#endregion BeforeExitEditMode Event

		#region AfterEnterEditMode Event

		private EventHandler afterEnterEditMode;

		/// <summary>
		/// The event that is called after numeric editor has entered edit mode.
		/// </summary>
		[ LocalizedDescription("LD_UltraNumericEditorBase_E_AfterEnterEditMode")]
		public event EventHandler AfterEnterEditMode
		{
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add 
			{
				this.afterEnterEditMode += value;
			}

			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove
			{
				this.afterEnterEditMode -= value;
			}
		}
		#endregion AfterEnterEditMode Event

		#region AfterExitEditMode Event

		private EventHandler afterExitEditMode;

		/// <summary>
		/// The event that is called after the numeric editor has exited edit mode.
		/// </summary>
		[ LocalizedDescription("LD_UltraNumericEditorBase_E_AfterExitEditMode") ]
		public event EventHandler AfterExitEditMode
		{
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add 
			{
				this.afterExitEditMode += value;
			}

			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove
			{
				this.afterExitEditMode -= value;
			}
		}
		#endregion AfterExitEditMode Event
		
		#region ValidationError event

		/// <summary>
		/// Represents the method that will handle the ValidationError event.
		/// </summary>
		/// <param name="sender">The object that sent the ValidationError event.</param>
		/// <param name="e">A <see cref="ValidationErrorEventArgs"/> that contains the ValidationError event data.</param>
		public delegate void ValidationErrorEventHandler( object sender, ValidationErrorEventArgs e );

		private ValidationErrorEventHandler validationError;

		/// <summary>
		/// The ValidationError event occurs when the editor is trying to exit edit mode and the current value is invalid.
		/// </summary>
		[ LocalizedDescription("LD_UltraNumericEditorBase_E_ValidationError") ]
		public event ValidationErrorEventHandler ValidationError
		{
			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			add 
			{
				this.validationError += value;
			}

			[MethodImplAttribute(MethodImplOptions.Synchronized)]
			remove
			{
				this.validationError -= value;
			}
		}

		#endregion // ValidationError event

		#region Fields

		/// <summary>
		/// The control's main element.
		/// </summary>
		protected Infragistics.Win.UIElement mainElement = null;

		/// <summary>
		/// The owner passed to the Editor and EditorCopy instances.
		/// </summary>
		protected NumericEditorOwnerBase embeddableOwner = null;

		private UIElementBorderStyle borderStyle = defaultBorderStyle;
		private Infragistics.Win.PropertyChangedEventHandler propChangedEventHandler = null;
		private EmbeddableElementDisplayStyle displayStyle = defaultDisplayStyle;
		private ButtonAlignment spinButtonAlignment = defaultSpinButtonAlignment;
		private ButtonDisplayStyle spinButtonDisplayStyle = defaultSpinButtonDisplayStyle;
		private UltraWinMaskedEdit.MaskMode dataMode = defaultDataMode;
		private UltraWinMaskedEdit.MaskMode displayMode = defaultDisplayMode;
		private UltraWinMaskedEdit.MaskMode clipMode = defaultClipMode;
		private string inputMask = null;
		private IFormatProvider formatProvider = null;
		private string formatString = null;
		private AppearanceHolder controlAppearance = null;
		private AppearanceHolder buttonAppearance = null;
		private UIElementButtonStyle buttonStyle = defaultButtonStyle;

		/// <summary>
		/// The current value of the editor.
		/// </summary>
		protected object editorValue = 0;

		/// <summary>
		/// The last valid value of the editor.
		/// </summary>
		protected object lastValidValue = 0;

		private ImageList imageList = null;
		private bool alwaysInEditMode = defaultAlwaysInEditMode;
		private System.Windows.Forms.Timer takeFocusTimer = null;
		private Color transparentColor = Color.Transparent;
		private char promptChar = defaultPromptChar;
		internal bool isProcessingEditorValueChanged = false;
		private bool firstDraw = true;

		/// <summary>
		/// The embeddable editor used by the control.
		/// </summary>
		protected EmbeddableEditorBase embeddableEditor = null;

		/// <summary>
		/// The cloned embeddable editor used by the control.
		/// </summary>
		protected EmbeddableEditorBase embeddableEditorCopy = null;

		private EventHandler valueChangedEventHandler = null;
		private System.ComponentModel.CancelEventHandler beforeEnterEditModeEventHandler = null;
		private Infragistics.Win.BeforeExitEditModeEventHandler beforeExitEditModeEventHandler = null;
		private EventHandler afterEnterEditModeEventHandler = null;
		private EventHandler afterExitEditModeEventHandler = null;

		/// <summary>
		/// Shared by all instances; see OnLeave for how it is set and cleared.
		/// </summary>
		private static bool isValidating = false;

		#endregion // Fields

		/// <summary>
		/// Constructor for numeric editor due to be publicly consumable and thus allow for
		/// designer serialization
		/// </summary>
		[ToolboxItem(false)]
		public UltraNumericEditorBase() : base()
		{
			this.SetStyle( ControlStyles.Selectable, true );

			this.mainElement  = new UltraNumericEditorUIElement( this );

			// The owner has to exist before Editor is first read below, because EditorCopy clones
			// the editor with Owner.
			this.CreateEmbeddableEditorOwner( );

			// Subscribing through the cached handler properties gives the same delegate instances
			// every time, so they can later be removed with -=.
			this.Editor.ValueChanged += this.ValueChangedEventHandler;
			this.Editor.BeforeEnterEditMode += this.BeforeEnterEditModeEventHandler;
			this.Editor.BeforeExitEditMode += this.BeforeExitEditModeEventHandler;
			this.Editor.AfterEnterEditMode += this.AfterEnterEditModeEventHandler;
			this.Editor.AfterExitEditMode += this.AfterExitEditModeEventHandler;
		}

		/// <summary>
		/// Readonly reference to the control ui specific element object..
		/// </summary>
		protected override ControlUIElementBase ControlUIElement
		{ 
			get { return (UltraNumericEditorUIElement)this.mainElement; }
		}

		#region EditorCopy

		/// <summary>
		/// Returns the cloned Editor instance to be used by the control. Only records actions done on the Editor.
		/// </summary>
		protected internal virtual Infragistics.Win.EditorWithMask EditorCopy
		{
			get
			{
				// Returns null during disposal so that a late call does not clone a new editor
				// from a control that is being torn down.
				if ( this.Disposing )
					return null;

				if ( null == this.embeddableEditorCopy )
				{
					// Pass in false so it doesn't hookup events.
					//
					this.embeddableEditorCopy = this.Editor.Clone( this.Owner );
					this.OnEditorCreated( this.embeddableEditorCopy, false );
				}

				return this.embeddableEditorCopy as Infragistics.Win.EditorWithMask;
			}
		}
		#endregion // EditorCopy

		#region Owner

		/// <summary>
		/// Returns the NumericEditorOwnerBase instance associated with the control.
		/// </summary>
		protected internal virtual NumericEditorOwnerBase Owner
		{
			get
			{
				if ( null == this.embeddableOwner )
					this.embeddableOwner = new NumericEditorOwnerBase( this );

				return this.embeddableOwner;
			}
		}

		/// <summary>
		/// Returns the owner instance used by the editors.
		/// </summary>
		internal protected override EmbeddableEditorOwnerBase GetOwner( )
		{
			return this.Owner;
		}

		#endregion // Owner

		#region UIElement

		/// <summary>
		/// Gets strongly typed reference to the control's main UI element
		/// </summary>
		internal UltraNumericEditorUIElement ControlElement
		{
			get { return this.mainElement as UltraNumericEditorUIElement; }
		}
		#endregion UIElement

		#region InternalValue

		/// <summary>
		/// Property to set or retieve the Input editor value
		/// </summary>
		protected internal virtual object InternalValue
		{
			get { return this.editorValue; }
			set { this.editorValue = value; }
		}
		#endregion InternalValue

		#region InternalMinValue

		/// <summary>
		/// Property to set or retieve the Input editor min value. Derived classes should override
		/// this property and specify the min value of the editor to which you could assign a number
		/// in the Leave event if the <see cref="UltraControlBase.Value"/> of the editor exceeds
		/// this value.
		/// </summary>
		protected internal virtual object InternalMinValue
		{
			get { return null; }
		}
		#endregion // InternalMinValue

		#region InternalMaxValue

		/// <summary>
		/// Property to set or retieve the Input editor max value. Derived classes should override
		/// this property and specify the max value of the editor to which you could assign a number
		/// in the Leave event if the <see cref="UltraControlBase.Value"/> of the editor exceeds
		/// this value.
		/// </summary>
		protected internal virtual object InternalMaxValue
		{
			get { return null; }
		}
		#endregion InternalMaxValue

		#region EditorWithMask

		internal EditorWithMask EditorWithMask
		{
			get
			{
				return this.Editor as EditorWithMask;
			}
		}
		#endregion // EditorWithMask

		#region UIElement

		/// <summary>
		/// Readonly reference to the control's main element.
		/// </summary>
		[BrowsableAttribute(false)]
		public UltraNumericEditorUIElement UIElement
		{
			get
			{
				return this.mainElement as UltraNumericEditorUIElement;
			}
		}
		#endregion // UIElement

		#region DisplayStyle

		/// <summary>
		/// Indicates is the display style of the control.
		/// </summary>
		[LocalizedDescription("LD_UltraNumericEditorBase_P_DisplayStyle")]
		[LocalizedCategory("LC_Appearance")]
		public EmbeddableElementDisplayStyle DisplayStyle
		{
			get
			{
				return this.displayStyle;
			}
			set
			{
				if ( value != this.displayStyle )
				{
					this.displayStyle = value;
					this.NotifyPropChange( PropertyID.DisplayStyle );
				}
			}
		}
		#endregion // DisplayStyle

		#region SpinButtonDisplayStyle

		/// <summary>
		/// Determines if spin buttons on the control are shown.
		/// </summary>
		[LocalizedDescription("LD_UltraNumericEditorBase_P_SpinButtonDisplayStyle")]
		[LocalizedCategory("LC_Appearance")]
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

					this.ResetEditorSpinButtonDisplayStyle( );
					this.mainElement.DirtyChildElements( true );

					this.NotifyPropChange( PropertyID.SpinButtonDisplayStyle );
				}
			}
		}
		#endregion // SpinButtonDisplayStyle

		#region ButtonStyle

		/// <summary>
		/// Indicates what kind button style to use when drawing buttons on the control.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraNumericEditorBase_P_ButtonStyle")]
		public UIElementButtonStyle ButtonStyle
		{
			get
			{
				return this.buttonStyle;
			}
			set
			{
				if ( buttonStyle != value )
				{
					buttonStyle = value;

					this.mainElement.DirtyChildElements( true );

					this.NotifyPropChange( PropertyID.ButtonStyle );
				}
			}
		}
		#endregion // ButtonStyle

		#region SpinButtonAlignment

		/// <summary>
		/// Determines the alignment of the spin button.
		/// </summary>
		[LocalizedDescription("LD_UltraNumericEditorBase_P_SpinButtonAlignment")]
		[LocalizedCategory("LC_Appearance")]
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

					this.ResetEditorSpinButtonDisplayStyle( );
					this.mainElement.DirtyChildElements( true );

					this.NotifyPropChange( PropertyID.ButtonAlignment );
				}
			}
		}
		#endregion // SpinButtonAlignment

		#region MaskInput
		/// <summary>
		/// Gets/sets the input mask
		/// </summary>
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LD_UltraNumericEditorBase_P_MaskInput")]
		public virtual string MaskInput
		{
			get
			{
				return this.inputMask;
			}
			set
			{
				if (this.inputMask != value)
				{
					this.inputMask = value;
					
					this.mainElement.DirtyChildElements();
					this.NotifyPropChange(PropertyID.MaskInput); 
				}
			}
		}
		#endregion MaskInput

		#region MaskDataMode
		/// <summary>
		/// Obsolete. Maintained for backward compatibility. Use <see cref="MaskDisplayMode"/> and <see cref="MaskClipMode"/> instead.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Obsolete("This property is no longer supported and will be removed in a future version of control.")]
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable( false )]
		public UltraWinMaskedEdit.MaskMode MaskDataMode
		{
			get
			{
				return this.dataMode;
			}
			set
			{
				if (this.dataMode != value)
				{
					this.dataMode = value;
					this.mainElement.DirtyChildElements();
					this.NotifyPropChange(PropertyID.DataMode); 
				}
			}
		}
		#endregion MaskDataMode

		#region MaskDisplayMode
		/// <summary>
		/// Gets/sets the data mode
		/// </summary>
		[LocalizedDescription("LD_UltraNumericEditorBase_P_MaskDisplayMode")]
		[LocalizedCategory("LC_Behavior")]
		public UltraWinMaskedEdit.MaskMode MaskDisplayMode
		{
			get
			{
				return this.displayMode;
			}
			set
			{
				if (this.displayMode != value)
				{
					this.displayMode = value;
					this.mainElement.DirtyChildElements();
					this.NotifyPropChange(PropertyID.DisplayMode); 
				}
			}
		}
		#endregion MaskDisplayMode

		#region MaskClipMode

		/// <summary>
		/// Gets/sets the clip mode.
		/// </summary>
		[LocalizedDescription("LD_UltraNumericEditorBase_P_MaskClipMode")]
		[LocalizedCategory("LC_Behavior")]
		public UltraWinMaskedEdit.MaskMode MaskClipMode
		{
			get
			{
				return this.clipMode;
			}
			set
			{
				if (this.clipMode != value)
				{
					this.clipMode = value;

					this.mainElement.DirtyChildElements();
					this.NotifyPropChange(PropertyID.ClipMode); 
				}
			}
		}
		#endregion MaskClipMode

		#region FormatProvider

		/// <summary>
		/// Pass in a custom CultureInfo instance to override the formatting information.
		/// </summary>
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LD_UltraNumericEditorBase_P_FormatProvider")]
		[TypeConverter( typeof( FormatProviderTypeConverter ) )]
		[Editor( typeof( FormatProviderEditor ), typeof( UITypeEditor ) )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
		public IFormatProvider FormatProvider
		{
			get
			{
				return this.formatProvider;
			}
			set
			{
				if( this.formatProvider != value )
				{
					this.formatProvider = value;

					this.mainElement.DirtyChildElements();
					this.NotifyPropChange(PropertyID.FormatProvider); 
				}
			}
		}
		#endregion FormatProvider

		#region FormatString
		/// <summary>
		/// This is property that sets or gets the string that indicates the format
		/// to apply when calculating the 'Text'.
		/// Currently if the FormatString has an 'X' in it, then the Text
		/// will be converted to hex. To use this property to set a format string,
		/// the DataValue must be a numeric data type like: byte, int16, int32, or
		/// int64 and the input mask must not contain 'X'.
		/// </summary>
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LD_UltraNumericEditorBase_P_FormatString")]
		public string FormatString
		{
			get
			{
				return this.formatString;
			}
			set
			{
				if (this.formatString != value)
				{
					this.formatString = value;

					this.mainElement.DirtyChildElements();
					this.NotifyPropChange(PropertyID.FormatString); 
				}
			}
		}
		#endregion FormatString

		#region ImageList
		/// <summary>
		/// Gets or sets the ImageList that is used with Appearance objects
		/// </summary>
		[LocalizedCategory("LC_Data")]
		[LocalizedDescription("LD_UltraNumericEditorBase_P_ImageList")]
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

					// Refresh the editor when new images are assigned.
					//
					this.mainElement.DirtyChildElements(true);

					this.NotifyPropChange(PropertyID.Text);
				}
			}
		}
		#endregion ImageList

		#region AlwaysInEditMode
		/// <summary>
		/// Indicates if the control is always in edit mode.
		/// </summary>
		[LocalizedDescription("LD_UltraNumericEditorBase_P_AlwaysInEditMode")]
		[LocalizedCategory("LC_Behavior")]
		public bool AlwaysInEditMode 
		{
			get {return this.alwaysInEditMode;}
			set{ 
				if (this.alwaysInEditMode != value)
				{
					this.alwaysInEditMode = value;
					this.NotifyPropChange(PropertyID.AlwaysInEditMode); 

					// Turning AlwaysInEditMode off does not leave edit mode here; OnLeave will no
					// longer keep it on the next focus loss.
					if ( value )
						this.EnterEditMode( );
				}
			}
		}
		#endregion AlwaysInEditMode

		#region DefaultSize
		/// <summary>
		/// Returns the default size
		/// </summary>
		[Browsable(false)]
		protected override Size DefaultSize
		{
			get
			{
				return new Size (TextEditorControlBase.defaultTextBasedControlWidth, TextEditorControlBase.defaultTextBasedControlHeight);
			}
		}
		#endregion DefaultSize

		#region ImageTransparentColor
        
        /// <summary>
        /// Sets or Gets the transparent color used for Appearance Images.
        /// Setting this property is the same as setting the Appearance.ImageTransparentColor.
        /// </summary>
        [LocalizedCategory("LC_Appearance")]
        [LocalizedDescription("LD_UltraNumericEditorBase_P_ImageTransparentColor")]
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

					this.mainElement.DirtyChildElements(true);
					this.NotifyPropChange(PropertyID.ImageTransparentColor); 
                }
            }
        }
		#endregion // ImageTransparentColor

		#region PromptChar
		/// <summary>
		/// Gets/sets the prompt character
		/// </summary>
		[LocalizedDescription("LD_UltraNumericEditorBase_P_PromptChar")]
		[LocalizedCategory("Appearance")]
		public char PromptChar 
		{
			get {
				return this.promptChar;
			}
			set {
				if (value != this.promptChar)
				{
					// A zero char is stored as a space, so ShouldSerializePromptChar then reports
					// a space rather than the default prompt.
					if ((int)value == 0)
						value = ' ';

					if ("\b\t\u0013".IndexOf(value) >= 0)
						throw new Exception(SR.GetString("LE_V2_Exception_39"));
					
					this.promptChar = value;

					this.UIElement.DirtyChildElements();

					this.NotifyPropChange(UltraWinMaskedEdit.PropertyIds.PromptChar); 
				}
			}
		}
		#endregion PromptChar

		#region IsInEditMode

		/// <summary>
		/// Indicates if the control is in edit mode.
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool IsInEditMode
		{
			get
			{
				// At design time don't allow the editor to enter edit mode.
				//
				if ( this.IsDesignMode )
					return false;

				return this.Editor.IsInEditMode;
			}
		}
		#endregion // IsInEditMode

		#region Editor
		
		/// <summary>
		/// Returns the embeddable editor instance used by the control.
		/// </summary>
		/// <remarks>
		/// <p class="body">Embeddable editors are basically contrained, loosely coupled editors designed 
		/// so they are pluggable into other controls such as the cell of a grid. Although 
		/// the UltraNumericEditorXXX controls allow you to edit numeric values, they have 
		/// a lot more to them such as the WinContainer ability and so on. This is what makes them expensive 
		/// and feature-rich and this is also why we distinguish between the controls and embeddable editors. </p>
		/// </remarks>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public virtual EmbeddableEditorBase Editor
		{
			get
			{
				// The editor is created lazily and never during Dispose; the constructor creates
				// it by subscribing to its events.
				if ( null == this.embeddableEditor && ! this.Disposing )
				{
					this.embeddableEditor = new EditorWithMask( );

					this.OnEditorCreated( this.embeddableEditor, true );
				}

				return this.embeddableEditor as EditorWithMask;
			}
		}

		// Use EditorCopy to provide Editor property on the IProvidesEmbeddableEditor interface.
		//
		Infragistics.Win.EmbeddableEditorBase IProvidesEmbeddableEditor.Editor
		{
			get
			{
				// iface is this, so the check never fails and the interface always returns
				// EditorCopy, keeping outside hosts away from the control's own editor.
				IProvidesEmbeddableEditor iface = this;
				return null != iface ? this.EditorCopy : null;
			}
		}
		#endregion Editor

		#region OnCreateControl

		/// <summary>
		/// Overridden from Control. Overridded to do auto-size.
		/// </summary>
		protected override void OnCreateControl()
		{
			// Hooked here rather than in the constructor, so property changes made before the
			// handle exists do not trigger element redraws.
			this.PropertyChanged += this.PropertyChangedHandler;

			// Auto size the control for its current font.
			//
			this.AutoSizeControl( );

			// Hook into Activated and Deactivate of the containing form so we can dirty
			// the element whenever the form gets (de)activated.
			//
			Form form = TextEditorControlBase.GetParentForm( this );
			if ( null != form )
			{
				form.Activated += new EventHandler( this.OnFormActivate );
				form.Deactivate += new EventHandler( this.OnFormDeactivate );
			}

			base.OnCreateControl( );
		}
		#endregion OnCreateControl

		#region Dispose

		/// <summary>
		/// Overridden. Disposes of the resources used by the Control.
		/// </summary>
		/// <param name="disposing">If true, it is called from the IDisposable.Dispose method. If false, then
		/// this is called from the finalizer.</param>
		protected override void Dispose( bool disposing )
		{
			// Everything below runs only for an explicit Dispose; under finalization the managed
			// form and editor objects must not be touched.
			if ( !disposing )
				return;

			// Removing a new delegate works because delegates compare by target and method; if the
			// parent form changed since OnCreateControl, the old form keeps its handlers.
			Form form = TextEditorControlBase.GetParentForm( this );
			if ( null != form )
			{
				form.Activated -= new EventHandler( this.OnFormActivate );
				form.Deactivate -= new EventHandler( this.OnFormDeactivate );
			}

			if ( null != this.embeddableEditor && ! this.embeddableEditor.Disposed )
				this.embeddableEditor.Dispose( );

			if ( ! this.mainElement.Disposed )
				this.mainElement.Dispose( );

			// Unhooks the same cached instance that OnCreateControl attached through
			// PropertyChangedHandler.
			this.PropertyChanged -= this.PropertyChangedHandler;
			this.propChangedEventHandler = null;

			base.Dispose( disposing );
		}
		#endregion Dispose

		#region OnPaint

		/// <summary>
		/// Overridden. Used to call EnterEditMode if the AlwaysInEditMode property is used.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnPaint( System.Windows.Forms.PaintEventArgs e )
		{
			base.OnPaint( e );
			
			// If this is the first time we're being painted, and AlwaysInEditMode is true, then
			// EnterEditMode.
			//
			if ( this.firstDraw )
			{
				this.firstDraw = false;

				if ( this.AlwaysInEditMode && ! this.Editor.IsInEditMode )
					this.EnterEditMode( );
			}
		}
		#endregion // OnPaint

		#region IsInputKey

		/// <summary>
		/// Determines whether the specified key is a regular input key or a special key that requires preprocessing.
		/// </summary>
		/// <param name="keyData">
		/// One of the <see cref="System.Windows.Forms.Keys"/> values.
		/// </param>
		/// <returns>
		/// <br><b>true</b> if the specified key is a regular input key; otherwise, <b>false</b>.</br>
		/// </returns>
		protected override bool IsInputKey( Keys keyData )
		{
			return this.Editor.IsInputKey( keyData );
		}
		#endregion IsInputKey

        #region IsInputChar

		/// <summary>
		/// Determines whether the specified character is an input character. This method is 
		/// overrridden and customized to check for the control key.
		/// </summary>
		/// <param name="charCode">ASCII key code.</param>
		/// <returns></returns>
		protected override bool IsInputChar( char charCode )
		{
			// Don't allow control characters.
			//
			if ( ( Control.ModifierKeys & Keys.Control ) == Keys.Control )
				return false;

			return true;
		}

        #endregion // IsInputChar
		
		#region OnEnter
		/// <summary>
		/// Overridden. Handles the enter event 
		/// </summary>
		/// <param name="e">EventArgs object indicating what control triggered focus out event</param>
		protected override void OnEnter(EventArgs e)
		{
			// While a retake is pending, the enter that the retake itself causes must not re-enter
			// edit mode or overwrite lastValidValue.
			if ( isValidating )
			{
				base.OnEnter( e );
				return;
			}

			EditorWithMaskEmbeddableUIElement editorElement = 
				this.mainElement.GetDescendant( typeof( EditorWithMaskEmbeddableUIElement ) ) as EditorWithMaskEmbeddableUIElement;

			// Enter the edit mode automatically if we still don't have editor element
			// ofcourse after verifying the child elements.
			//
			if ( null != editorElement )
			{
				this.Editor.EnterEditMode( editorElement );
			}
			else
			{
				// When the element tree is dirty the editor element may not exist yet, so the
				// children are verified once and the lookup is retried before edit mode is
				// skipped.
				this.mainElement.VerifyChildElements( true );
				editorElement = this.mainElement.GetDescendant( typeof( EditorWithMaskEmbeddableUIElement ) ) as EditorWithMaskEmbeddableUIElement;
				if ( null != editorElement )
					this.Editor.EnterEditMode( editorElement );
			}

			// Cache the value when we got into edit to have for comparing for value changed
			// on edit mode exit.
			// 
			if ( this.Editor.IsInEditMode && this.Editor.IsValid )
				this.lastValidValue = this.editorValue;

			base.OnEnter(e);
		}
		#endregion OnEnter
  
		#region OnLeave

		/// <summary>
		/// Overridden. Processes lost focus.
		/// </summary>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected override void OnLeave(EventArgs e)
		{
			// While a retake is pending, the leave is passed straight to the base so validation is
			// not run twice and a second timer is not started.
			if ( isValidating )
			{
				base.OnLeave( e );
				return;
			}

			bool retainFocus = false;

			if ( this.Editor.IsInEditMode )
			{
				if ( ! this.Editor.IsValid )
				{
					// The event receives the value from before editing plus the invalid text, so a
					// handler can restore the old value or inspect what was typed.
					ValidationErrorEventArgs eventArgs = new ValidationErrorEventArgs( this.lastValidValue, this.Editor.CurrentEditText );
					this.FireValidationError( eventArgs );

					if ( eventArgs.Beep )
						Microsoft.VisualBasic.Interaction.Beep( );

					if ( eventArgs.RetainFocus )
						retainFocus = true;
				}

				// Edit mode is kept when AlwaysInEditMode is set or the focus is being retained;
				// otherwise the pending text is committed and edit mode is left.
				if ( ! this.alwaysInEditMode && ! retainFocus )
					this.Editor.ExitEditMode( true, true );
			}

			if ( ! retainFocus )
				this.mainElement.DirtyChildElements( true );

			// Runs even when the value is invalid, so after a failed leave lastValidValue holds
			// editorValue, which OnValueChanged only updates for valid edits.
			this.lastValidValue = this.editorValue;

			base.OnLeave( e );

			// Take the focus back once the focus change has completed.
			//
			if ( retainFocus )
			{
				// The focus is taken back on a timer tick rather than here because calling Focus
				// from inside OnLeave would run while Windows Forms is still moving the focus; the
				// 50 ms delay lets that change finish first.
				this.takeFocusTimer = Utilities.CreateTimer( );
				this.takeFocusTimer.Tick += new EventHandler( this.OnTakeFocusTimerTick );
				this.takeFocusTimer.Interval = 50;
				this.takeFocusTimer.Enabled = true;
				// The flag is static, so while this timer is pending every numeric editor in the
				// process skips its OnEnter and OnLeave logic; OnValidating or the timer tick must
				// clear it, or no editor will enter edit mode again.
				isValidating = true;
			}
		}

		#endregion // OnLeave

		#region OnValidating

		/// <summary>
		/// Overridden. Cancels the validation while the control is taking the focus back.
		/// </summary>
		/// <param name="e">A CancelEventArgs that contains the event data.</param>
		protected override void OnValidating(System.ComponentModel.CancelEventArgs e)
		{
			// If we are hijacking the re-focus, then cancel the validating event.
			//
			if ( null != this.takeFocusTimer && this.takeFocusTimer.Enabled )
			{
				// This inner null check always passes because the outer condition already required
				// a timer; clearing isValidating here lets the later OnEnter run normally when the
				// focus comes back.
				if ( null != this.takeFocusTimer )
				{
					if ( isValidating )
						isValidating = false;
					// Stopping the timer means OnTakeFocusTimerTick may never run, so the
					// isValidating reset above is what keeps the static flag from staying set.
					this.takeFocusTimer.Stop( );
				}

				e.Cancel = true;
				return;
			}

			base.OnValidating( e );
		}

		#endregion // OnValidating

		#region OnTakeFocusTimerTick

		/// <summary>
		/// Called to focuses back on us.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void OnTakeFocusTimerTick( object sender, EventArgs e )
		{
			// Returns early when OnValidating has already handled the retake; the handler is
			// detached and the field cleared before focusing so a second tick cannot focus again.
			if ( null == this.takeFocusTimer )
				return;

			this.takeFocusTimer.Tick -= new EventHandler( this.OnTakeFocusTimerTick );
			this.takeFocusTimer = null;

			try
			{
				try
				{
					// Check for the active form first.
					//
					Form parentForm = TextEditorControlBase.GetParentForm( this );
					// Focus is only taken back when this control's form is still the active form,
					// so leaving to another window does not pull the focus back.
					if ( null != parentForm && parentForm == Form.ActiveForm )
						this.Focus( );
				}
				catch
				{
					// If we can't focus on the control, then do nothing.
					//
				}
			}
			finally
			{
				// The flag is cleared in finally so that an exception from Focus, which is
				// swallowed above, cannot leave every editor stuck in the skip path.
				isValidating = false;
			}
		}

		#endregion // OnTakeFocusTimerTick

		#region OnKeyDown
		
		/// <summary>
		/// Called when a key is pressed down.
		/// </summary>
		/// <param name="e">A KeyEventArgs that contains the event data.</param>
		protected override void OnKeyDown( KeyEventArgs e )
		{
			base.OnKeyDown( e );

			// Keys that base handlers marked handled are not raised through the owner.
			if ( e.Handled )
				return;

			// If the key is an input key, fire the KeyDown event through the owner.
			// 
			if ( this.IsInputKey( e.KeyData ) )
				this.Owner.RaiseKeyDown( e );
		}
		#endregion // OnKeyDown

		#region OnKeyUp

		/// <summary>
		/// Called when key is released.
		/// </summary>
		/// <remarks>
		/// <p class="body">Fires the KeyUp event.</p>
		/// </remarks>
		/// <param name="e">KeyEventArgs that contains the event data.</param>
		protected override void OnKeyUp( KeyEventArgs e )
		{
			base.OnKeyUp( e );

			// If the key is an input key, fire the KeyUp event through the owner.
			// 
			if ( this.IsInputKey( e.KeyData ) )
				this.Owner.RaiseKeyUp( e );
		}
		#endregion // OnKeyUp
		
		#region OnKeyPress

		/// <summary>
		/// Called when key is pressed.
		/// </summary>
		/// <remarks>
		/// <p class="body">Fires the KeyPress event.</p>
		/// </remarks>
		/// <param name="e">KeyPressEventArgs that contains the event data.</param>
		protected override void OnKeyPress( KeyPressEventArgs e )
		{
			base.OnKeyPress( e );

			if ( e.Handled )
				return;

			this.Owner.RaiseKeyPress( e );
		}
		#endregion // OnKeyPress

		#region BorderStyle

		/// <summary>
		/// Gets/sets the border style to use when drawing the control ui.
		/// </summary>
		[LocalizedDescription("LD_UltraNumericEditorBase_P_BorderStyle")]
		[LocalizedCategory("LC_Appearance")]
		public UIElementBorderStyle BorderStyle
		{
			get
			{
				return this.borderStyle;
			}

			set
			{
				if ( value != this.borderStyle )
				{
					this.borderStyle = value;
					
					this.mainElement.DirtyChildElements( );

					this.NotifyPropChange( PropertyID.BorderStyle );
				}
			}
		}
		#endregion // BorderStyle

		#region IsDesignMode

		internal bool IsDesignMode
		{
			get
			{
				return this.DesignMode;
			}
		}

		#endregion // IsDesignMode

		#region BorderStyleResolved

		internal UIElementBorderStyle BorderStyleResolved
		{
			get
			{
				// Default resolves to Inset; ShouldSerializeBorderStyle still compares against
				// Default, so the resolved value is never saved.
				if ( this.borderStyle == UIElementBorderStyle.Default )
					return UIElementBorderStyle.Inset;

				return borderStyle;
			}
			
		}
		#endregion // BorderStyleResolved

		#region ButtonStyleResolved

		internal UIElementButtonStyle ButtonStyleResolved
		{
			get
			{
				// Default resolves to Borderless for drawing; the stored value stays Default.
				if ( this.buttonStyle == UIElementButtonStyle.Default )
					return UIElementButtonStyle.Borderless;

				return buttonStyle;
			}
			
		}
		#endregion // ButtonStyleResolved

		#region EnterEditMode
		
		/// <summary>
		/// Puts the numeric editor into edit mode.
		/// </summary>
		/// <returns>Returns true if edit mode was entered, false otherwise</returns>
		internal bool EnterEditMode()
		{
			// Don't allow the editor to enter edit mode at the design time.
			//
			if ( this.IsDesignMode )
				return false;

			if ( null == this.UIElement )
				return false;

			EditorWithMaskEmbeddableUIElement editorElement =
				this.UIElement.GetDescendant( typeof( EditorWithMaskEmbeddableUIElement ) ) 
				as EditorWithMaskEmbeddableUIElement;

			if ( null == editorElement )
				return false;

			return this.Editor.EnterEditMode( editorElement );
		}
		#endregion EnterEditMode

		#region ResetBorderStyle
		/// <summary>
		/// Resets BorderStyle property to default.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetBorderStyle()
		{
			this.borderStyle = defaultBorderStyle;
			this.mainElement.DirtyChildElements();
		}
		#endregion ResetBorderStyle

		#region ResetDisplayStyle
		/// <summary>
		/// Resets DiplayStyle property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetDisplayStyle()
		{
			this.displayStyle = defaultDisplayStyle;
			this.mainElement.DirtyChildElements();
		}
		#endregion ResetDisplayStyle

		#region ResetSpinButtonDisplayStyle
		/// <summary>
		/// Resets the SpinButtonDisplayStyle to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetSpinButtonDisplayStyle()
		{
			this.spinButtonDisplayStyle = defaultSpinButtonDisplayStyle;

			this.ResetEditorSpinButtonDisplayStyle( );

			this.mainElement.DirtyChildElements();
		}
		#endregion ResetSpinButtonDisplayStyle

		#region ResetButtonStyle
		/// <summary>
		/// Resests the ButtonStyle property to default.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetButtonStyle()
		{
			this.buttonStyle = defaultButtonStyle;

			this.mainElement.DirtyChildElements();
		}
		#endregion ResetButtonStyle

		#region ResetSpinButtonAlignment
		/// <summary>
		/// Resets SpinButtonAlignment property to default.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetSpinButtonAlignment()
		{
			this.spinButtonAlignment = defaultSpinButtonAlignment;
			this.ResetEditorSpinButtonDisplayStyle( );
			this.mainElement.DirtyChildElements();
		}
		#endregion ResetSpinButtonAlignment

		#region ResetMaskInput
		/// <summary>
		/// Resets MaskInput property to an empty string
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetMaskInput()
		{
			this.inputMask = null;
			this.mainElement.DirtyChildElements();
		}
		#endregion ResetMaskInput

		#region ResetMaskDataMode
		/// <summary>
		/// Resets MaskDataMode property to Default
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetMaskDataMode()
		{
			this.dataMode = defaultDataMode;
			this.mainElement.DirtyChildElements();
		}
		#endregion ResetMaskDataMode

		#region ResetMaskDisplayMode

		/// <summary>
		/// Resets the MaskDisplayMode to default.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetMaskDisplayMode( )
		{
			this.displayMode = UltraNumericEditorBase.defaultDisplayMode;
			this.mainElement.DirtyChildElements( );
		}
		#endregion // ResetMaskDisplayMode

		#region ResetMaskClipMode

		/// <summary>
		/// Resets MaskClipMode property to default.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetMaskClipMode()
		{
			this.clipMode = defaultClipMode;

			this.mainElement.DirtyChildElements();
		}
		#endregion ResetMaskClipMode

		#region ResetFormatProvider
		/// <summary>
		/// Resets the FormatProvider property
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetFormatProvider()
		{
			this.formatProvider = null;
			
			this.mainElement.DirtyChildElements();
		}
		#endregion ResetFormatProvider

		#region ResetFormatString
		/// <summary>
		/// Resets the FormatString property
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetFormatString()
		{
			this.formatString = null;
			this.mainElement.DirtyChildElements();
		}
		#endregion ResetFormatString

		#region ResetImageList
		/// <summary>
		/// Resets the ImageList property
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetImageList()
		{
			this.imageList = null;
			this.mainElement.DirtyChildElements();
		}
		#endregion ResetImageList

		#region ResetAlwaysInEditMode
		/// <summary>
		/// Resests the AlwaysInEditMode property to the default value.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetAlwaysInEditMode( )
		{
			this.alwaysInEditMode = defaultAlwaysInEditMode;
			this.mainElement.DirtyChildElements( );
		}
		#endregion ResetAlwaysInEditMode

		#region ResetImageTransparentColor
       
        /// <summary>
        /// Resets the ImageTransparentColor to its default value.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public void ResetImageTransparentColor( )
        {
            this.transparentColor = Color.Transparent;
            
            this.mainElement.DirtyChildElements( );
        }

        #endregion ResetImageTransparentColor

		#region ResetPromptChar
		/// <summary>
		/// Resets the prompt char to the default ('_')
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetPromptChar()
		{
			this.promptChar = UltraNumericEditorBase.defaultPromptChar;

			this.UIElement.DirtyChildElements();
		}
		#endregion ResetPromptChar

		#region ShouldSerializeBorderStyle
		/// <summary>
		/// Indicates if the property needs to be serialized.
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializeBorderStyle( )
		{
			return defaultBorderStyle != this.borderStyle;
		}
		#endregion ShouldSerializeBorderStyle

		#region ShouldSerializeDisplayStyle
		/// <summary>
		/// Indicates if the property needs to be serialized.
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializeDisplayStyle( )
		{
			return defaultDisplayStyle != this.displayStyle;
		}
		#endregion ShouldSerializeDisplayStyle

		#region ShouldSerializeSpinButtonDisplayStyle
		/// <summary>
		/// Indicates if the property needs to be serialized.
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializeSpinButtonDisplayStyle( )
		{
			return defaultSpinButtonDisplayStyle != this.spinButtonDisplayStyle;
		}
		#endregion ShouldSerializeSpinButtonDisplayStyle

		#region ShouldSerializeButtonStyle
		/// <summary>
		/// Indicates if the property needs to be serialized.
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializeButtonStyle()
		{
			return defaultButtonStyle != this.buttonStyle;
		}
		#endregion ShouldSerializeButtonStyle

		#region ShouldSerializeSpinButtonAlignment
		/// <summary>
		/// Indicates if the property needs to be serialized.
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializeSpinButtonAlignment()
		{
			return defaultSpinButtonAlignment != this.spinButtonAlignment;
		}
		#endregion ShouldSerializeSpinButtonAlignment
  
		#region ShouldSerializeMaskInput
		/// <summary>
		/// Indicates if the property needs to be serialized.
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializeMaskInput()
		{
			return null != this.inputMask;
		}
		#endregion ShouldSerializeMaskInput

		#region ShouldSerializeMaskDataMode
		/// <summary>
		/// Indicates if the property needs to be serialized.
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializeMaskDataMode()
		{
			return defaultDataMode != this.dataMode;
		}
		#endregion ShouldSerializeMaskDataMode

		#region ShouldSerializeMaskDisplayMode
		/// <summary>
		/// Indicates if the property needs to be serialized.
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializeMaskDisplayMode()
		{
			return defaultDisplayMode != this.displayMode;
		}
		#endregion ShouldSerializeMaskDisplayMode

		#region ShouldSerializeMaskClipMode
		/// <summary>
		/// Indicates if the property needs to be serialized.
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializeMaskClipMode()
		{
			return defaultClipMode != this.clipMode;
		}
		#endregion ShouldSerializeMaskClipMode

		#region ShouldSerializeFormatProvider
		/// <summary>
		/// Indicates if the property needs to be serialized.
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializeFormatProvider()
		{
			return null != this.formatProvider;
		}
		#endregion ShouldSerializeFormatProvider

		
		#region ShouldSerializeFormatString
		/// <summary>
		/// Indicates if the property needs to be serialized.
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializeFormatString()
		{
			return null != this.formatString;
		}
		#endregion ShouldSerializeFormatString
  
		#region ShouldSerializeImageList
		/// <summary>
		/// Indicates if the property needs to be serialized.
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializeImageList()
		{
			return null != this.imageList;
		}
		#endregion ShouldSerializeImageList

		#region ShouldSerializeAlwaysInEditMode
		/// <summary>
		/// Indicates if the property needs to be serialized.
		/// </summary>
		/// <returns></returns>
		protected bool ShouldSerializeAlwaysInEditMode( )
		{
			if ( defaultAlwaysInEditMode != this.alwaysInEditMode )
				return true;
			else 			
				return false;
		}
		#endregion ShouldSerializeAlwaysInEditMode

		#region ShouldSerializeImageTransparentColor
        
        /// <summary>
        /// Indicates if the property needs to be serialized.
        /// </summary>
        /// <returns></returns>
        protected bool ShouldSerializeImageTransparentColor()
        {
            return Color.Transparent != this.transparentColor;
        }
		#endregion ShouldSerializeImageTransparentColor

		#region ShouldSerializePromptChar
		/// <summary>
		/// Indicates if the PromptChar property should be serialized.
		/// </summary>
		/// <returns>True is the property has been changed from the default.</returns>
		protected bool ShouldSerializePromptChar()
		{
			return UltraNumericEditorBase.defaultPromptChar != this.PromptChar;
		}
		#endregion ShouldSerializePromptChar
  
		#region AutoSizeControl

		/// <summary>
		/// Internally used behavior to resize the control for it's current settings
		/// </summary>
		protected internal override void AutoSizeControl( )
		{
			if ( !this.AutoSize )
				return;

			Font fontToUse = this.Font;

			Font controlFont = null;

			// The Appearance font wins over the control font because the editor draws with the
			// resolved appearance.
			if ( this.Appearance.HasFontData )
			{
				controlFont = this.Appearance.CreateFont( fontToUse );

				if ( null != controlFont )
					fontToUse = controlFont;
			}

			int imgHeight = 0;

			Image controlImage = this.Appearance.GetImage( this.ImageList );
			// The 2 extra pixels leave space around the image; for example a 16 px image gives 18,
			// which wins over a 17 px text height.
			if ( controlImage != null )
				imgHeight = controlImage.Height + 2;

			// Calculate the height based on the font.
			// 
			Graphics gr = DrawUtility.GetCachedGraphics( this );
			// "Wj" measures both an ascender and a descender, so the height fits the full line;
			// for example a 13 px line gives 13 + 4 = 17 before the image and border checks.
			int height = gr.MeasureString( "Wj", fontToUse ).ToSize().Height;

			// Add default margin (for cursor).
			//
			height += 4;

			// Use the height from the image if it is greater than the height calculated above.
			//
			height = Math.Max( height, imgHeight );

			// Add the border widths.
			//
			UIElementBorderWidths borderWidths = DrawUtility.CalculateBorderWidths(
				this.BorderStyleResolved,
				Border3DSide.All,
				this.mainElement );

			// For example a 17 px content height with 2 px top and bottom borders sets the control
			// to 21 px; only the height is changed, the width is kept.
			height += borderWidths.Bottom + borderWidths.Top;

			this.SetBounds( this.Left, this.Top, this.Width, height, BoundsSpecified.Height );

			// Dispose of font if it replaced our font.
			//
			if ( null != controlFont )
				controlFont.Dispose( );

			// The cached Graphics must be released on every path, so any new early return after
			// GetCachedGraphics has to release it too.
			DrawUtility.ReleaseCachedGraphics( gr );
		}

		#endregion // AutoSizeControl
  
		#region ResetEditorSpinButtonDisplayStyle

		internal void ResetEditorSpinButtonDisplayStyle( )
		{
			// If the associated editor is in edit mode, show spin button since editor
			// can just enter edit mode if the user spins.
			//
			bool editorInEditMode = base.DesignMode 
				|| this.ContainsFocus || this.Editor.IsInEditMode;
			
			// && binds tighter than ||, so this reads Default, or OnMouseEnter while the mouse is
			// away and no edit is under way; Default therefore always hides the spin buttons.
			if ( this.spinButtonDisplayStyle == ButtonDisplayStyle.Default 
				|| this.spinButtonDisplayStyle == ButtonDisplayStyle.OnMouseEnter 
				&& ! this.ControlElement.IsMouseOverElement && ! editorInEditMode
				)
			{
				// EditorCopy is kept in step with the editor so that hosts using the interface
				// editor show the same spin buttons as the control.
				this.EditorWithMask.SpinButtonDisplayStyle = Infragistics.Win.SpinButtonDisplayStyle.None;

				this.EditorCopy.SpinButtonDisplayStyle = this.EditorWithMask.SpinButtonDisplayStyle;

				return;
			}

			// The Always and the OnMouseEnter-active cases share one path; an alignment other than
			// Left or Right leaves both editors' spin button settings unchanged.
			if ( this.spinButtonDisplayStyle == ButtonDisplayStyle.Always
				|| this.spinButtonDisplayStyle == ButtonDisplayStyle.OnMouseEnter && ( this.ControlElement.IsMouseOverElement || editorInEditMode ) )
			{
				if ( this.spinButtonAlignment == ButtonAlignment.Right )
				{
					this.EditorWithMask.SpinButtonDisplayStyle = Infragistics.Win.SpinButtonDisplayStyle.OnRight;
					this.EditorCopy.SpinButtonDisplayStyle = this.EditorWithMask.SpinButtonDisplayStyle;

					return;
				}

				if ( this.spinButtonAlignment == ButtonAlignment.Left )
				{
					this.EditorWithMask.SpinButtonDisplayStyle = Infragistics.Win.SpinButtonDisplayStyle.OnLeft;
					this.EditorCopy.SpinButtonDisplayStyle = this.EditorWithMask.SpinButtonDisplayStyle;
					
					return;
				}
			}
		}
		#endregion // ResetEditorSpinButtonDisplayStyle
  
		#region ConvertStringToNumericValue

		/// <summary>
		/// Converts the string value passed in to the numeric value (no floating point or decimals) to which the editor is bound to. 
		/// Can be overridden in the derived classes to return an appropriately converted value.
		/// </summary>
		/// <param name="stringVal">A string value that needs to be converted to a numerical value..</param>
		/// <param name="objectValue">An out parameter to be set to the newly converted value.</param>
		/// <returns>Returns true if the string value got successfully converted, false otherwise.</returns>
		protected internal virtual bool ConvertStringToNumericValue( string stringVal, out object objectValue )
		{
			objectValue = null;
			return false;
		}

		#endregion // ConvertStringToNumericValue

		#region IsValueWithinMinMaxRange

		/// <summary>
		/// Checks whether the val that was passed in is within the DataMin and DataMax of the editor. Default
		/// implementation checks if the val is within InternalMinValue and InternalMaxValue range.
		/// </summary>
		/// <param name="val">The value that needs to be checked for min/max range.</param>
		/// <returns>Returns true if the value that was passed in is within the InternalMinValue and InternalMaxValue properties, 
		/// false otherwise.</returns>
		/// <seealso cref="InternalMaxValue"/><seealso cref="InternalMinValue"/>
		protected internal virtual bool IsValueWithinMinMaxRange( object val )
		{
			IComparable minVal = this.InternalMinValue as IComparable;
			IComparable maxVal = this.InternalMaxValue as IComparable;
			IComparable valAsComparable = val as IComparable;

			// When neither bound is set every value is in range; with only one bound set,
			// CompareTo receives null for the other, and a null val makes valAsComparable null.
			if ( null == minVal && null == maxVal )
				return true;

			if ( valAsComparable.CompareTo( minVal ) >= 0 && valAsComparable.CompareTo( maxVal ) <= 0 )
				return true;

			return false;
		}

		#endregion // IsValueWithinMinMaxRange

		#region CreateEmbeddableEditorOwner

		/// <summary>
		/// Derived classes override this and create the appropriate derived class of NumericEditorOwnerBase class
		/// to pass to the Editor and EditorCopy instances.
		/// </summary>
		protected internal virtual void CreateEmbeddableEditorOwner( )
		{
		}
		#endregion // CreateEmbeddableEditorOwner

		#region GetImageFromAppearanceData

		internal System.Drawing.Image GetImageFromAppearanceData( Infragistics.Win.AppearanceData appData )
		{
			if ( ! appData.HasPropertyBeenSet( AppearancePropFlags.Image) )
				return null;

			if ( appData.Image is Image )
				return appData.Image as Image;

			// An int Image is an index into ImageList; an index out of range, or no ImageList,
			// gives no image rather than an exception.
			if ( appData.Image is int &&
				null != this.imageList )
			{
				int index = (int)appData.Image;

				if ( index >= 0 && index < this.imageList.Images.Count )
					return this.imageList.Images[index];
			}

			return null;
		}
		#endregion // GetImageFromAppearanceData

        #region OnFormActivate

		/// <summary>
		/// Called to dirty the element whenever the form gets (de)activated. This will ensure the control
		/// gets drawn properly when the form's activating or deactivating with regards
		/// to the control resources as well.
		/// </summary>
		/// <param name="sender">Form</param>
		/// <param name="e">EventArgs.Empty</param>
		protected internal void OnFormActivate( object sender, EventArgs e )
		{
			if ( null != this.mainElement)
				this.mainElement.DirtyChildElements( true );
		}


		/// <summary>
		/// Called to dirty the element whenever the form gets (de)activated. This will ensure the control
		/// gets drawn properly when the form's activating or deactivating with regards
		/// to the control resources as well.
		/// </summary>
		/// <param name="sender">Form</param>
		/// <param name="e">EventArgs.Empty</param>
		protected internal void OnFormDeactivate( object sender, EventArgs e )
		{
			if ( null != this.mainElement)
				this.mainElement.DirtyChildElements( true );
		}

		#endregion // OnFormActivate

		#region Appearance Properties / Methods

		#region Control Appearance Properties / Methods

		#region Appearance

		/// <summary>
		/// Appearance object used to customize the control's appearance.
		/// </summary>
		/// <remarks>
		/// <p class="body">The appearance class provides all of the formatting properties called Appearances. The
		/// Appearance class allows users to centralize all of the display attributes to make it easier to maintain
		/// the display styling of the control.</p>
		/// </remarks>
		[LocalizedDescription("LD_UltraNumericEditorBase_P_Appearance")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[LocalizedCategory("LC_Appearance")]
		public AppearanceBase Appearance
		{
			get
			{
				if ( null == this.controlAppearance )
				{
					this.controlAppearance = new AppearanceHolder();
					this.controlAppearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.controlAppearance.Appearance;
			}

			set
			{
				// The setter also runs when the holder has no appearance yet, so assigning the
				// default instance still creates and stores it.
				if ( null == this.controlAppearance || !this.controlAppearance.HasAppearance || value != this.controlAppearance.Appearance )
				{
					if ( null == this.controlAppearance )
					{
						this.controlAppearance = new AppearanceHolder();
						this.controlAppearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.controlAppearance.Appearance = value;
					this.mainElement.Invalidate( );
				}
			}
		}

		/// <summary>
		/// Indicates if the control has a non-default Appearance.
		/// </summary>
		/// <remarks>
		/// <p class="body">This property is helpful for determining if the Appearance property needs to be 
		/// set or is already set for a particular instance of the control.</p>
		/// </remarks>
		[Browsable(false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool HasAppearance
		{
			get
			{
				return null != this.controlAppearance;
			}
		}

		#endregion // Appearance

		#region ShouldSerializeAppearance

		/// <summary>
		/// This method is called by the PropertyGrid to determine if the Appearance property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeAppearance()
		{
			return this.HasAppearance && this.controlAppearance.ShouldSerialize();
		}

		#endregion // ShouldSerializeAppearance

		#region ResetAppearance

		/// <summary>
		/// This method is called by the PropertyGrid to reset the Appearance property.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetAppearance()
		{
			if ( this.HasAppearance )
			{
				// The flag also covers an image, because either one affects the auto-sized height;
				// it is read before Reset clears the data.
				bool hadFontData = this.Appearance.ShouldSerializeFontData() || null != this.Appearance.Image;

				this.controlAppearance.Reset();

				if ( hadFontData )
					this.AutoSizeControl();

				this.ControlUIElement.DirtyChildElements();
			}
		}

		#endregion // ResetAppearance

		#region SubObjectPropChangeHandler

		/// <summary>
		/// Cached EventHandler instance to avoid garbage collection.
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


		private SubObjectPropChangeEventHandler subObjectPropChangeHandler = null;

		#endregion // SubObjectPropChangeHandler

		#region ResolveButtonAppearance

		/// <summary>
		/// Method used by all elements to apply default appearance properties in the absence
		/// of user specified appearance properties.
		/// </summary>
		public void ResolveButtonAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			// First merge the control's appearance and apply defaults for any props not set.
			//
			if ( this.HasButtonAppearance )
				this.ButtonAppearance.MergeData( ref appearance, ref requestedProps );

			// Each default is applied only when requested and not already set, then the flag is
			// cleared so later resolvers do not overwrite it.
			if ( 0 != ( requestedProps & AppearancePropFlags.BackColor ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
			{
				appearance.BackColor = System.Drawing.SystemColors.ControlLight;

				// turn off that requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.BackColor );
			}
			if ( 0 != ( requestedProps & AppearancePropFlags.BackColorDisabled ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.BackColorDisabled ) )
			{
				appearance.BackColorDisabled = System.Drawing.SystemColors.Control;

				// turn off that requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.BackColorDisabled );
			}
			if ( 0 != ( requestedProps & AppearancePropFlags.ForeColor ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) )
			{
				appearance.ForeColor = System.Drawing.SystemColors.ControlText;

				// turn off that requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.ForeColor );
			}
			if ( 0 != ( requestedProps & AppearancePropFlags.ForeColorDisabled ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColorDisabled ) )
			{
				appearance.ForeColorDisabled = System.Drawing.SystemColors.ControlDark;

				// turn off that requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.ForeColorDisabled );
			}
			if ( 0 != ( requestedProps & AppearancePropFlags.BorderColor ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor ) )
			{
				appearance.BorderColor = System.Drawing.SystemColors.ControlDark;

				// turn off that requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.BorderColor );
			}
			if ( 0 != ( requestedProps & AppearancePropFlags.BorderColor3DBase ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor3DBase ) )
			{
				appearance.BorderColor3DBase = System.Drawing.SystemColors.Control;

				// turn off that requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.BorderColor3DBase );
			}
			if ( 0 != ( requestedProps & AppearancePropFlags.TextHAlign ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.TextHAlign ) )
			{
				appearance.TextHAlign = Infragistics.Win.HAlign.Center;

				// turn off that requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.TextHAlign );
			}
			if ( 0 != ( requestedProps & AppearancePropFlags.TextVAlign ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.TextVAlign ) )
			{
				appearance.TextVAlign = Infragistics.Win.VAlign.Middle;

				// turn off that requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.TextVAlign );
			}
			if ( 0 != ( requestedProps & AppearancePropFlags.ImageHAlign ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.ImageHAlign ) )
			{
				appearance.ImageHAlign = Infragistics.Win.HAlign.Center;

				// turn off that requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.ImageHAlign );
			}
			if ( 0 != ( requestedProps & AppearancePropFlags.ImageVAlign ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.ImageVAlign ) )
			{
				appearance.ImageVAlign = Infragistics.Win.VAlign.Middle;

				// turn off that requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.ImageVAlign );
			}

			this.ResolveRemainingFontSettings( ref appearance, ref requestedProps );
		}

		/// <summary>
		/// Method used by all elements to apply default appearance properties in the absence
		/// of user specified appearance properties.
		/// </summary>
		public void ResolveAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			// return a default border color if buttons flat (assume it gets normally set by theme)
			if ( DisplayStyle == Infragistics.Win.EmbeddableElementDisplayStyle.OfficeXP || DisplayStyle == Infragistics.Win.EmbeddableElementDisplayStyle.Office2003 )
			{
				if ( DisplayStyle == Infragistics.Win.EmbeddableElementDisplayStyle.Office2003 )
					appearance.BorderColor = Infragistics.Win.Office2003Colors.ToolBorder;
				else
					appearance.BorderColor = Infragistics.Shared.XPItemColor.HighlightBorder;

				// turn off that requested prop flag since we're resolving it
				requestedProps &= ~AppearancePropFlags.BorderColor;
			}

			// First merge the control's appearance and apply defaults for any props not set.
			//
			if ( this.HasAppearance )
				this.Appearance.MergeData( ref appearance, ref requestedProps );

			if ( 0 != ( requestedProps & AppearancePropFlags.BackColor ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
			{
				if ( this.ReadOnly )
					appearance.BackColor = System.Drawing.SystemColors.Control;
				else
					appearance.BackColor = System.Drawing.SystemColors.Window;

				// turn off that requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.BackColor );
			}
			if ( 0 != ( requestedProps & AppearancePropFlags.BackColorDisabled ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.BackColorDisabled ) )
			{
				appearance.BackColorDisabled = System.Drawing.SystemColors.Control;

				// turn off that requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.BackColorDisabled );
			}
			if ( 0 != ( requestedProps & AppearancePropFlags.ForeColor ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) )
			{
				appearance.ForeColor = System.Drawing.SystemColors.ControlText;

				// turn off that requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.ForeColor );
			}
			if ( 0 != ( requestedProps & AppearancePropFlags.ForeColorDisabled ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColorDisabled ) )
			{
				appearance.ForeColorDisabled = System.Drawing.SystemColors.ControlDark;

				// turn off that requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.ForeColorDisabled );
			}
			if ( 0 != ( requestedProps & AppearancePropFlags.BorderColor ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor ) )
			{
				appearance.BorderColor = System.Drawing.SystemColors.WindowText;

				// turn off that requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.BorderColor );
			}
			if ( 0 != ( requestedProps & AppearancePropFlags.BorderColor3DBase ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor3DBase ) )
			{
				appearance.BorderColor3DBase = System.Drawing.SystemColors.Control;

				// turn off that requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.BorderColor3DBase );
			}
			if ( 0 != ( requestedProps & AppearancePropFlags.TextHAlign ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.TextHAlign ) )
			{
				appearance.TextHAlign = Infragistics.Win.HAlign.Right;

				// turn off that requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.TextHAlign );
			}
			if ( 0 != ( requestedProps & AppearancePropFlags.TextVAlign ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.TextVAlign ) )
			{
				appearance.TextVAlign = Infragistics.Win.VAlign.Middle;

				// turn off that requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.TextVAlign );
			}
			if ( 0 != ( requestedProps & AppearancePropFlags.ImageHAlign ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.ImageHAlign ) )
			{
				appearance.ImageHAlign = Infragistics.Win.HAlign.Left;

				// turn off that requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.ImageHAlign );
			}
			if ( 0 != ( requestedProps & AppearancePropFlags.ImageVAlign ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.ImageVAlign ) )
			{
				appearance.ImageVAlign = Infragistics.Win.VAlign.Middle;

				// turn off that requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.ImageVAlign );
			}

			this.ResolveRemainingFontSettings( ref appearance, ref requestedProps );
		}

		internal void ResolveRemainingFontSettings( ref AppearanceData appData, ref AppearancePropFlags requestedProps )
		{
			if ( 0 != ( requestedProps & AppearancePropFlags.FontName ) && 
				! appData.HasPropertyBeenSet( AppearancePropFlags.FontName ) )
			{
				// A local flags value is passed so that ResolveControlAppearance resolves only
				// this one font property and never clears other requested flags.
				AppearancePropFlags flags = AppearancePropFlags.FontName;

				this.ResolveControlAppearance( ref appData, ref flags );

				// turn off this requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.FontName );
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.FontData ) && 
				! appData.HasPropertyBeenSet( AppearancePropFlags.FontData ) )
			{
				AppearancePropFlags flags = AppearancePropFlags.FontData;

				this.ResolveControlAppearance( ref appData, ref flags );

				// turn off this requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.FontData );
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.FontBold ) && 
				! appData.HasPropertyBeenSet( AppearancePropFlags.FontBold ) )
			{
				AppearancePropFlags flags = AppearancePropFlags.FontBold;

				this.ResolveControlAppearance( ref appData, ref flags );

				// turn off this requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.FontBold );
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.FontItalic ) && 
				! appData.HasPropertyBeenSet( AppearancePropFlags.FontItalic ) )
			{
				AppearancePropFlags flags = AppearancePropFlags.FontItalic;

				this.ResolveControlAppearance( ref appData, ref flags );

				// turn off this requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.FontItalic );
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.FontUnderline ) && 
				! appData.HasPropertyBeenSet( AppearancePropFlags.FontUnderline ) )
			{
				AppearancePropFlags flags = AppearancePropFlags.FontUnderline;

				this.ResolveControlAppearance( ref appData, ref flags );

				// turn off this requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.FontUnderline );
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.FontStrikeout ) && 
				! appData.HasPropertyBeenSet( AppearancePropFlags.FontStrikeout ) )
			{
				AppearancePropFlags flags = AppearancePropFlags.FontStrikeout;

				this.ResolveControlAppearance( ref appData, ref flags );

				// turn off this requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.FontStrikeout );
			}
		}

		internal void ResolveControlAppearance( ref AppearanceData appData, ref AppearancePropFlags requestedProps )
		{
			// First merge the control's appearance and apply defaults for any props not set.
			//
			if ( this.HasAppearance )
				this.Appearance.MergeData( ref appData, ref requestedProps );

			// Resolve BackColor.
			//
			if ( 0 != ( requestedProps & AppearancePropFlags.BackColor ) && 
				! appData.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
			{
				if ( this.ReadOnly ) 
					appData.BackColor = System.Drawing.SystemColors.Control;
				else
					appData.BackColor = System.Drawing.SystemColors.Window;

				// turn off that requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.BackColor );
			}
			if ( 0 != ( requestedProps & AppearancePropFlags.BackColorDisabled ) && 
				! appData.HasPropertyBeenSet( AppearancePropFlags.BackColorDisabled ) )
			{
				appData.BackColorDisabled = System.Drawing.SystemColors.Control;

				// turn off that requested prop flag since we're resolving it
				requestedProps &= ~( AppearancePropFlags.BackColorDisabled );
			}
			
			if ( 0 != ( requestedProps & AppearancePropFlags.BorderColor ) && 
				! appData.HasPropertyBeenSet( AppearancePropFlags.BorderColor ) )
			{
				// The default border color follows the control's ForeColor.
				appData.BorderColor = this.ForeColor;
				requestedProps &= ~( AppearancePropFlags.BorderColor );
			}

			// Resolve the background image
			//
			if ( 0 != (requestedProps & AppearancePropFlags.ImageBackground ) && 
				! appData.HasPropertyBeenSet(AppearancePropFlags.ImageBackground) )
			{
				if ( null == appData.ImageBackground )
					appData.ImageBackground = this.BackgroundImage;

				requestedProps &= ~(AppearancePropFlags.ImageBackground);
			}
		
			// Resolve Cursor
			//
			if ( 0 != ( requestedProps & AppearancePropFlags.Cursor ) && 
				! appData.HasPropertyBeenSet(AppearancePropFlags.Cursor) )
			{
				if ( null == appData.Cursor )
					appData.Cursor = this.Cursor;

				requestedProps &= ~(AppearancePropFlags.Cursor);
			}
		}
		#endregion // ResolveButtonAppearance

		#endregion // Control Appearance Properties / Methods

		#region Button Appearance Properties / Methods

		#region ButtonAppearance

		/// <summary>
		/// Gets or sets the appearance object used to customize the appearance of the control's buttons.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[LocalizedDescription("LD_UltraNumericEditorBase_P_ButtonAppearance")]
		[LocalizedCategory("LC_Appearance")]
		public AppearanceBase ButtonAppearance
		{
			get
			{
				if ( null == this.buttonAppearance )
				{
					this.buttonAppearance = new AppearanceHolder();
					this.buttonAppearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.buttonAppearance.Appearance;
			}

			set
			{
				if ( null == this.buttonAppearance || !this.buttonAppearance.HasAppearance || value != this.buttonAppearance.Appearance )
				{
					if ( null == this.buttonAppearance )
					{
						this.buttonAppearance = new AppearanceHolder();
						this.buttonAppearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.buttonAppearance.Appearance = value;
					this.mainElement.Invalidate();
				}
			}
		}

		/// <summary>
		/// Indicates if the control has a non-default Appearance.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable(false)]
		public bool HasButtonAppearance
		{
			get
			{
				return null != this.buttonAppearance;
			}
		}

		#endregion // ButtonAppearance

		#region ShouldSerializeButtonAppearance

		/// <summary>
		/// This method is called by the PropertyGrid to determine if the Appearance property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeButtonAppearance()
		{
			return this.HasButtonAppearance && this.buttonAppearance.ShouldSerialize();
		}

		#endregion // ShouldSerializeButtonAppearance

		#region ResetButtonAppearance

		/// <summary>
		/// This method is called by the PropertyGrid to reset the Appearance property.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetButtonAppearance()
		{
			if ( this.HasButtonAppearance )
			{
				this.buttonAppearance.Reset();
				this.ControlUIElement.DirtyChildElements();
			}
		}
		#endregion // ResetButtonAppearance

		#endregion // Button Appearance

		#region Appearance Notification

		/// <summary>
		/// Called when a sub-object of the object has changed.
		/// </summary>
		/// <param name="propChangeInfo">Specifies the property change.</param>
		protected virtual void OnSubObjectPropChanged( PropChangeInfo propChangeInfo )
		{
			if ( this.Created )
			{
				// AutoSizeControl can run twice: once when FontData or TextHAlign appears anywhere
				// in the change chain and again when it is the top-level id.
				if ( null != propChangeInfo.FindPropId( AppearancePropIds.FontData ) 
					|| null != propChangeInfo.FindPropId( AppearancePropIds.TextHAlign )
					)
					this.AutoSizeControl();

				this.mainElement.DirtyChildElements( true );
				
				if ( (AppearancePropIds)propChangeInfo.PropId == AppearancePropIds.FontData ||
					(AppearancePropIds)propChangeInfo.PropId == AppearancePropIds.TextHAlign )
					this.AutoSizeControl();

				// Send notification of property change
				//
				if ( ( propChangeInfo.Source == this.Appearance || propChangeInfo.Source == this.ButtonAppearance ) && 
					propChangeInfo.PropId is Infragistics.Win.AppearancePropIds )
				{
					this.NotifyPropChange((Infragistics.Win.AppearancePropIds)(propChangeInfo.PropId));
				}
			}
		}

		#endregion // Appearance Notification

		#endregion // Appearance Properties / Methods

		#region Editor Event Handlers

		/// <summary>
		/// Cached handler for the control's PropertyChanged event.
		/// </summary>
		protected Infragistics.Win.PropertyChangedEventHandler PropertyChangedHandler
		{
			get
			{
				if ( null == this.propChangedEventHandler )
					this.propChangedEventHandler = new Infragistics.Win.PropertyChangedEventHandler( this.OnPropChanged );

				return this.propChangedEventHandler;
			}
		}

		/// <summary>
		/// Called when a property of the control has changed.
		/// </summary>
		/// <param name="sender">The sender of the event.</param>
		/// <param name="args">The event data.</param>
		protected virtual void OnPropChanged( object sender, Infragistics.Win.PropertyChangedEventArgs args )
		{
			this.mainElement.DirtyChildElements( true );
		}

		/// <summary>
		/// Cached handler for the editor's ValueChanged event.
		/// </summary>
		protected EventHandler ValueChangedEventHandler
		{
			get
			{
				if ( null == this.valueChangedEventHandler )
					this.valueChangedEventHandler = new EventHandler( this.OnValueChanged );

				return this.valueChangedEventHandler;
			}
		}

		/// <summary>
		/// Called when the value of the editor has changed.
		/// </summary>
		/// <param name="sender">The sender of the event.</param>
		/// <param name="args">The event data.</param>
		protected virtual void OnValueChanged( object sender, EventArgs args )
		{
			try
			{
				// The flag is cleared in finally so that an exception from a ValueChanged handler
				// cannot leave it set.
				this.isProcessingEditorValueChanged = true;

				// TextChanged fires even for invalid text; InternalValue and ValueChanged only
				// follow valid edits.
				base.OnTextChanged( new EventArgs( ) );

				if ( this.Editor.IsValid )
				{
					this.InternalValue = this.Editor.Value;
					this.FireValueChanged( args );
				}
			}
			finally
			{
				this.isProcessingEditorValueChanged = false;
			}
		}

		/// <summary>
		/// Fires the ValueChanged event.
		/// </summary>
		/// <param name="e">The event data.</param>
		protected internal virtual void FireValueChanged( EventArgs e )
		{
			if ( null == this.valueChanged )
				return;

			this.valueChanged( this, e );
		}

		/// <summary>
		/// Called before the editor enters edit mode.
		/// </summary>
		/// <param name="sender">The sender of the event.</param>
		/// <param name="args">The event data.</param>
		protected virtual void OnBeforeEnterEditMode( object sender, System.ComponentModel.CancelEventArgs args )
		{
			this.FireBeforeEnterEditMode( args );
		}

		/// <summary>
		/// Called before the editor exits edit mode.
		/// </summary>
		/// <param name="sender">The sender of the event.</param>
		/// <param name="args">The event data.</param>
		protected virtual void OnBeforeExitEditMode( object sender, Infragistics.Win.BeforeExitEditModeEventArgs args )
		{
			this.FireBeforeExitEditMode( args );
		}

		/// <summary>
		/// Called after the editor has entered edit mode.
		/// </summary>
		/// <param name="sender">The sender of the event.</param>
		/// <param name="args">The event data.</param>
		protected virtual void OnAfterEnterEditMode( object sender, EventArgs args )
		{
			this.FireAfterEnterEditMode( args );
		}

		/// <summary>
		/// Called after the editor has exited edit mode.
		/// </summary>
		/// <param name="sender">The sender of the event.</param>
		/// <param name="args">The event data.</param>
		protected virtual void OnAfterExitEditMode( object sender, EventArgs args )
		{
			this.FireAfterExitEditMode( args );
		}

		/// <summary>
		/// Fires the BeforeEnterEditMode event.
		/// </summary>
		/// <param name="e">The event data.</param>
		protected internal virtual void FireBeforeEnterEditMode( System.ComponentModel.CancelEventArgs e )
		{
			if ( null == this.beforeEnterEditMode )
				return;

			this.beforeEnterEditMode( this, e );
		}

		/// <summary>
		/// Fires the BeforeExitEditMode event.
		/// </summary>
		/// <param name="e">The event data.</param>
		protected internal virtual void FireBeforeExitEditMode( Infragistics.Win.BeforeExitEditModeEventArgs e )
		{
			if ( null == this.beforeExitEditMode )
				return;

			this.beforeExitEditMode( this, e );
		}

		/// <summary>
		/// Fires the AfterEnterEditMode event.
		/// </summary>
		/// <param name="e">The event data.</param>
		protected internal virtual void FireAfterEnterEditMode( EventArgs e )
		{
			if ( null == this.afterEnterEditMode )
				return;

			this.afterEnterEditMode( this, e );
		}

		/// <summary>
		/// Fires the AfterExitEditMode event.
		/// </summary>
		/// <param name="e">The event data.</param>
		protected internal virtual void FireAfterExitEditMode( EventArgs e )
		{
			if ( null == this.afterExitEditMode )
				return;

			this.afterExitEditMode( this, e );
		}

		/// <summary>
		/// Cached handler for the editor's BeforeEnterEditMode event.
		/// </summary>
		protected System.ComponentModel.CancelEventHandler BeforeEnterEditModeEventHandler
		{
			get
			{
				if ( null == this.beforeEnterEditModeEventHandler )
					this.beforeEnterEditModeEventHandler = new System.ComponentModel.CancelEventHandler( this.OnBeforeEnterEditMode );

				return this.beforeEnterEditModeEventHandler;
			}
		}

		/// <summary>
		/// Cached handler for the editor's BeforeExitEditMode event.
		/// </summary>
		protected Infragistics.Win.BeforeExitEditModeEventHandler BeforeExitEditModeEventHandler
		{
			get
			{
				if ( null == this.beforeExitEditModeEventHandler )
					this.beforeExitEditModeEventHandler = new Infragistics.Win.BeforeExitEditModeEventHandler( this.OnBeforeExitEditMode );

				return this.beforeExitEditModeEventHandler;
			}
		}

		/// <summary>
		/// Cached handler for the editor's AfterEnterEditMode event.
		/// </summary>
		protected EventHandler AfterEnterEditModeEventHandler
		{
			get
			{
				if ( null == this.afterEnterEditModeEventHandler )
					this.afterEnterEditModeEventHandler = new EventHandler( this.OnAfterEnterEditMode );

				return this.afterEnterEditModeEventHandler;
			}
		}

		/// <summary>
		/// Cached handler for the editor's AfterExitEditMode event.
		/// </summary>
		protected EventHandler AfterExitEditModeEventHandler
		{
			get
			{
				if ( null == this.afterExitEditModeEventHandler )
					this.afterExitEditModeEventHandler = new EventHandler( this.OnAfterExitEditMode );

				return this.afterExitEditModeEventHandler;
			}
		}

		/// <summary>
		/// Fires the ValidationError event.
		/// </summary>
		/// <param name="e">The event data.</param>
		protected internal virtual void FireValidationError( ValidationErrorEventArgs e )
		{
			if ( null == this.validationError )
				return;

			this.validationError( this, e );
		}

		#endregion // Editor Event Handlers

		#region Control Property Overrides

		/// <summary>
		/// Gets or sets the background color. Setting it also sets the Appearance's BackColor.
		/// </summary>
		[Browsable( false )]
		[EditorBrowsable( EditorBrowsableState.Never )]
		public override Color BackColor
		{
			get
			{
				return base.BackColor;
			}
			set
			{
				base.BackColor = value;
				// Setting this creates the Appearance, so HasAppearance becomes true and the color
				// is serialized through it.
				this.Appearance.BackColor = value;
			}
		}

		/// <summary>
		/// Gets or sets the background image. Setting it also sets the Appearance's ImageBackground.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		[Browsable( false )]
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
		/// Gets or sets the font. Setting it also sets the Appearance's FontData.
		/// </summary>
		[Browsable( false )]
		[EditorBrowsable( EditorBrowsableState.Never )]
		public override Font Font
		{
			get
			{
				return base.Font;
			}
			set
			{
				base.Font = value;

				// Copies the effective font into the Appearance so that AutoSizeControl and
				// drawing, which read the Appearance first, see the same font.
				if ( null != base.Font )
				{
					this.Appearance.FontData.Name = base.Font.Name;
					this.Appearance.FontData.SizeInPoints = base.Font.SizeInPoints;
					this.Appearance.FontData.Bold = base.Font.Bold ? DefaultableBoolean.True : DefaultableBoolean.False;
					this.Appearance.FontData.Italic = base.Font.Italic ? DefaultableBoolean.True : DefaultableBoolean.False;
					this.Appearance.FontData.Strikeout = base.Font.Strikeout ? DefaultableBoolean.True : DefaultableBoolean.False;
					this.Appearance.FontData.Underline = base.Font.Underline ? DefaultableBoolean.True : DefaultableBoolean.False;
				}
			}
		}

		/// <summary>
		/// Gets or sets the foreground color. Setting it also sets the Appearance's ForeColor.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]
		[Browsable( false )]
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
		/// Gets or sets the cursor. Setting it also sets the Appearance's Cursor.
		/// </summary>
		[Browsable( false )]
		[EditorBrowsable( EditorBrowsableState.Never )]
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

		/// <summary>
		/// Occurs when the text of the control changes.
		/// </summary>
		[Browsable( false )]
		[EditorBrowsable( EditorBrowsableState.Never )]
		new public event EventHandler TextChanged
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

		#endregion // Control Property Overrides

		#region Base Class Overrides

		/// <summary>
		/// Returns the masked editor used by the control.
		/// </summary>
		protected internal override EditorWithMask GetEditor( )
		{
			return this.EditorWithMask;
		}

		/// <summary>
		/// Returns the mask display mode.
		/// </summary>
		protected internal override UltraWinMaskedEdit.MaskMode GetMaskDisplayMode( )
		{
			return this.MaskDisplayMode;
		}

		/// <summary>
		/// Returns whether the control allows null values.
		/// </summary>
		protected internal override bool GetNullable( )
		{
			// Numeric editors never accept null, so the null text is never shown.
			return false;
		}

		/// <summary>
		/// Returns the text displayed for null values.
		/// </summary>
		protected internal override string GetNullText( )
		{
			return string.Empty;
		}

		/// <summary>
		/// Returns the value of the control.
		/// </summary>
		protected internal override object GetValue( )
		{
			return this.InternalValue;
		}

		/// <summary>
		/// Sets the value of the control.
		/// </summary>
		/// <param name="newVal">The new value.</param>
		protected internal override void SetValue( object newVal )
		{
			this.InternalValue = newVal;
		}

		/// <summary>
		/// Returns the control's main element.
		/// </summary>
		protected internal override Infragistics.Win.UIElement GetUIElement( )
		{
			return this.UIElement;
		}

		/// <summary>
		/// Indicates if the internal editor has been created.
		/// </summary>
		protected override bool HasInternalEditor
		{
			get
			{
				return null != this.embeddableEditor;
			}
		}

		/// <summary>
		/// Returns the editor exposed outside the control.
		/// </summary>
		protected override EmbeddableEditorButtonBase ExternalEditor
		{
			get
			{
				return this.EditorCopy;
			}
		}

		/// <summary>
		/// Indicates if the editor exposed outside the control has been created.
		/// </summary>
		protected override bool HasExternalEditor
		{
			get
			{
				return null != this.embeddableEditorCopy;
			}
		}

		#endregion // Base Class Overrides
    }
	#endregion UltraNumericEditorBase
}
