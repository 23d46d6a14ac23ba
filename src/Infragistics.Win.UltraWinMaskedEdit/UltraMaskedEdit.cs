using System;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Globalization;
using System.Data;
using System.Windows.Forms;
using System.IO;
using Microsoft.Win32;
using System.Security.Permissions;
using System.Reflection;
using System.Text;

using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;

namespace Infragistics.Win.UltraWinMaskedEdit
{
	#region UltraMaskedEdit

	/// <summary>
	/// The UltraMaskedEdit control.
	/// </summary>
	[DefaultProperty("EditAs")]
    [LicenseProvider(typeof(UltraLicenseProvider))]
	[Designer(typeof(UltraMaskedEditDesigner))]
	[DefaultEventAttribute("MaskChanged")]
	[UltraLicense("UltraMaskedEdit")]
	[ToolboxBitmap(typeof(UltraMaskedEdit))]
	public class UltraMaskedEdit : EditorButtonControlBase, IUltraLicensedComponent, IProvidesEmbeddableEditor
	{
		#region Constants

		internal const int		DEFAULT_PADDING		= 1;
		internal const char		DEFAULT_PROMPT_CHAR = '_';
		internal const char		DEFAULT_PAD_CHAR	= ' ';
		internal const MaskMode DEFAULT_DISPLAY_MODE = MaskMode.IncludeBoth;
		internal const MaskMode DEFAULT_DATA_MODE	 = MaskMode.IncludeLiterals;
		internal const MaskMode DEFAULT_CLIP_MODE	 = MaskMode.IncludeLiterals;

		#endregion //Constants

		#region Member Variables

        private DataTypeChangedEventHandler dataTypeChangedHandler;
        private MaskChangedEventHandler maskChangedHandler;
        private InvalidOperationEventHandler invalidOperationHandler;
        private InvalidCharEventHandler invalidCharHandler;
        private MaskValidationErrorEventHandler maskValidationErrorHandler;
        /// <summary>
        /// Shared by every instance. While one control is holding focus after a failed validation,
        /// OnLeave on any other instance is ignored. LostFocusTimerTick, OnValidating and Dispose
        /// clear it again.
        /// </summary>
        private static UltraMaskedEdit	maskedEditCurrentlyBeingValidated = null;
        private EventHandler valueChangedHandler;
        private UltraLicense			license = null;
        private bool					autoSize = true;
        private UIElementBorderStyle	borderStyle = UIElementBorderStyle.Default;
        private AppearancesCollection	appearances = null;
        private AppearanceHolder		appearanceHolder = null;
        private AppearanceHolder		maskLiteralsAppearanceHolder = null;
        private AppearanceHolder		promptCharacterAppearanceHolder = null;
        private EventManager			eventManager = null;
        private EditorWithMask			externalEditor = null;
        private EditorWithMask			internalEditor = null;
        private EmbeddableEditorOwnerBase editorOwnerInfo = null;

        private CultureInfo						cultureInfo = null;
        private string							inputMask = null;
        private EditAsType						editAs = EditAsType.AutoSense;
        private EditAsType						cachedAutoSensedType = EditAsType.AutoSense;
        private string							cachedInputMask = null;
        private char							promptChar = UltraMaskedEdit.DEFAULT_PROMPT_CHAR;
        private char							padChar = UltraMaskedEdit.DEFAULT_PAD_CHAR;
        private MaskMode						displayMode = UltraMaskedEdit.DEFAULT_DISPLAY_MODE;
        private MaskMode						dataMode	= UltraMaskedEdit.DEFAULT_DATA_MODE;
        private MaskMode						clipMode	= UltraMaskedEdit.DEFAULT_CLIP_MODE;
        private bool							nullable = true;
        private bool							selectAllInGotFocus = true;
        private int								padding = DEFAULT_PADDING;
        private object							origData = null;
        private string							origText = null;
        private bool							textModifiedFlag = false;
        private Timer							lostFocusTimer = null;
        private bool							readOnly = false;
        private bool							ignoreOnLeave = false;
        private SubObjectPropChangeEventHandler subObjectPropChangeHandler = null;
        private EmbeddableElementDisplayStyle	displayStyle = EmbeddableElementDisplayStyle.Standard ;
        private MaskedEditControlUIElement		element = null;
        private UIElementButtonStyle			spinButtonStyle	= UIElementButtonStyle.Button ;
        private object							minValue = null;
        private object							maxValue = null;
        private Type							currentDataType = null;
        private string							nullText = null;
        private bool							inMouseDown = false;

		/// <summary>
		/// Image Transparency color property
		/// </summary>
		private System.Drawing.Color transparentColor = System.Drawing.Color.Transparent;

		#endregion //Member Variables

		#region Events

        /// <summary> 
        /// Occurs when the DataType has changed for the MaskedEdit.
        /// </summary>
        /// <decorator>private</decorator>
        [LocalizedDescription("LD_UltraMaskedEdit_E_DataTypeChanged")]
        public event DataTypeChangedEventHandler DataTypeChanged
        {
            add { this.dataTypeChangedHandler += value; }
            remove { this.dataTypeChangedHandler -= value; }
        }

        /// <summary> 
        /// Occurs when the InputMask has changed for the MaskedEdit.
        /// </summary>
        /// <decorator>private</decorator>
        [LocalizedDescription("LD_UltraMaskedEdit_E_MaskChanged")]
		public event MaskChangedEventHandler MaskChanged
        {
            add { this.maskChangedHandler += value; }
            remove { this.maskChangedHandler -= value; }
        }

        /// <summary> 
        /// Occurs when an invalid operation has been attempted with the MaskedEdit.
        /// </summary>
        /// <decorator>private</decorator>
        [LocalizedDescription("LD_UltraMaskedEdit_E_InvalidOperation")]
        public event InvalidOperationEventHandler InvalidOperation
        {
            add { this.invalidOperationHandler += value; }
            remove { this.invalidOperationHandler -= value; }
        }

        /// <summary> 
        /// Occurs when an invalid character has been attempted to be entered into the MaskedEdit.
        /// </summary>
        /// <decorator>private</decorator>
        [LocalizedDescription("LD_UltraMaskedEdit_E_InvalidChar")]
        public event InvalidCharEventHandler InvalidChar
        {
            add { this.invalidCharHandler += value; }
            remove { this.invalidCharHandler -= value; }
        }

        /// <summary> 
        /// Occurs when the control is about to lose focus and the content or format is not valid.
        /// </summary>
        /// <decorator>private</decorator>
        [LocalizedDescription("LD_UltraMaskedEdit_E_MaskValidationError")]
        public event MaskValidationErrorEventHandler MaskValidationError
        {
            add { this.maskValidationErrorHandler += value; }
            remove { this.maskValidationErrorHandler -= value; }
        }

        /// <summary> 
        /// Occurs when the <see cref="PropertyIds.Value">Value</see> property has changed.
        /// </summary>
        /// <decorator>private</decorator>
        [LocalizedDescription("LDR_UltraMaskedEdit_E_ValueChanged")]
        public event EventHandler ValueChanged
        {
            add { this.valueChangedHandler += value; }
            remove { this.valueChangedHandler -= value; }
        }

		#endregion //Events

		#region Constructors/destructor

        /// <summary> 
        ///  Initializes a new UltraMaskedEdit object. 
        /// </summary>
        /// <remarks>
        /// Creates an instance of the <b>UltraMaskedEdit</b> control with default properties.
        /// </remarks>
        public UltraMaskedEdit() 
        {
			// A missing license file is tolerated. In that case license stays null and
			// IUltraLicensedComponent.License returns null.
			try
			{
				license = LicenseManager.Validate(typeof(UltraMaskedEdit), this) as UltraLicense;	
			}
			catch (FileNotFoundException)
			{
			}

            this.Initialize();
        }

        /// <summary> 
        ///  Initializes a new UltraMaskedEdit object. 
        /// </summary>
        /// <param name="owner">Instance of the <see cref="UltraMaskedEdit"/> used to validate design license</param>
        /// <remarks>
        /// <para class="body">Creates an instance of the <b>UltraMaskedEdit</b> control with custom properties.</para>
        /// <para class="body">The <b>UltraMaskedEdit</b> is created. In addition a an instance license check is conducted 
        /// through the <i>owner</i> parameter that is instansiated pasing as an argument the 
        /// instance of the <b>UltraMaskedEdit</b> control you are using.</para>
        /// <para class="body">This type of instansiation is used to protect the control from being used in 
        /// applications without the appropriate license.</para>
        /// </remarks>
        public UltraMaskedEdit(object owner)
        {
            if(owner == null)
                throw new System.ArgumentException(SR.GetString("LE_ArgumentException_5"), SR.GetString("LE_V2_Exception_37"));
			Type ownerType = owner.GetType(); 

			// Walks up the owner's type hierarchy until a type signed with the same public key is
			// found. The walk stops with an exception at Control itself, or at a type outside the
			// Control hierarchy. A non-null owner whose chain never matches therefore always
			// throws.
			while (!DisposableObject.HasSamePublicKey(ownerType))
			{
				if (ownerType != typeof(System.Windows.Forms.Control) && ownerType.IsSubclassOf(typeof(System.Windows.Forms.Control)) )
					ownerType = ownerType.BaseType;
				else
					throw new System.ArgumentException(SR.GetString("LE_ArgumentException_5"), SR.GetString("LE_V2_Exception_37"));
			}

			this.Initialize();
        }

        /// <summary>
        /// Internal initialization method.
        /// </summary>
        private void Initialize()
        {
            // Double buffering is turned off here; the control is made selectable so it can take
            // focus from the keyboard.
            this.SetStyle(System.Windows.Forms.ControlStyles.DoubleBuffer, false);
            this.SetStyle(System.Windows.Forms.ControlStyles.Selectable, true);

            // Reset applies the property defaults without raising change notifications for most of
            // them. The mask is cleared explicitly as well.
            this.Reset();
            this.inputMask = null;

            // Assigned after Reset so the Window system color is the starting background.
            this.BackColor = System.Drawing.SystemColors.Window;
        }

		#endregion //Constructors/destructor

		#region Overridden properties

		/// <summary>
		/// Returns or sets the color used for the background of the control.
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override System.Drawing.Color BackColor
		{
			get
			{
				return base.BackColor;
			}
			set
			{
				base.BackColor = value;
			}
		}

        /// <summary>
        /// Gets or sets the foreground color of the control.
        /// </summary>
        /// <remarks>
        /// <para class="body">This is not a browsable property so <b>UltraMaskedEdit</b> will not attempt to draw
        /// using the value specified for the Appearance found in the assigned <see cref="Appearances"/> collection. </para>
        /// <para class="body">To have this value used to draw use the <see cref="UltraControlBase.UseControlInfoProp"/> property 
        /// found on the assigned <see cref="Appearance"/>.</para>
        /// </remarks>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override System.Drawing.Color ForeColor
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

        /// <summary>
        /// Gets or sets the background image for the control
        /// </summary>
        /// <remarks>
        /// <para class="body">Not a browsable property so it is not serialized in the control. 
        /// Control does not use this property, rather it is used in the other controls as a background for
        /// a grid or another control, can be specified in Appearance.Image</para>
        /// </remarks>
        
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override System.Drawing.Image BackgroundImage
        { 
            get { return base.BackgroundImage; }
            set { base.BackgroundImage = value; }
        }

        /// <summary>
        /// Gets or sets the cursor to be displayed when the mouse pointer is over the control
        /// </summary>
        /// <remarks>
        /// <para class="body">Not a browsable property so it is not serialized in the control. 
        /// Control does not use this property, rather it is used in the other controls as a cursor for
        /// a grid or another control, can be assigned directly to the Appearance.Cursor</para>
        /// </remarks>

		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override System.Windows.Forms.Cursor Cursor
		{
			get { return base.Cursor; }
			set { base.Cursor = value; }
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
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

		#endregion //Overridden properties

		#region Properties

        #region Editor

		/// <summary>
		/// Returns an embeddable editor. This is primarily used to create an embeddable editor 
		/// instance which can be put in the <see cref="CellAppearance.EditorControl"/> property 
		/// to display a masked edit control in an <b>UltraGrid</b> cell at runtime.
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]		
		public EmbeddableEditorBase Editor
		{
			get
			{				
				// The external editor is a clone owned by this control and handed out for
				// embedding, for example in a grid. It is created once and then kept in step by
				// setters such as SpinButtonDisplayStyle and the selection colors.
				if ( this.externalEditor == null )
				{
					this.externalEditor = this.MaskEditor.Clone( this.EditorOwnerInfo) as EditorWithMask;
					this.OnEditorCreated( this.externalEditor, false );
				}

				return this.externalEditor;
			}
		}
		#endregion //Editor

		#region EditorOwnerInfo

		internal EmbeddableEditorOwnerBase EditorOwnerInfo
		{
			get
			{
				if ( this.editorOwnerInfo == null )
					this.editorOwnerInfo = new MaskedEditEmbeddableEditorOwner( this );

				return this.editorOwnerInfo;
			}
		} 
		#endregion //EditorOwnerInfo

		#region MaskEditor

		internal EditorWithMask MaskEditor
		{
			get
			{				
				// The internal editor is created on first use and drives the control itself. Its
				// events are relayed as this control's events and are unhooked in Dispose.
				if ( this.internalEditor == null )
				{
					this.internalEditor = new EditorWithMask();

					this.internalEditor.InvalidChar        += new EditorWithMask.InvalidCharEventHandler( MaskEditor_OnInvalidChar );
					this.internalEditor.InvalidOperation   += new EditorWithMask.InvalidOperationEventHandler( MaskEditor_OnInvalidOperation );
					this.internalEditor.ValueChanged       += this.MaskEditor_OnTextChanged;
					// Null text is only painted when the control does not have focus.
					this.internalEditor.DisplayNullTextWhenNotFocused = true;

					EditorWithMaskEmbeddableUIElement maskEmbeddable = (EditorWithMaskEmbeddableUIElement)this.ControlUIElement.GetDescendant(typeof(EditorWithMaskEmbeddableUIElement));

					this.OnEditorCreated( this.internalEditor, true );
				}

				return this.internalEditor;
			}
		}
        /// <summary>
        /// Any editor value change marks the text as modified. From then on, Text and Value read
        /// from the editor instead of the stored originals.
        /// </summary>
        private void MaskEditor_OnTextChanged(object sender, EventArgs e)
        {
			this.textModifiedFlag = true;
			
			// When null text is being painted, the child elements must be rebuilt so the typed
			// text replaces it.
			if (this.IsShowingNullText)
			{
				if (this.UIElement != null)
					this.UIElement.DirtyChildElements();
			}

            this.OnTextChanged(e);
            this.OnValueChanged(e);
        }
        private void MaskEditor_OnInvalidChar(object sender, InvalidCharEventArgs e)
        {
            this.OnInvalidChar(e);
        }
        private void MaskEditor_OnInvalidOperation(object sender, InvalidOperationEventArgs e)
        {
            this.OnInvalidOperation(e);
        }

        /// <summary>
        /// Disposes any resources associated with the MaskedEdit.
        /// </summary>
        /// <param name="disposing">true if currently disposing</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (this.internalEditor != null)
                {
                    // Leave edit mode before unhooking and disposing, so the editor is not
                    // disposed in the middle of an edit.
                    if (this.internalEditor.IsInEditMode)
						this.internalEditor.ExitEditMode(true, false);

                    this.internalEditor.InvalidChar        -= new EditorWithMask.InvalidCharEventHandler( MaskEditor_OnInvalidChar );
                    this.internalEditor.InvalidOperation   -= new EditorWithMask.InvalidOperationEventHandler( MaskEditor_OnInvalidOperation );
                    this.internalEditor.ValueChanged       -= this.MaskEditor_OnTextChanged;
					
                    this.internalEditor.Dispose();
                }

                this.internalEditor = null;

                if (this.element != null)
                {
					this.element.Dispose();
				}

				this.element = null;

				// If we are hosting an external editor, dispose it too.
				//
				if ( null != this.externalEditor )
				{
					this.externalEditor.Dispose();
				}

				this.externalEditor = null;

                // A disposed control must not remain the shared validation owner. Otherwise every
                // other masked edit would skip validation on leave.
                if (maskedEditCurrentlyBeingValidated == this)
                {
                    maskedEditCurrentlyBeingValidated = null;
                }

                if (this.lostFocusTimer != null)
                {
                    this.lostFocusTimer.Tick -= new EventHandler(this.LostFocusTimerTick);

                    this.lostFocusTimer.Dispose();
                    this.lostFocusTimer = null;
                }

                if (this.appearanceHolder != null)
                {
                    this.appearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
                    this.appearanceHolder.Reset();
                    this.appearanceHolder = null;
                }

                if (this.maskLiteralsAppearanceHolder != null)
                {
                    this.maskLiteralsAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
                    this.maskLiteralsAppearanceHolder.Reset();
                    this.maskLiteralsAppearanceHolder = null;
                }

                if (this.promptCharacterAppearanceHolder != null)
                {
                    this.promptCharacterAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
                    this.promptCharacterAppearanceHolder.Reset();
                    this.promptCharacterAppearanceHolder = null;
                }
                if (this.license != null)
                {
                    this.license.Dispose();
                    this.license = null;
                }
            }

            base.Dispose(disposing);
        }

        /// <summary> 
        /// Fires the <see cref="MaskValidationError">MaskValidationError</see> event
        /// </summary>
        /// <param name="e">event arguments</param>
        protected virtual void OnMaskValidationError(MaskValidationErrorEventArgs e)
        {
            if (this.maskValidationErrorHandler == null)
                return;

			// Events can be suspended through EventManager. The in-progress count is decremented
			// in a finally block so it stays balanced if a handler throws.
			if (!this.EventManager.CanFireEvent(EventIds.MaskValidationError))
				return;

			this.EventManager.IncrementInProgress(EventIds.MaskValidationError);
			try
			{
				maskValidationErrorHandler(this, e); 
			}
			finally
			{
				this.EventManager.DecrementInProgress(EventIds.MaskValidationError);
			}
        }

        /// <summary> 
        /// Fires the <see cref="ValueChanged">ValueChanged</see> event
        /// </summary>
        /// <param name="e">event arguments</param>
        protected virtual void OnValueChanged(EventArgs e)
        {
            if (this.valueChangedHandler == null)
                return;

			if (!this.EventManager.CanFireEvent(EventIds.ValueChanged))
				return;

			this.EventManager.IncrementInProgress(EventIds.ValueChanged);
			try
			{
				this.valueChangedHandler(this, e); 
			}
			finally
			{
				this.EventManager.DecrementInProgress(EventIds.ValueChanged);
			}
        }

        /// <summary> 
        /// Fires the <see cref="InvalidOperation">InvalidOperation</see> event
        /// </summary>
        /// <param name="e">event arguments</param>
        protected virtual void OnInvalidOperation(InvalidOperationEventArgs e)
        {
            if (this.invalidOperationHandler == null)
                return;

			if (!this.EventManager.CanFireEvent(EventIds.InvalidOperation))
				return;

			this.EventManager.IncrementInProgress(EventIds.InvalidOperation);
			try
			{
				invalidOperationHandler(this, e); 
			}
			finally
			{
				this.EventManager.DecrementInProgress(EventIds.InvalidOperation);
			}
        }

        /// <summary> 
        /// Fires the <see cref="InvalidChar">InvalidChar</see> event
        /// </summary>
        /// <param name="e">event arguments</param>
        protected virtual void OnInvalidChar(InvalidCharEventArgs e)
        {
            if (this.invalidCharHandler == null)
                return;

			if (!this.EventManager.CanFireEvent(EventIds.InvalidChar))
				return;

			this.EventManager.IncrementInProgress(EventIds.InvalidChar);
			try
			{
				invalidCharHandler(this, e); 
			}
			finally
			{
				this.EventManager.DecrementInProgress(EventIds.InvalidChar);
			}
        }

        /// <summary> 
        /// Fires the <see cref="MaskChanged">MaskChanged</see> event
        /// </summary>
        /// <param name="e">event arguments</param>
        protected virtual void OnMaskChanged(MaskChangedEventArgs e)
        {
            if (this.maskChangedHandler == null)
                return;

			if (!this.EventManager.CanFireEvent(EventIds.MaskChanged))
				return;

			this.EventManager.IncrementInProgress(EventIds.MaskChanged);
			try
			{
				maskChangedHandler(this, e); 
			}
			finally
			{
				this.EventManager.DecrementInProgress(EventIds.MaskChanged);
			}
        }

        /// <summary> 
        /// Fires the <see cref="DataTypeChanged">DataTypeChanged</see> event
        /// </summary>
        /// <param name="e">event arguments</param>
        protected virtual void OnDataTypeChanged(DataTypeChangedEventArgs e)
        {
            if (this.dataTypeChangedHandler == null)
                return;

			if (!this.EventManager.CanFireEvent(EventIds.DataTypeChanged))
				return;

			this.EventManager.IncrementInProgress(EventIds.DataTypeChanged);
			try
			{
				dataTypeChangedHandler(this, e); 
			}
			finally
			{
				this.EventManager.DecrementInProgress(EventIds.DataTypeChanged);
			}
        }
		#endregion //MaskEditor

        #region Appearance

		/// <summary>
		/// The appearances property.
		/// </summary>
		[LocalizedDescription("LD_UltraMaskedEdit_P_Appearances")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public AppearancesCollection Appearances
		{
			get 
			{
				if ( null == this.appearances )
				{
					this.appearances = new AppearancesCollection(null);

					this.appearances.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.appearances;
			}

			set 
			{
				if ( this.appearances != null )
				{
					this.appearances.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				}
					

				this.appearances = value;

				if ( this.appearances != null )
				{
					this.appearances.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				
				this.NotifyPropChange( PropertyIds.Appearances );
			}
		}

		/// <summary>
		/// Returns true if the Appearances property should be serialized.
		/// </summary>
		/// <returns></returns>
		[EditorBrowsable( EditorBrowsableState.Never )]
		protected bool ShouldSerializeAppearances( )
		{
			if ( null != this.appearances && this.appearances.Count > 0 )
				return true;

			return false;
		}
		
		/// <summary>
		/// Resets the Appearances property.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetAppearances( )
		{
			if ( null != this.appearances )
			{
				this.appearances.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				
				this.appearances = null;
			}
			
			this.ControlUIElement.Invalidate( );
		}

		/// <summary>
		/// Default appearance. This is an initialization property.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[LocalizedDescription("LD_UltraMaskedEdit_P_Appearance")]
		public AppearanceBase Appearance
		{
			get
			{
				if (this.appearanceHolder == null)
				{
					this.appearanceHolder = new AppearanceHolder();
					
					this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				this.appearanceHolder.Collection = this.Appearances;

				return this.appearanceHolder.Appearance;
			}

			set
			{
				if ( this.appearanceHolder == null || !this.appearanceHolder.HasAppearance || value != this.appearanceHolder.Appearance )
				{
					if (this.appearanceHolder == null)
					{
						this.appearanceHolder = new AppearanceHolder();
						
						this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.appearanceHolder.Collection = this.Appearances;

					this.appearanceHolder.Appearance = value;

					this.NotifyPropChange( PropertyIds.Appearance );
				}
			}
		}

		/// <summary>
		/// Border itself and the literals. This is an initialization property.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[LocalizedDescription("LD_UltraMaskedEdit_P_MaskLiteralsAppearance")]
		public AppearanceBase MaskLiteralsAppearance
		{
			get
			{
				if (this.maskLiteralsAppearanceHolder == null)
				{
					this.maskLiteralsAppearanceHolder = new AppearanceHolder();
					
					this.maskLiteralsAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				this.maskLiteralsAppearanceHolder.Collection = this.Appearances;

				return this.maskLiteralsAppearanceHolder.Appearance;
			}

			set
			{
				if ( this.maskLiteralsAppearanceHolder == null || !this.maskLiteralsAppearanceHolder.HasAppearance || value != this.maskLiteralsAppearanceHolder.Appearance )
				{
					if (this.maskLiteralsAppearanceHolder == null)
					{
						this.maskLiteralsAppearanceHolder = new AppearanceHolder();
						
						this.maskLiteralsAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.maskLiteralsAppearanceHolder.Collection = this.Appearances;

					this.maskLiteralsAppearanceHolder.Appearance = value;

					this.NotifyPropChange( PropertyIds.MaskLiteralsAppearance );
				}
			}
		}

		/// <summary>
		/// Indicates if the appearance has been allocated.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool HasMaskLiteralsAppearance
        { 
            get { return this.maskLiteralsAppearanceHolder != null && this.maskLiteralsAppearanceHolder.HasAppearance; }
        }

		/// <summary>
		/// Returns true if the MaskLiteralsAppearance should be serialized.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public bool ShouldSerializeMaskLiteralsAppearance( )
		{
			return this.HasMaskLiteralsAppearance && this.maskLiteralsAppearanceHolder.ShouldSerialize( );
		}

		/// <summary>
		/// Resets the MaskLiteralsAppearance property.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetMaskLiteralsAppearance( )
		{
			if ( this.HasMaskLiteralsAppearance )
			{
				this.maskLiteralsAppearanceHolder.Reset( );

				this.ControlUIElement.Invalidate( );
				this.NotifyPropChange( PropertyIds.MaskLiteralsAppearance );

				this.SetIdealHeight( );
			}
		}

		/// <summary>
		/// Prompt characters appearance. This is an initialization property.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[LocalizedDescription("LD_UltraMaskedEdit_P_PromptCharacterAppearance")]
		public AppearanceBase PromptCharacterAppearance
		{
			get
			{
				if (this.promptCharacterAppearanceHolder == null)
				{
					this.promptCharacterAppearanceHolder = new AppearanceHolder();
					
					this.promptCharacterAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				this.promptCharacterAppearanceHolder.Collection = this.Appearances;

				return this.promptCharacterAppearanceHolder.Appearance;
			}

			set
			{
				if ( this.promptCharacterAppearanceHolder == null || !this.promptCharacterAppearanceHolder.HasAppearance || value != this.promptCharacterAppearanceHolder.Appearance )
				{
					if (this.promptCharacterAppearanceHolder == null)
					{
						this.promptCharacterAppearanceHolder = new AppearanceHolder();
						
						this.promptCharacterAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.promptCharacterAppearanceHolder.Collection = this.Appearances;

					this.promptCharacterAppearanceHolder.Appearance = value;

					this.NotifyPropChange( PropertyIds.PromptCharacterAppearance );
				}
			}
		}

		/// <summary>
		/// Indicates if the appearance has been allocated.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool HasPromptCharacterAppearance
        { 
			get { return this.promptCharacterAppearanceHolder != null && this.promptCharacterAppearanceHolder.HasAppearance; }
		}

		/// <summary>
		/// Returns true if the PromptCharacterAppearance should be serialized.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public bool ShouldSerializePromptCharacterAppearance( )
		{
			return this.HasPromptCharacterAppearance && this.promptCharacterAppearanceHolder.ShouldSerialize( );
		}

		/// <summary>
		/// Resets the PromptCharacterAppearance property.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetPromptCharacterAppearance( )
		{
			if ( this.HasPromptCharacterAppearance )
			{
				this.promptCharacterAppearanceHolder.Reset( );

				this.ControlUIElement.Invalidate( );
				this.NotifyPropChange( PropertyIds.PromptCharacterAppearance );

				this.SetIdealHeight( );
			}
		}

		/// <summary>
		/// Indicates if the appearance has been allocated.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool HasAppearance
		{ 
			get { return this.appearanceHolder != null && this.appearanceHolder.HasAppearance; }
		}

		/// <summary>
		/// Returns true if Appearance should be serialized.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool ShouldSerializeAppearance()
		{
			return this.HasAppearance && this.appearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Resets the Appearance property.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetAppearance()
		{
			if ( this.HasAppearance )
			{
				this.appearanceHolder.Reset();

				this.ControlUIElement.Invalidate();
				this.NotifyPropChange(PropertyIds.Appearance );
				
				this.SetIdealHeight();
			}
		}

		/// <summary>
		/// Returns true if any of the UltraMaskedEdit's properties have been
		/// allocated.
		/// </summary>
		public bool ShouldSerialize()
		{
			return ( this.ShouldSerializeAppearance()
				|| this.ShouldSerializeMaskLiteralsAppearance()
				|| this.ShouldSerializePromptCharacterAppearance()
				|| this.ShouldSerializeBorderStyle()
				|| this.ShouldSerializeClipMode()
				|| this.ShouldSerializeDataMode()
				|| this.ShouldSerializeDisplayMode()
				|| this.ShouldSerializeEditAs()
				|| this.ShouldSerializePadChar()
				|| this.ShouldSerializePromptChar()
				|| this.ShouldSerializePromptChar()
				|| this.ShouldSerializeSelectedTextBackColor()
				|| this.ShouldSerializeSelectedTextForeColor()
				);
		}

		/// <summary>
		/// Resets a group of properties:
		/// 2. Appearances:	Appearance
		///                 MaskLiteralsAppearance
		///                 PromptCharacterAppearance
		/// 4. Behavior:	BorderStyle
		/// 6. Mask related : ClipMode,
		///                   DataMode,
		///                   DisplayMode,
		///                   EditAs,
		///                   InputMask,
		///                   PadChar,
		///                   PromptChar
		/// 7. Appearance:   SelectedTextBackColor
		///                  SelectedTextForeColor
		/// </summary>
		public void Reset()
		{
			this.ResetAppearance();
			this.ResetMaskLiteralsAppearance();
			this.ResetPromptCharacterAppearance();
			
			this.ResetBorderStyle();

			this.ResetClipMode();
			this.ResetDataMode();
			this.ResetDisplayMode();
			this.ResetEditAs();
			this.ResetInputMask();
			this.ResetPadChar();
			this.ResetPromptChar();

			this.ResetSelectedTextBackColor();
			this.ResetSelectedTextForeColor();
		}

		/// <summary>
		/// Returns the appearance of the control
		/// </summary>
		/// <param name="appData">AppearanceData Reference</param>
		/// <param name="requestedProps">AppearancePropFlags Reference</param>		
        /// <remarks>
		/// Occurs whenever a paint is requested and returns the appropriate 
        /// control appearance object.
        /// </remarks>
        public void ResolveAppearance(ref AppearanceData appData, 
			ref AppearancePropFlags requestedProps )
		{
			if ( this.HasAppearance )
			{
				// The assigned appearance is merged first. The defaults below fill only what it
				// left unset, and the method stops early once nothing remains requested.
				this.Appearance.MergeData( ref appData, ref requestedProps );

				if ( requestedProps == 0 )
					return;
			}

			if ( requestedProps == 0 )
				return;
        
			if ( 0 != ( requestedProps & AppearancePropFlags.ForeColor ) &&
				!appData.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) )
			{
				appData.ForeColor = this.ForeColor;
				requestedProps = requestedProps & ~AppearancePropFlags.ForeColor;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.BackColor ) &&
				!appData.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
			{
				// A read-only or disabled control gets the system Control color unless an
				// appearance sets BackColor.
				if ( this.ReadOnly || !this.Enabled )
					appData.BackColor = System.Drawing.SystemColors.Control;
				else
					appData.BackColor = this.BackColor;
				
				requestedProps = requestedProps & ~AppearancePropFlags.BackColor;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.BackColorDisabled ) &&
				!appData.HasPropertyBeenSet( AppearancePropFlags.BackColorDisabled ) )
			{
				appData.BackColorDisabled = System.Drawing.SystemColors.Control;
				requestedProps = requestedProps & ~AppearancePropFlags.BackColorDisabled;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.BorderColor ) &&
				!appData.HasPropertyBeenSet( AppearancePropFlags.BorderColor ) )
			{
				appData.BorderColor = System.Drawing.SystemColors.WindowFrame;
				requestedProps = requestedProps & ~AppearancePropFlags.BorderColor;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.BorderColor3DBase ) &&
				!appData.HasPropertyBeenSet( AppearancePropFlags.BorderColor3DBase ) )
			{
				appData.BorderColor3DBase = System.Drawing.SystemColors.Control;
				requestedProps = requestedProps & ~AppearancePropFlags.BorderColor3DBase;
			}

			// Full opacity is applied only when no alpha was set and the current value is zero.
			// XOR is used to clear the bit because it is known to be set at this point.
			if ( 0 != ( requestedProps & AppearancePropFlags.AlphaLevel ) &&
				!appData.HasPropertyBeenSet( AppearancePropFlags.AlphaLevel ) &&
				0 == appData.AlphaLevel)
			{
				appData.AlphaLevel = (short)255;
				requestedProps ^= AppearancePropFlags.AlphaLevel; 
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.ImageHAlign ) &&
				!appData.HasPropertyBeenSet( AppearancePropFlags.ImageHAlign ) )
			{
				appData.ImageHAlign = HAlign.Left;
				requestedProps ^= AppearancePropFlags.ImageHAlign;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.ImageVAlign ) &&
				!appData.HasPropertyBeenSet( AppearancePropFlags.ImageVAlign ) )
			{
				appData.ImageVAlign = VAlign.Middle;
				requestedProps ^= AppearancePropFlags.ImageVAlign;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.TextHAlign ) &&
				!appData.HasPropertyBeenSet( AppearancePropFlags.TextHAlign ) )
			{
				appData.TextHAlign = HAlign.Left;
				requestedProps ^= AppearancePropFlags.TextHAlign;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.TextVAlign ) &&
				!appData.HasPropertyBeenSet( AppearancePropFlags.TextVAlign ) )
			{
				appData.TextVAlign = VAlign.Top;
				requestedProps ^= AppearancePropFlags.TextVAlign;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.ImageBackgroundStyle ) &&
				!appData.HasPropertyBeenSet( AppearancePropFlags.ImageBackgroundStyle ) )
			{
				appData.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered;
				requestedProps ^= AppearancePropFlags.ImageBackgroundStyle;
			}
        }

        #endregion //Appearance

		#region Embeddable ComboBox

		/// <summary>
		/// Determines the spin button display style. Default setting is None.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraMaskedEdit_P_SpinButtonDisplayStyle")]
		public SpinButtonDisplayStyle SpinButtonDisplayStyle
		{
			get 
			{ 
				return this.MaskEditor.SpinButtonDisplayStyle;
			}
			set
			{
				this.MaskEditor.SpinButtonDisplayStyle = value;
				// Settings applied to the internal editor are copied to the external clone only if
				// that clone already exists. The Editor getter does not create a new one here.
				if ( null != this.externalEditor )
					((EditorWithMask)this.Editor).SpinButtonDisplayStyle = value;

				if ( null != this.UIElement )
					this.UIElement.DirtyChildElements( );

				this.NotifyPropChange( PropertyIds.SpinButtonDisplayStyle );
			}
		}

		/// <summary>
		/// Determines the style the spin button is displayed in.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraMaskedEdit_P_SpinButtonStyle")]
		public UIElementButtonStyle SpinButtonStyle
		{
			get
			{
				return this.spinButtonStyle;
			}
			set
			{
				if ( value != this.spinButtonStyle )
				{
					this.spinButtonStyle = value;
					if (this.UIElement != null)
						this.UIElement.DirtyChildElements();

					this.NotifyPropChange( PropertyIds.SpinButtonStyle );
				}
			}
		}


		/// <summary>
		/// Returns true if the SpinButtonStyle should be serialized.
		/// </summary>
		public bool ShouldSerializeSpinButtonStyle()
		{
			return UIElementButtonStyle.Button != this.SpinButtonStyle;
		}

		/// <summary>
		/// Resets the SpinButtonStyle property.
		/// </summary>
		public void ResetSpinButtonStyle()
		{
			this.SpinButtonStyle = UIElementButtonStyle.Button;
		}

		
		/// <summary>
		/// Returns true if the SpinButtonDisplayStyle should be serialized.
		/// </summary>
		public bool ShouldSerializeSpinButtonDisplayStyle()
		{
			return SpinButtonDisplayStyle.None != this.SpinButtonDisplayStyle;
		}
		/// <summary>
		/// Resets the SpinButtonDisplayStyle property.
		/// </summary>
		public void ResetSpinButtonDisplayStyle()
		{
			this.SpinButtonDisplayStyle = SpinButtonDisplayStyle.None;
		}

		/// <summary>
		/// Determines the display style of the embeddable editor. Default setting is 'Standard.'
		/// </summary>
		[LocalizedDescription("LD_UltraMaskedEdit_P_DisplayStyle")]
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

					if (this.UIElement != null)
					{
						this.SetIdealHeight();
						this.UIElement.DirtyChildElements();
					}

					this.NotifyPropChange( PropertyIds.DisplayStyle );
				}
			}
		
		}
		/// <summary>
		/// Returns true if DisplayStyle property should be serialized.
		/// </summary>
		public bool ShouldSerializeDisplayStyle()
		{
			return EmbeddableElementDisplayStyle.Standard != this.displayStyle;
		}
		/// <summary>
		/// Resets the DisplayStyle property.
		/// </summary>
		public void ResetDisplayStyle()
		{
			this.DisplayStyle = EmbeddableElementDisplayStyle.Standard;
		}
		#endregion //Embeddable ComboBox

		#region UIStyle

		#region BorderStyle

		/// <summary>
		/// Determines the style of the border. The default border style depends upon
		/// whether the current operating system theme supports themed controls.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraMaskedEdit_P_BorderStyle")]
		public UIElementBorderStyle BorderStyle
		{
			get { return this.borderStyle; }
			set
			{
				if ( !Enum.IsDefined( typeof( UIElementBorderStyle ), value ) )
					throw new System.ComponentModel.InvalidEnumArgumentException( SR.GetString("LER_Exception_28"),
						(int)value, typeof( UIElementBorderStyle ) );

				if ( value != this.borderStyle )
				{
					this.borderStyle = value;
					this.SetIdealHeight();

					if (this.UIElement != null)
						this.UIElement.DirtyChildElements();

					this.NotifyPropChange( PropertyIds.BorderStyle );
				}
			}
		}

		internal UIElementBorderStyle BorderStyleResolved
		{
			get
			{
				// Default resolves to a solid border when themes are active and to an inset border
				// otherwise. The serialized value remains Default.
				if ( this.BorderStyle == UIElementBorderStyle.Default )
				{
					if (this.ThemesBeingUsed)
						return UIElementBorderStyle.Solid;
					else
						return UIElementBorderStyle.Inset; 
				}

				return this.BorderStyle;
			}
		}

		/// <summary>
		/// Returns true if the BorderStyle should be serialized.
		/// </summary>
		public bool ShouldSerializeBorderStyle()
		{
			return UIElementBorderStyle.Default != this.borderStyle;
		}

		/// <summary>
		/// Resets the BorderStyle property.
		/// </summary>
		public void ResetBorderStyle()
		{
			this.borderStyle = UIElementBorderStyle.Default;
		}
		#endregion //BorderStyle

		#endregion //UIStyle

		#region Mask related

		#region EditAs

		/// <summary>
		/// Determines the how the text in the control will be formatted, when the focus isn't in 
		/// the control.  The default settings of this property is EditAsType.AutoSense, where the
		/// control will convert the input into the text based on the value of the Value property
		/// when the Value property is set.
		/// </summary>
		[LocalizedCategory("LC_Mask related")]
		[LocalizedDescription("LD_UltraMaskedEdit_P_EditAs")]
		public EditAsType EditAs
		{
			get { return this.editAs; }
			set 
			{ 
				if ( !Enum.IsDefined( typeof( EditAsType ), value ) )
					throw new System.ComponentModel.InvalidEnumArgumentException( SR.GetString("LER_Exception_27"),
						(int)value, typeof( EditAsType ) );

				if ( value == this.editAs )
					return;

				// if specifying anything but UseSpecifiedMask or AutoSense, need to make sure the mask is
				// compatible (if specified)
				if ( EditAsType.UseSpecifiedMask != value && EditAsType.AutoSense != value &&
					this.InputMask != null && !string.Empty.Equals( this.InputMask ) &&
					!this.IsMaskValidForEditAsType( value, this.InputMask ) )
					throw new System.ArgumentException( SR.GetString( "LER_ArgumentException1", value, this.InputMask ) );

				this.editAs = value;
				
				// Paint element should also be dirtied since the text
				// might be changed by this.
				this.UIElement.DirtyChildElements();

				this.OnMaskChanged( new MaskChangedEventArgs( this.ResolvedInputMask ) );

				this.NotifyPropChange( PropertyIds.EditAs );
			}
		}
		/// <summary>
		/// Returns EventManager for this control.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public EventManager EventManager
		{
			get
			{
				if (this.eventManager == null)
				{
					this.eventManager = new EventManager(this);
				}
				return this.eventManager;
			}
		}

		/// <summary>
		/// Returns true if the EditAs should be serialized.
		/// </summary>
		public bool ShouldSerializeEditAs()
		{
			return EditAsType.AutoSense != this.editAs;
		}

		/// <summary>
		/// Resets the EditAs property.
		/// </summary>
		public void ResetEditAs()
		{
			this.editAs = EditAsType.AutoSense;
		}
		#endregion //EditAs

		#region Mask

		/// <summary>
		/// Determines the string mask that determines how the control works
		/// </summary>
		[LocalizedCategory("LC_Mask related")]
		[LocalizedDescription("LD_UltraMaskedEdit_P_InputMask")]
		[RefreshProperties(RefreshProperties.All)]
		public string InputMask
		{
			get
			{
				return this.inputMask;
			}
			set
			{
				if ( !string.Equals( value, this.inputMask ) )
				{	
					// if specifying anything but UseSpecifiedMask or AutoSense, need to make sure the mask is
					// compatible (if specified)
					if ( value != null &&
						!string.Empty.Equals( value ) &&
						EditAsType.UseSpecifiedMask != this.EditAs &&
						EditAsType.AutoSense != this.EditAs &&
						!this.IsMaskValidForEditAsType( this.EditAs, value ) )
						throw new System.ArgumentException( SR.GetString( "LER_ArgumentException2", value, this.EditAs ) );
            
					this.inputMask = value;

					// A non-empty mask moves AutoSense to UseSpecifiedMask, so later Value
					// assignments stop replacing the data type. Clearing the mask does not switch
					// the mode back.
					if (this.inputMask != null && !string.Empty.Equals(this.inputMask))
					{
						if ( this.editAs == EditAsType.AutoSense )
						{
							this.editAs = EditAsType.UseSpecifiedMask;

							this.NotifyPropChange( PropertyIds.EditAs );
						}
					}

					if ( null != this.UIElement )
					{
						// We need to dirty even the clientarea so that the area not covered
						// by the embedabble element repaints.
						// 
						this.UIElement.DirtyChildElements();

						// We need to rearrange the child embeddable elements.
						// 
						this.UIElement.VerifyChildElements( true );
					}

					this.OnMaskChanged( new MaskChangedEventArgs( this.ResolvedInputMask ) );

					this.NotifyPropChange( PropertyIds.InputMask );
				}
			}
		}

		/// <summary>
		/// Returns true if the InputMask should be serialized.
		/// </summary>
		public bool ShouldSerializeInputMask()
		{
			return this.InputMask != null && !string.Empty.Equals( this.inputMask );
		}

		/// <summary>
		/// Resets the InputMask property.
		/// </summary>
		public void ResetInputMask()
		{
			this.inputMask = null;
		}

		#endregion //Mask

        /// <summary>
        /// CultureInfo (applies to the Table.Locale property)
        /// </summary>
        [Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CultureInfo CultureInfo
        {
            get
            {
                if (this.cultureInfo == null)
                    return CultureInfo.CurrentCulture;

                return this.cultureInfo;
            }
            set
            {
                if (value != this.cultureInfo)
                {
					this.cultureInfo = value;

					// This dereference assumes the element already exists.
					this.UIElement.DirtyChildElements();
                }
            }
        }

        /// <summary>
        /// Returns the text of the control in the specified mask mode, which
        /// determines whether literals and prompt characters are included.
        /// </summary>
        /// <param name="maskMode">MaskMode</param>
        /// <returns></returns>
        public string GetText(MaskMode maskMode)
        {
            return this.MaskEditor.GetText(maskMode);
        }

		internal bool IsTextModified
		{ get { return this.textModifiedFlag;} }
        /// <summary>
        /// Gets or sets the text in display mode of the control
        /// </summary>
        public override string Text
        {
			// Since we store the text that was set we can return that
			// as long as the text hasn't been modified.
            get 
            {
				// Text set through the setter is returned as it was given until the user edits.
				// This avoids reformatting it through the mask. After an edit, the text comes from
				// the editor in DataMode.
				if (!this.IsTextModified && this.origText != null)
					return origText;

                try
                {
                    return this.GetText(this.DataMode);
                }
                catch(System.Exception)
                {
					// If the editor cannot produce text, fall back to the last assigned text, then
					// to an empty string.
					if (this.origText != null)
						return this.origText;
				}

				return "";
            }
			set
            {
                try
				{
					// Setting Text discards any stored Value, so Revert and Value no longer return
					// the earlier data.
					this.origText = value;
					this.origData = null;
					this.textModifiedFlag = false;

                    // reset so it selects and causes data to be reset
                    this.selectAllInGotFocus = true;
                    // Exceptions from applying text to the mask are swallowed. origText has
                    // already been stored, so the getter still returns it.
                    this.MaskEditor.SetText(value);
                }
                catch(System.Exception)
                {
                }
            }
        }

        /// <summary>
        /// Puts a backslash before each character. A string of length n becomes length 2n, so "12"
        /// becomes "\1\2". The builder's initial capacity is only a hint and grows as needed.
        /// </summary>
        internal static string AddSlashes(string str)
        {
            System.Text.StringBuilder scb = new StringBuilder(1 + str.Length);

            for (int i = 0, len = str.Length; i < len; i++)
            {
                scb.Append('\\');
                scb.Append(str[i]);
            }

            return scb.ToString();
        }

        /// <summary>
        /// Works out the mask actually in force. An explicit InputMask always wins. Otherwise
        /// UseSpecifiedMask builds a mask from the stored value, and date/time types fall back to
        /// culture-specific default masks. With no mask and no date-type match, the result is null
        /// or empty.
        /// </summary>
        internal string ResolvedInputMask
        {
            get
            {
                string maskText = this.InputMask;

                // Fill in mask if in AutoSense mode
                if ( maskText == null || maskText.Length == 0 )
                {
                    if ( EditAsType.UseSpecifiedMask == this.EditAs && this.origData != null )
                    {
                        // Every character of the value becomes an escaped literal. For example, a
                        // stored "AB" yields the mask "\A\B", so the value is shown as fixed text.
                        maskText = AddSlashes(this.origData.ToString());
                    }

                    EditAsType editAs = this.EditAs;

                    // In AutoSense mode, the type sensed from the last Value assignment decides
                    // which default mask to use.
                    if ( EditAsType.AutoSense == this.EditAs &&
                        EditAsType.AutoSense != this.cachedAutoSensedType )
                    {
                        editAs = this.cachedAutoSensedType;
                    }

                    if (EditAsType.Date == editAs)
                        maskText = this.MaskEditor.CalcDefaultDateMask( this.CultureInfo );
                    else if (EditAsType.Time == editAs)
                        maskText = this.MaskEditor.CalcDefaultTimeMask( this.CultureInfo );
                    else if (EditAsType.DateTime == editAs)
                        maskText = this.MaskEditor.CalcDefaultDateMask( this.CultureInfo ) + " " + this.MaskEditor.CalcDefaultTimeMask( this.CultureInfo );
                }

                return maskText;
            }
        }

        /// <summary>
        /// Returns false for the two modes that have no fixed data type. The EditAs and InputMask
        /// setters exclude those modes before calling, so a false from here there always means the
        /// mask and the type are incompatible.
        /// </summary>
        internal bool IsMaskValidForEditAsType( EditAsType editAs, string mask )
        {
            if ( EditAsType.AutoSense == editAs || EditAsType.UseSpecifiedMask == editAs )
                return false;

            Type dataType = this.GetDataTypeFor( editAs );
            return EditorWithMask.IsMaskValidForDataType( dataType, mask, this.CultureInfo );
        }

        /// <summary>
        /// Maps a CLR value to an EditAs type. It returns false, with editAs left as
        /// UseSpecifiedMask, for null and for any type not listed, such as float or bool. Callers
        /// then treat the data as a string.
        /// </summary>
        internal bool AutoSense( object data, out EditAsType editAs )
        {
            editAs = EditAsType.UseSpecifiedMask;

            if ( data == null )
                return false;

            if (data is DateTime)
            {
                editAs = EditAsType.Date;
                DateTime date = (DateTime)data;
                // A DateTime at exactly midnight is sensed as Date. Any nonzero time of day makes
                // it DateTime, so the time part gets a mask too.
                if (date.Date != date)
                    editAs = EditAsType.DateTime;
            }
            else if (data is short || data is ushort)
                editAs = EditAsType.Integer;
            else if (data is int || data is uint)
                editAs = EditAsType.Integer;
            else if (data is long || data is ulong)
                editAs = EditAsType.Long;
            else if (data is byte || data is sbyte)
                editAs = EditAsType.Integer;
            else if (data is decimal)
                editAs = EditAsType.Currency;
            else if (data is string)
                editAs = EditAsType.String;
            else if (data is double)
                editAs = EditAsType.Double;
            else
                return false;

            return true;
        }

        internal object GetValue()
        {
            object value = this.origData;

            return value;
        }

        /// <summary>
        /// Returns the stored value converted to the type the current EditAs expects, when
        /// Convert.ChangeType can do it. If conversion fails, the value comes back unchanged.
        /// </summary>
        internal object GetOriginalValue()
        {
        	if (this.origData != null)
			{
				// The origData is sometimes not the same type as the data type that
				// we expect. For example, if the user entered a decimal in a currency
				// mask, the data stored in origData will be still of string type
				// whereas the data type we expect is of decimal type.
				// 
				System.Type expectedType = this.GetDataType();
				if ( origData.GetType( ) != expectedType )
				{
					try
					{
						object convertedVal = System.Convert.ChangeType( origData, expectedType );
						if ( null != convertedVal )
							return convertedVal;
					}
					catch { }
				}
			}

			return this.origData;
		}

        /// <summary>
        /// Gets the default mask for an EditAsType
        /// </summary>
        /// <param name="editAs">EditAsType</param>
        /// <returns></returns>
        internal string GetMaskForEditAsType(EditAsType editAs)
        {
            string maskText = null;
            if (EditAsType.Date == editAs)
                maskText = this.MaskEditor.CalcDefaultDateMask( this.CultureInfo );
            else if (EditAsType.Time == editAs)
                maskText = this.MaskEditor.CalcDefaultTimeMask( this.CultureInfo );
            else if (EditAsType.DateTime == editAs)
                maskText = this.MaskEditor.CalcDefaultDateMask( this.CultureInfo ) + " " + this.MaskEditor.CalcDefaultTimeMask( this.CultureInfo );
            else
            {
                Type dataType = this.GetDataTypeFor( editAs );
                maskText = this.MaskEditor.GetMaskForType( dataType, this.CultureInfo );
            }

            return maskText;
        }

        /// <summary>
        /// Date, Time and DateTime all share DateTime. UseSpecifiedMask and AutoSense return null,
        /// so callers must not pass those here.
        /// </summary>
        private Type GetDataTypeFor( EditAsType editAs )
        {
            switch ( editAs )
            {
                case EditAsType.Currency:
                    return typeof(decimal);
                case EditAsType.Date:
                case EditAsType.DateTime:
                case EditAsType.Time:
                    return typeof(DateTime);
                case EditAsType.Double:
                    return typeof(double);
                case EditAsType.Integer:
                    return typeof(int);
                case EditAsType.String:
                    return typeof(string);
                case EditAsType.Long:
                    return typeof( long );
            }

            return null;
        }

        /// <summary>
        /// Data type for the current mode. UseSpecifiedMask is always string. AutoSense prefers the
        /// type captured on the last Value set, then a type sensed from the stored value, then
        /// string.
        /// </summary>
        internal Type GetDataType()
        {
            if (EditAsType.UseSpecifiedMask == this.EditAs)
                return typeof(string);
            else if ( EditAsType.AutoSense == this.EditAs )
            {
                if ( null != this.currentDataType )
                    return this.currentDataType;

                if ( this.AutoSense( this.origData, out EditAsType autoSenseEditType ) )
                    return this.GetDataTypeFor( autoSenseEditType );

                return typeof(string);
            }
            else
                return GetDataTypeFor( this.EditAs );
        }

        /// <summary>
        /// value (related to Value property)
        /// </summary>
        [Bindable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public object Value
        {
            get
            {				
				// Since we store the value that was set with the Value
				// property we can return that -- as long as the value hasn't been modified.
				//
				if (!this.IsTextModified && this.origData != null)
					return this.origData;

                object retVal;
                try
                {
                    retVal = this.MaskEditor.Value;
                }
                catch (System.Exception)
                {
                    // If the editor cannot parse the text, the last assigned value is returned.
                    // When there is none, DBNull is returned rather than null.
                    retVal = this.GetOriginalValue();
                    if (retVal == null)
                        retVal = DBNull.Value;
                }
                return retVal;
            }
            set 
            { 
                // Stored before the editor is updated so that the text-changed handler and mask
                // resolution already see the new value.
                this.origData = value;

				// Since we are explicitly setting the value,
				// consider the text as not modified.
				this.textModifiedFlag = false;

                // select all the next time we get the focus
                this.selectAllInGotFocus = true;

                this.MaskEditor.Value = value;

                EditAsType newEditType;

                // Only AutoSense adapts to the assigned value. The sensed type and the cached
                // EditAs type drive GetDataType and ResolvedInputMask afterward.
                if ((EditAsType.AutoSense == this.EditAs)
                    && this.AutoSense(this.origData, out newEditType))
                {
                    this.currentDataType = this.origData.GetType();
                    this.cachedAutoSensedType = newEditType;
                    string maskText = null;
                    // For DateTime the type-based mask is skipped, so the combined date-and-time
                    // mask from GetMaskForEditAsType is used instead.
                    if ( EditAsType.DateTime != newEditType )
                        maskText = this.MaskEditor.GetMaskForType( this.currentDataType, this.CultureInfo );

                    if (maskText == null || maskText.Length <= 0)
                        maskText = this.GetMaskForEditAsType(newEditType);

					this.OnDataTypeChanged( new DataTypeChangedEventArgs(this.currentDataType, newEditType, maskText ) );
                    
                }
            }
        }

        /// <summary>
        /// Determines whether a null value (Nothing, DBNull) should be considered valid.
        /// </summary>
        [LocalizedCategory("LC_Behavior")]
        [LocalizedDescription("LDR_Nullable")]
        public bool Nullable
        {
            get { return this.nullable; }
            set
            {
                if (value != this.nullable)
                {
                    this.nullable = value;
                    this.NotifyPropChange( PropertyIds.Nullable );
                }
            }
        }

        /// <summary>
        /// Returns true if the Nullable property should be serialized (now used for the shadow bit).
        /// </summary>
        protected bool ShouldSerializeNullable()
        {
            return !this.nullable;
        }

        /// <summary>
        /// Resets the Nullable property.
        /// </summary>
        public void ResetNullable()
        {
            this.nullable = true;
        }

        /// <summary>
        /// Returns or sets a text that is displayed in the editor when the editor does not have any focus
        /// and the value of the editor is null value.
        /// </summary>
        [LocalizedCategory("LC_Behavior")]
        [LocalizedDescription("LDR_NullText")]        
        public string NullText
        {
            get
            {
                return this.nullText;
            }
            set
            {
                if ( this.nullText != value )
                {
					this.nullText = value;

                    if ( null != this.UIElement )
						this.UIElement.DirtyChildElements( );

                    this.NotifyPropChange( PropertyIds.NullText );
                }
            }
        }        

        /// <summary>
        /// character which denotes a prompt
        /// </summary>
        [LocalizedCategory("LC_Mask related")]
        [LocalizedDescription("LD_UltraMaskedEdit_P_PromptChar")]
        public char PromptChar
        {
            get { return this.promptChar; }
            set 
            {
                if ( value == this.promptChar )
                    return;

                // A NUL prompt is replaced by the pad-char default (a space) instead of being
                // rejected. PadChar, by contrast, throws on NUL.
                if ( value == 0 )
                    value = UltraMaskedEdit.DEFAULT_PAD_CHAR;

                // Backspace, tab and the character with code 0x13 are refused because they could
                // not be shown as a prompt position.
                if ( "\b\t\x0013".IndexOf(value) >= 0 )
                    throw new System.Exception( SR.GetString("LE_V2_Exception_39") );

                this.promptChar = value;

				// Paint element should also be dirtied since the text
				// might be changed by this.
				this.UIElement.DirtyChildElements();

                this.NotifyPropChange( PropertyIds.PromptChar );
            }
        }        

		/// <summary>
		/// Returns true if the NullText should be serialized.
		/// </summary>
		public bool ShouldSerializeNullText()
		{
			return null != this.nullText;
		}

		/// <summary>
		/// Resets the NullText property.
		/// </summary>
		public void ResetNullText()
		{
			this.NullText = null;
		}
		
		/// <summary>
		/// Returns true if the PromptChar should be serialized.
		/// </summary>
		public bool ShouldSerializePromptChar()
		{
			return UltraMaskedEdit.DEFAULT_PROMPT_CHAR != this.promptChar;
		}
		
		/// <summary>
		/// Resets the PromptChar property.
		/// </summary>
		public void ResetPromptChar()
		{
			this.promptChar = UltraMaskedEdit.DEFAULT_PROMPT_CHAR;
		}

		/// <summary>
		/// This determines the backcolor of the section of text in the control that
		/// has been selected.
		/// </summary>
		[LocalizedDescription("LD_UltraMaskedEdit_P_SelectedTextBackColor")]
		[LocalizedCategory("LC_Appearance")]
		public Color SelectedTextBackColor
		{
			get
			{
				return this.MaskEditor.SelectedTextBackColor;
			}
			set
			{
				this.MaskEditor.SelectedTextBackColor = value;

				if ( null != this.externalEditor )
					((EditorWithMask)this.Editor).SelectedTextBackColor = value;
			}
		}

		/// <summary>
		/// Returns true if the SelectedTextBackColor property should be serialized.
		/// </summary>
		public bool ShouldSerializeSelectedTextBackColor()
		{
			return SystemColors.Highlight != this.SelectedTextBackColor;
		}
		/// <summary>
		/// Resets the SelectedTextBackColor property.
		/// </summary>
		public void ResetSelectedTextBackColor()
		{
			this.SelectedTextBackColor = SystemColors.Highlight;
		}

		/// <summary>
		/// This determines the fore color of the section of text in the control that
		/// has been selected.
		/// </summary>
		[LocalizedDescription("LD_UltraMaskedEdit_P_SelectedTextForeColor")]
		[LocalizedCategory("LC_Appearance")]
		public Color SelectedTextForeColor
		{
			get
			{
				return this.MaskEditor.SelectedTextForeColor;
			}
			set
			{
				this.MaskEditor.SelectedTextForeColor = value;

				if ( null != this.externalEditor )
					((EditorWithMask)this.Editor).SelectedTextForeColor = value;
			}
		}

		/// <summary>
		/// Returns true if the SelectedTextForeColor property should be serialized.
		/// </summary>
		public bool ShouldSerializeSelectedTextForeColor()
		{
			return SystemColors.HighlightText != this.SelectedTextForeColor;
		}

		/// <summary>
		/// Resets the SelectedTextForeColor property.
		/// </summary>
		public void ResetSelectedTextForeColor()
		{
			this.SelectedTextForeColor = SystemColors.HighlightText;
		}

		/// <summary>
		/// Character used to fill in areas where there is empty space and literals/prompts do not exist
		/// </summary>
		[TypeConverter(typeof(CharTypeConverter))]
		[LocalizedCategory("LC_Mask related")]
		[LocalizedDescription("LD_UltraMaskedEdit_P_PadChar")]
		public char PadChar
		{
			get { return this.padChar; }
			set 
			{
				if ( value == this.padChar )
					return;
				
				// NUL cannot pad the display, so it is rejected outright.
				if ( value == '\x0000' )
					throw new Exception( SR.GetString("LE_Exception_5") );
				
				if ( "\b\t\x0013".IndexOf(value) >= 0 )
					throw new Exception( SR.GetString("LE_Exception_6") );
				
				this.padChar = value;

				this.UIElement.DirtyChildElements();

				this.NotifyPropChange( PropertyIds.PadChar );
			}
		}

		/// <summary>
		/// Distance of all inner borders from their outer border
		/// default value is 1
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraMaskedEdit_P_Padding")]
		public int Padding
		{
			get { return this.padding; }
			set
			{
                if ( value == this.padding)
                    return;

                if ( value < 0 )
                    throw new ArgumentOutOfRangeException(SR.GetString("LER_Exception_29"), value, SR.GetString("LER_Exception_30"));

				this.padding = value;
                this.SetIdealHeight();
				this.NotifyPropChange( PropertyIds.Padding );
			}
		}

		/// <summary>
		/// Returns true if the Padding should be serialized.
		/// </summary>
		public bool ShouldSerializePadding()
		{
			return UltraMaskedEdit.DEFAULT_PADDING != this.padding;
		}
		/// <summary>
		/// Resets the Padding property.
		/// </summary>
		public void ResetPadding()
		{
			this.padding = UltraMaskedEdit.DEFAULT_PADDING;
		}

		/// <summary>
		/// Returns true if the PadChar should be serialized.
		/// </summary>
		public bool ShouldSerializePadChar()
		{
			return UltraMaskedEdit.DEFAULT_PAD_CHAR != this.padChar;
		}

		/// <summary>
		/// Resets the padding property to the default character (which is a space).
		/// </summary>
		public void ResetPadChar()
		{
			this.padChar = UltraMaskedEdit.DEFAULT_PAD_CHAR;
		}

		/// <summary>
		/// Collection of Sections that describe each unit of the mask
		/// </summary>
        /// <returns>An instance of the <see cref="Infragistics.Win.UltraWinMaskedEdit.SectionsCollection"/></returns>
        [Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public SectionsCollection Sections
        {
            get { return this.MaskEditor.Sections; }
        }

        /// <summary>
        /// Gets the displayed characters collection.
        /// </summary>
        /// <returns>An instance of the <see cref="Infragistics.Win.UltraWinMaskedEdit.DisplayCharsCollection"/> class</returns>
        [Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public DisplayCharsCollection DisplayChars
        {
            get 
            {
                // Returns null in the designer instead of building the editor's character list.
                if (this.DesignMode)
                    return null;

                return this.MaskEditor.DisplayChars; 
            }
        }

		/// <summary>
		/// Determines of the DesignMode on the base was set.
		/// </summary>
		internal bool DesignMode
		{
			get { return base.DesignMode;}
		}

		/// <summary>
		/// Determines whether control characters corresponding to the characterSet fields of the control's mask are processed as input.
		/// </summary>
		[DefaultValue( false )]
		[LocalizedDescription("LD_UltraMaskedEdit_P_ReadOnly")]
		public bool ReadOnly
		{
			get
			{
				return this.readOnly;
			}
			set
			{
				if ( this.readOnly != value )
				{
					this.readOnly = value;

					// The text is dirty because the backcolor is different
					//
					this.UIElement.DirtyChildElements();
					this.NotifyPropChange( PropertyIds.ReadOnly );
				}
			}
		}

		/// <summary>
		/// Determines the literal and prompt portions of the text to be displayed.
		/// </summary>
		[LocalizedCategory("LC_Mask related")]
		[LocalizedDescription("LD_UltraMaskedEdit_P_DisplayMode")]
		public MaskMode DisplayMode
		{
			get { return this.displayMode; }
			set 
			{
				if ( !Enum.IsDefined(typeof(MaskMode), value))
					throw new System.ComponentModel.InvalidEnumArgumentException( SR.GetString("LER_Exception_31"),
						(int)value, typeof( MaskMode ) );

				if ( value == this.displayMode )
					return;

				this.displayMode = value;

				// Paint element should also be dirtied since the text
				// might be changed by this.
				if (!this.Focused)
				{
					// While focused, the editor shows the edit text, so only the unfocused display
					// depends on DisplayMode.
					this.UIElement.DirtyChildElements();
				}

				this.NotifyPropChange( PropertyIds.DisplayMode );
			}
		}

		/// <summary>
		/// Returns true if the DisplayMode should be serialized.
		/// </summary>
		public bool ShouldSerializeDisplayMode()
		{
			return UltraMaskedEdit.DEFAULT_DISPLAY_MODE != this.displayMode;
		}

		/// <summary>
		/// Resets the DisplayMode property.
		/// </summary>
		public void ResetDisplayMode()
		{
			this.displayMode = UltraMaskedEdit.DEFAULT_DISPLAY_MODE;
		}

		/// <summary>
		/// Determines the literal and prompt portions of the text to be displayed.
		/// </summary>
		[LocalizedCategory("LC_Mask related")]
		[LocalizedDescription("LD_UltraMaskedEdit_P_DataMode")]
		public MaskMode DataMode
		{
			get { return this.dataMode; }
			set 
			{
				if (!Enum.IsDefined(typeof(MaskMode), value))
					throw new System.ComponentModel.InvalidEnumArgumentException( SR.GetString("LER_Exception_32"),
						(int)value, typeof( MaskMode ) );

				if ( value == this.dataMode )
					return;
				
				this.dataMode = value;
				this.NotifyPropChange( PropertyIds.DataMode );
			}
		}

		/// <summary>
		/// Determines the literal and prompt portions of the text to be displayed.
		/// </summary>
		[LocalizedCategory("LC_Mask related")]
		[LocalizedDescription("LD_UltraMaskedEdit_P_ClipMode")]
		public MaskMode ClipMode
		{
			get { return this.clipMode; }
			set 
			{		
				if (!Enum.IsDefined( typeof(MaskMode), value))
					throw new System.ComponentModel.InvalidEnumArgumentException( SR.GetString("LER_Exception_33"),
						(int)value, typeof( MaskMode ) );

				if ( value == this.clipMode )
					return;
				
				this.clipMode = value;
				this.NotifyPropChange( PropertyIds.ClipMode );
			}
		}

		/// <summary>
		/// Returns true if the DataMode should be serialized.
		/// </summary>
		public bool ShouldSerializeDataMode()
		{
			return UltraMaskedEdit.DEFAULT_DATA_MODE != this.dataMode;
		}

		/// <summary>
		/// Resets the DataMode property.
		/// </summary>
		public void ResetDataMode()
		{
			this.dataMode = UltraMaskedEdit.DEFAULT_DATA_MODE;
		}

		/// <summary>
		/// Returns true if the ClipMode should be serialized.
		/// </summary>
		public bool ShouldSerializeClipMode()
		{
			return UltraMaskedEdit.DEFAULT_CLIP_MODE != this.clipMode;
		}

		/// <summary>
		/// Resets the ClipMode property.
		/// </summary>
		public void ResetClipMode()
		{
			this.clipMode = UltraMaskedEdit.DEFAULT_CLIP_MODE;
		}

		/// <summary>
		/// The current state of the control
		/// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public MaskedEditState CurrentState
		{
			get { return this.MaskEditor.CurrentState; }
		}

		/// <summary>
		/// The mappings of key events to certain actions
		/// </summary>
        [Browsable(false)]
		[DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
		public KeyActionMappings KeyActionMappings
		{
			get { return this.MaskEditor.KeyActionMappings;}
		}

		/// <summary>
		/// Executes the specified MaskedEditAction
		/// </summary>
        /// <returns>rue if the action was successfully performed</returns>
		/// <param name="actionCode">MaskedEditAction to execute</param>
		/// <param name="shift">shift key state</param>
		/// <param name="control">control key state</param>
		public virtual bool PerformAction(MaskedEditAction actionCode, bool shift, bool control)
		{
			return this.MaskEditor.PerformAction( actionCode, shift, control );
		}
		#endregion // Mask related

		#endregion //Properties




		#region Methods

        #region Base Class Overrides

        #region OnVisibleChanged

        /// <summary>
        /// Overridden. Resets the selection when control becomes visible.
        /// </summary>
        /// <param name="e">A System.EventArgs containing the event data.</param>
        protected override void OnVisibleChanged(System.EventArgs e)
        {
            base.OnVisibleChanged(e);

            // Visibility also changes during disposal, when the editor must not be touched.
            if ( this.IsDisposed || this.Disposing )
                return;

            // reset so that we always select all after we set the control visible from being hidden
            this.selectAllInGotFocus = true;

            // Clears the selection left from before the control was hidden.
            if ( this.MaskEditor.IsInEditMode )
            {
                this.MaskEditor.SelectionStart = 0;
                this.MaskEditor.SelectionLength = 0;
            }
        }

        #endregion // OnVisibleChanged

        internal void Beep()
        {
            this.MaskEditor.Beep();
        }

        /// <summary>
        /// true if the text has been entered for the full input mask.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool IsFullyInput
        {
            get
            {
                return this.MaskEditor.IsValid;
            } 
        }

        /// <summary>
        /// Runs once, shortly after OnLeave asked to keep focus. It stops the timer first so the
        /// tick fires only once per request. It then makes this control the active control of its
        /// container again. The assert is needed because setting ActiveControl may demand window
        /// permission under partial trust. Any failure is swallowed, and the shared marker is
        /// cleared either way so other controls validate normally again.
        /// </summary>
        private void LostFocusTimerTick(object sender, EventArgs e)
        {
            if (this.lostFocusTimer != null)
                this.lostFocusTimer.Stop();
			
            try
            {
                System.Security.Permissions.UIPermission perm = new UIPermission(System.Security.Permissions.UIPermissionWindow.AllWindows);
                perm.Assert();
			
                IContainerControl topParent = this.GetContainerControl();

                if (topParent != null)
                {
                    topParent.ActiveControl = this;
                }

                System.Security.CodeAccessPermission.RevertAssert();
            }
            catch  {}
            UltraMaskedEdit.maskedEditCurrentlyBeingValidated = null;
        }		

        /// <summary>
        /// generates a local lost focus timer event
        /// </summary>
        internal void StartLostFocusTimer()
        {
            // The timer is created lazily and reused for later leaves. The 5 ms interval defers
            // the focus grab until the current focus change has finished. Grabbing focus inside
            // OnLeave itself would fight the form's focus handling.
            if (this.lostFocusTimer == null)
            {
				this.lostFocusTimer = Utilities.CreateTimer();
                this.lostFocusTimer.Interval = 5;
                this.lostFocusTimer.Tick += new System.EventHandler(this.LostFocusTimerTick);
            }

            // The marker is set before the timer starts, so any OnLeave raised on other controls
            // during the focus change is passed straight to the base.
            UltraMaskedEdit.maskedEditCurrentlyBeingValidated = this;
            this.lostFocusTimer.Start();
        }

        #region OnEnter

        /// <summary>
        /// Overridden. Selects all the text when the control is entered, if required.
        /// </summary>
        protected override void OnEnter(System.EventArgs e)
        {
			// When a mouse click gives focus, the text is not all selected, so the caret lands
			// where the user clicked.
			if (this.selectAllInGotFocus &&!this.inMouseDown)
				this.SelectAll();

            // Selecting everything happens only on the first entry after Text, Value or Visible
            // changed.
            this.selectAllInGotFocus = false;
			
            base.OnEnter(e);
        }

        #endregion // OnEnter

        #region OnLeave

        /// <summary>
        /// Overridden. If value is invalid sets focus back to control.
        /// </summary>
        protected override void OnLeave(System.EventArgs e)
        {
			// If the current editor is not this masked edit -- ignore
			// this event.
            if (this.ignoreOnLeave || this.DesignMode ||
				(maskedEditCurrentlyBeingValidated != null && this != maskedEditCurrentlyBeingValidated))
            {
                base.OnLeave(e);
                return;
            }

            string errorString = null;
            bool valueIsValid = true;

            // Reading Value makes the editor parse the text. A parse exception is the signal that
            // the text does not fit the mask, and its message is appended to the error text.
            try
            {
                // This just makes sure that any error messages are displayed to the 
                // end user. We don't need the value.
                //
                object temp = this.MaskEditor.Value;
            }
            catch (System.Exception ex)
            {
                valueIsValid = false;
                errorString = SR.GetString("LDR_InvalidTextForMask") + "\n" + ex.Message;
            }

			// Not only check whether the value is valid, but also
			// check and make sure it's fully input.
			//
			if (valueIsValid && !this.IsFullyInput)
			{
				valueIsValid = false;
				errorString = SR.GetString("LDR_InvalidTextForMask");
			}

            // The event is only raised once the control has an element and at least one section.
            // Before that, IsFullyInput has nothing meaningful to report.
            if (this.IsInitialized && !valueIsValid)
            {
                MaskValidationErrorEventArgs ce = new MaskValidationErrorEventArgs(errorString);
                this.OnMaskValidationError(ce);
                if (ce.Beep)
                    this.Beep();

                // Revert prefers the last value set through Value over the last text set through
                // Text. If neither was ever set, the entered text stays.
                if (ce.Revert)
                {
                    if (this.origData != null)
                        this.Value = this.origData;
                    else if (this.origText != null)
                        this.Text = origText;
                }

                // Returning here without calling base.OnLeave is deliberate. The Leave event is
                // not raised while focus is being pulled back.
                if (ce.RetainFocus)
                {
                    this.StartLostFocusTimer();
                    this.UIElement.DirtyChildElements();
                    return;
                }
            }

            base.OnLeave(e);
        }

        #endregion // OnLeave
		
		/// <summary>
		/// Toggles the mode of keyboard input between typing characters in Insert 
		/// mode and typying characters in Overstrike mode.
		/// </summary>
		public void ToggleInsertMode()
		{
			this.MaskEditor.ToggleInsertMode();
		}

        #region OnCreateControl

        /// <summary>
        /// Overridden. Called during realization after the parent's handle is created.
        /// Useful for getting things done that require a parent handle to exist.
        /// </summary>
        protected override void OnCreateControl()
        {
            base.OnCreateControl();

            // Replays type and mask notifications that were cached before the control was created,
            // so handlers attached since then still receive them.
            if (this.cachedAutoSensedType != EditAsType.AutoSense)
                this.OnDataTypeChanged( new DataTypeChangedEventArgs( this.origData == null ? null : this.origData.GetType(), this.cachedAutoSensedType, this.cachedInputMask ) );

            if ( null != this.cachedInputMask && !string.Empty.Equals( this.cachedInputMask ) )
                this.OnMaskChanged( new MaskChangedEventArgs( this.cachedInputMask ) );

            if (this.UIElement != null)
            {
                // Rebuilds the child elements now that the handle exists and layout is possible.
                this.UIElement.DirtyChildElements( false );
                this.UIElement.VerifyChildElements( true );
            }
        }

        #endregion // OnCreateControl

        #region OnKeyDown

        /// <summary>
        /// Overriden. Notifies the owner control that a key event has occurred, passing the owner control a KeyEventArgs object.
        /// </summary>
        protected override void OnKeyDown( KeyEventArgs e )
        {
			base.OnKeyDown (e);

			if ( e.Handled )
				return;

			// Only keys the editor handles are forwarded to the owner. Keys left for the form,
			// such as Tab, are not forwarded.
			if ( this.MaskEditor.IsInputKey( e.KeyData ) )
				this.EditorOwnerInfo.RaiseKeyDown( e );
        }

        #endregion // OnKeyDown

        #region OnKeyUp

        /// <summary>
        /// Overriden. Notifies the owner control that a key event has occurred, passing the owner control a KeyEventArgs object.
        /// </summary>
        protected override void OnKeyUp( KeyEventArgs e )
        {
            base.OnKeyUp (e);

			if ( e.Handled )
				return;

			if ( this.MaskEditor.IsInputKey( e.KeyData ) )
				this.EditorOwnerInfo.RaiseKeyUp( e );
        }

		#endregion // OnKeyUp

		#region OnKeyPress

		/// <summary>
		/// Overriden. Notifies the owner control that a key event has occurred, passing the owner control a KeyEventArgs object.
		/// </summary>
		protected override void OnKeyPress( KeyPressEventArgs e )
		{
			base.OnKeyPress (e);

			if ( e.Handled )
				return;

			this.EditorOwnerInfo.RaiseKeyPress( e );
		}

		#endregion // OnKeyPress

		/// <summary>
		/// Determines whether the specified character is an input character that the control recognizes.
		/// </summary>
		/// <param name="charCode">The character to test.</param>
		/// <returns>true if the <paramref name="charCode"/> is in input character that the control recognizes; otherwise, false. </returns>
		/// <remarks>
		/// <para class="body">This method is used by Windows Forms to determine whether a character is in input character
		/// that the control recognizes.</para>
		/// <note><b>NOTE:</b> This method was overriden in order to return true in <i>all</i> cases except when the <i>ctrl</i>
		/// key is down as it is considered a modifier key rather than a character input key.</note>
		/// </remarks>
		protected override bool IsInputChar( char charCode )
		{
			// Always return true unless the control key is down. We want the base 
			// control's PreProcessMessage to never send the key message back to us.
			//
			if ( (Control.ModifierKeys & Keys.Control) == Keys.Control )
				return false;
			return true;
		}

		/// <summary>
		/// Determines whether the specified key is an input key or a special key that requires preprocessing.
		/// </summary>
		/// <param name="keyData">The <see cref="Keys"/> value that indicates which input key was pressed.</param>
		/// <returns>true if the specified key is a regular input key; otherwise, false.</returns>
		/// <remarks>
		/// <para class="body">This method is used by Windows Forms to determine whether a control key is a
		/// regular input key or a special key that requires preprocessing. The <b>UltraMaskedEdit</b>.<see cref="IsInputKey"/> 
		/// method returns <b>true</b> if the key is one that the internal editor processes. Navigation keys 
		/// can be remapped in the <see cref="KeyActionMappings"/> collection of the <b>UltraMaskedEdit</b>.</para>
		/// </remarks>
		protected override bool IsInputKey( Keys keyData )
		{
			// We need to see if the key is mapped to an action that we recognize and 
			// if so we need to return true.
			//
			return this.MaskEditor.IsInputKey( keyData );
		}

		#endregion // Base Class Overrides

		/// <summary>
		/// Determines whether keyboard input is typed in Insert mode or in Overstrike mode.
		/// </summary>
        [Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]		
		public bool InsertMode
		{
			get { return this.MaskEditor.InsertMode; }
			set 
			{
				this.MaskEditor.InsertMode = value;
				this.NotifyPropChange( PropertyIds.InsertMode );
			}
		}

		#endregion //Methods

		#region Implementation

		#region ControlUIElement

        /// <summary>
        /// UI element that provides the entire appearance for the control.
        /// </summary>
		[Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        protected override Infragistics.Win.ControlUIElementBase ControlUIElement
        {
            get 
            {
                if (this.element == null)
                {
                    this.element = new MaskedEditControlUIElement( this );
                    this.element.Rect = base.Bounds;
                }

                return this.element;
            }
        }

		/// <summary>
		/// The UI element that provides the user interface.
		/// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public ControlUIElementBase UIElement
		{
			get
			{
				return this.element;
			}
		}

		/// <summary>
		/// Indicates if the MaskedEdit has been initialized -- meaning if it has an element and 
		/// at least one section
		/// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool IsInitialized
		{
			get
			{
				return this.UIElement != null &&
						Sections != null && 
						Sections.Count > 0 ;
			}
		}
		#endregion //ControlUIElement

		#region Selection related

		/// <summary>
		/// Sets or gets the starting point of text selected in the control; that is, the position 
		/// of the first character in the current text selection within the control.
		/// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int SelectionStart
		{
			get
			{
				return this.MaskEditor.SelectionStart;
			}
			set
			{
				this.MaskEditor.SelectionStart = value;
			}
		}

		/// <summary>
		/// Sets or gets the number of characters selected in the control.
		/// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int SelectionLength
		{
			get
			{
				return this.MaskEditor.SelectionLength;
			}
			set
			{
				this.MaskEditor.SelectionLength = value;
			}
		}

		/// <summary>
		/// Deletes the text/char of the current selection or of the character after the caret
		/// </summary>
		/// <returns>true if the operation can be performed </returns>
		public virtual bool Delete()
		{
			return this.MaskEditor.Delete();
		}

		/// <summary>
		/// Copies selected editor text data and places it on the clipboard, deleting the data if it
		/// was successful
		/// </summary>
		public void Cut()
		{
			this.PerformAction(MaskedEditAction.Cut, false, false);
		}
		
		/// <summary>
		/// Replaces the current selection with the text data from the clipboard
		/// </summary>
		public void Paste()
		{
			this.PerformAction(MaskedEditAction.Paste, false, false);
		}

		/// <summary>
		/// Selects the entire text of the editor
		/// </summary>
		public void SelectAll()
		{
			this.MaskEditor.SelectAll();
		}

		/// <summary>
		/// Selects the region of text starting at the specified position with the specified length.
		/// </summary>
		public void Select(int start, int length)
		{
			this.SelectionStart = start;
			this.SelectionLength = length;
		}

		/// <summary>
		/// Copies selected data and places it on the clipboard
		/// </summary>
		public void Copy()
		{
			this.PerformAction(MaskedEditAction.Copy, false, false);
		}

		/// <summary>
		/// Gets/Sets the selected text.
		/// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]        
        public string SelectedText
        {
            get
            {
                return this.MaskEditor.SelectedText;
            }
            set
            {
                this.MaskEditor.SelectedText = value;
				this.NotifyPropChange( PropertyIds.SelectedText );
            }
        }
		#endregion //Selection related

        #region IdealHeight stuff

        /// <summary>
        /// returns the default size of the control if not autosized
        /// </summary>
        protected override Size DefaultSize
        {
            // Without AutoSize the default height still comes from the editor's measured ideal
            // height; the width is always 100.
            get { return new Size(100, this.IdealHeight); }
        }

        #region SetIdealHeight

        /// <summary>
        /// Has no effect when AutoSize is off. Callers call it after any change that alters the
        /// measured height.
        /// </summary>
        private void SetIdealHeight()
        {
            if (this.AutoSize)
                this.Height = this.IdealHeight;
        }

        #endregion // SetIdealHeight

        /// <summary>
        /// Determines if the MaskedEdit is automatically sized based on formatting properites.
        /// </summary>
        [LocalizedCategory("LC_Behavior")]
        [LocalizedDescription("LD_UltraMaskedEdit_P_AutoSize")]
        public bool AutoSize
        {
            get { return this.autoSize; }
            set
            {
                if (value != this.autoSize)
                {
                    this.autoSize = value;

                    if (this.autoSize)
                        this.SetIdealHeight();

                    this.NotifyPropChange( PropertyIds.AutoSize );
                }
            }
        }

        /// <summary>
        /// Returns true if the AutoSize should be serialized.
        /// </summary>
        public bool ShouldSerializeAutoSize()
        {
            return !this.autoSize;
        }

        /// <summary>
        /// Resets the AutoSize property.
        /// </summary>
        public bool ResetAutoSize()
        {
            // Sets the field without resizing and returns the new value, which is always true.
            return this.autoSize = true;
        }        

        /// <summary>
        /// Calculates what size the control should be so that all text characters fit.
        /// </summary>
        private int IdealHeight
        {
            get 
            { 
				// Measured through the internal editor, so reading this creates that editor if it
				// does not exist yet.
				return this.MaskEditor.GetSize( this.EditorOwnerInfo, null, true, false, true).Height;
            }
        }

        #endregion  // IdealHeight stuff

		#region SectionPropChanged

		internal void SectionPropChanged( PropChangeInfo info )
		{
			this.SetIdealHeight();

			// Paint element should also be dirtied since the text
			// might be changed by this.
            if (this.UIElement != null)
				this.UIElement.DirtyChildElements();
		}
		#endregion //SectionPropChanged

		#region SubObjectPropChangeHandler

		/// <summary>
        /// Returns a shared delegate that raises the SubObjectPropChanged event.
		/// </summary>
		protected SubObjectPropChangeEventHandler SubObjectPropChangeHandler
		{
			get
			{
				if (this.subObjectPropChangeHandler == null)
				{
					this.subObjectPropChangeHandler = new SubObjectPropChangeEventHandler(this.OnSubObjectPropChanged);
				}

				return this.subObjectPropChangeHandler;
			}
		}

		/// <summary>
		/// Any appearance or section change may alter text metrics, so the height is recalculated
		/// and the element is repainted. The notification is then tagged with whichever appearance
		/// or the Sections collection raised it.
		/// </summary>
		internal void OnSubObjectPropChanged( PropChangeInfo info )
		{
			this.SetIdealHeight();

			if (this.UIElement != null)
				this.UIElement.DirtyChildElements();

			
			if ( this.HasAppearance && info.Source == this.appearanceHolder.RootAppearance )
				this.NotifyPropChange( PropertyIds.Appearance, info );
			else if ( this.HasMaskLiteralsAppearance && info.Source == this.maskLiteralsAppearanceHolder.RootAppearance )
				this.NotifyPropChange( PropertyIds.MaskLiteralsAppearance, info );
			else if ( this.HasPromptCharacterAppearance && info.Source == this.promptCharacterAppearanceHolder.RootAppearance )
				this.NotifyPropChange( PropertyIds.PromptCharacterAppearance, info );
			else if ( info.Source == this.Sections )
				this.NotifyPropChange( PropertyIds.Sections, info );
		}

		#endregion //SubObjectPropChangeHandler

		#region OnFontChanged

		/// <summary>
		/// Overridden. Recalculates ideal height whenever font changes.
		/// </summary>
		protected override void OnFontChanged(System.EventArgs e)
		{
			base.OnFontChanged( e );
			this.SetIdealHeight();
		}

		#endregion // OnFontChanged

		#region DesignInfo

        /// <summary>
        /// Returns the About property which will show the about box.
        /// </summary>
        [LocalizedCategory("LC_Design")]
        [LocalizedDescription("LD_UltraMaskedEdit_P_About")]
        [EditorBrowsable(EditorBrowsableState.Never)]
        [EditorAttribute( typeof( AboutDialogEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        [DesignOnly( true )]
        [ParenthesizePropertyName( true )]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public object About
        { get{ return( null ); } }

		UltraLicense IUltraLicensedComponent.License 
		{get{ return this.license; } }

		#endregion //DesignInfo

		#region OnResize
        /// <summary>
        /// Resizes the control
        /// </summary>
        /// <param name="e"></param>
		protected override void OnResize(System.EventArgs e)
		{
			// The height is fixed before the base resize runs, so the element rectangle below uses
			// the final client size.
			this.SetIdealHeight( );

			base.OnResize( e );

            if (element != null)
            {
                element.Rect = this.ClientRectangle;
            }
		}

		#endregion //OnResize

		#region OnValidating

		/// <summary>
		/// Overriden. Raises the Validating event.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnValidating(System.ComponentModel.CancelEventArgs e)
		{
			// A pending lost-focus timer means this control has asked to keep focus. Validating is
			// cancelled so the container does not move on. The marker and the timer are cleared
			// here so the tick does not fire as well.
			if ( null != this.lostFocusTimer && this.lostFocusTimer.Enabled )
			{
				if ( null != this.lostFocusTimer )
				{
					if ( this == maskedEditCurrentlyBeingValidated )
						maskedEditCurrentlyBeingValidated = null;
					this.lostFocusTimer.Stop( );
				}

				e.Cancel = true;
				return;
			}
			
			base.OnValidating( e );
		}
		#endregion //OnValidating

		#region MinValue and MaxValue

        /// <summary>
        /// Specifies the minimum value that will be spun.
        /// </summary>
        [LocalizedCategory("LC_Behavior")]
        [LocalizedDescription("LDR_MinValue")]
		[TypeConverter( typeof( Shared.PrimitiveTypeConverter ) )]
        [Editor( typeof( PrimitiveTypeUITypeEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public object MinValue
        {
            get { return this.minValue; }
            set 
            {
                if (this.minValue != value)
                {
                    this.minValue = value;

                    this.NotifyPropChange( PropertyIds.MinValue );
                }
            }
        }

        /// <summary>
        /// Specifies the maximum value that will be spun.
        /// </summary>
        [LocalizedCategory("LC_Behavior")]
        [LocalizedDescription("LDR_MaxValue")]
        [TypeConverter( typeof( Shared.PrimitiveTypeConverter ) )]
        [Editor( typeof( PrimitiveTypeUITypeEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public object MaxValue
        {
            get { return this.maxValue; }
            set 
            {
                if (this.maxValue != value)
                {
                    this.maxValue = value;

                    this.NotifyPropChange( PropertyIds.MaxValue );
                }
            }
        }

        /// <summary>
        /// Returns true if the MinValue property should be serialized.
        /// </summary>
        public bool ShouldSerializeMinValue()
        {
            return null != this.minValue;
        }

        /// <summary>
        /// Returns true if the MaxValue property should be serialized.
        /// </summary>
        public bool ShouldSerializeMaxValue()
        {
            return null != this.maxValue;
        }

        /// <summary>
        /// Resets the MinValue property.
        /// </summary>
        public void ResetMinValue()
        {
            this.MinValue = null;
        }

        /// <summary>
        /// Resets the MaxValue property.
        /// </summary>
        public void ResetMaxValue()
        {
            this.MaxValue = null;
        }
		#endregion //MinValue and MaxValue

		#region IsShowingNullText

		/// <summary>
		/// True when there is no element yet, or when the element has no embeddable editor child.
		/// That is the state in which null text is drawn instead of the editor.
		/// </summary>
		internal bool IsShowingNullText
		{
			get
			{
				if ( null != this.UIElement )
				{
					EditorWithMaskEmbeddableUIElement maskedEdit = (EditorWithMaskEmbeddableUIElement)this.UIElement.GetDescendant( typeof( EditorWithMaskEmbeddableUIElement ) );

					if ( null != maskedEdit )
						return false;
				}

				return true;
			}
		}

		#endregion //IsShowingNullText

		#region OnMouseDown

		/// <summary>
		/// Overriden to handle the way the control updates the scroll pos when the focus
		/// moves in terms of the mouse and keyboard.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseDown(System.Windows.Forms.MouseEventArgs e)
		{
			try
			{
				// The flag tells OnEnter that focus came from a click. It is reset in finally so a
				// throwing handler cannot leave it set.
				this.inMouseDown = true;

				// If the null text is being displayed and the mouse is pressed on the
				// component, then we need to stop showing null text even if the editor
				// doesn't have any focus.
				//
				if ( this.IsShowingNullText )
				{
					base.OnMouseDown( e );
					this.Focus( );
					if ( null != this.UIElement )
						this.UIElement.DirtyChildElements( );
				}
				else
				{
					base.OnMouseDown( e );
				}
			}
			finally
			{
				this.inMouseDown = false;
			}
		}

		#endregion //OnMouseDown

		#region OnLostFocus

		/// <summary>
		/// Called when the focus has been lost.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnLostFocus( EventArgs e )
		{
			// Leaving may need null text again, so the element is rebuilt.
			base.OnLostFocus( e );
			
			// When focus is lost, we need to re-evaluate whether the null text is shown.
			//
			if ( null != this.UIElement )
				this.UIElement.DirtyChildElements( );
		}

		/// <summary>
		/// Called when the control gets the focus.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnGotFocus( EventArgs e )
		{
			// Rebuilds the element to show the editor instead of null text, and puts the caret at
			// the start.
			if ( this.IsShowingNullText )
			{
				if ( null != this.UIElement )
					this.UIElement.DirtyChildElements( true );
				this.SelectionStart = 0;
			}
			
			base.OnGotFocus( e );
		}

		#endregion // OnLostFocus

		#region ThemesBeingUsed

		internal bool ThemesBeingUsed
		{
			get
			{
				return this.SupportThemes 
					&& Infragistics.Win.XPThemes.ThemesSupported 
					&& Infragistics.Win.XPThemes.IsThemeActive 
					&& Infragistics.Win.XPThemes.AppControlsThemeThemed;
			}
		}

		#endregion //ThemesBeingUsed

		#region IProvidesEmbeddableEditor Implementation
		
		#region InternalEditor
		/// <summary>
		/// Returns the internal editor used by the control to handle input.
		/// </summary>
		protected override EmbeddableEditorButtonBase InternalEditor
		{
			get
			{
				return this.MaskEditor;
				
			}
		}
		#endregion	//InternalEditor

		#region HasInternalEditor

		/// <summary>
		/// Indicates if the inner EditorWithMask has been created.
		/// </summary>
		protected override bool HasInternalEditor
		{ 
			get { return null != this.internalEditor; }
		}
		#endregion //HasInternalEditor
		
		#region ExternalEditor
		/// <summary>
		/// Returns the external embeddable editor instance (if any) hosted by the control.
		/// </summary>
		protected override EmbeddableEditorButtonBase ExternalEditor
		{
			get {return this.Editor as EmbeddableEditorButtonBase; }
		}
		#endregion //ExternalEditor	

		#region HasExternalEditor
		/// <summary>
		/// Indicates if an external embeddable editor has been created.
		/// </summary>
		protected override bool HasExternalEditor
		{
			get {return null != this.externalEditor; }
		}
		#endregion //HasExternalEditor

		#region ImageTransparentColor

		/// <summary>
		/// Gets or sets the color in the picture that is transparent.
		/// </summary>
		/// <seealso cref="System.Drawing.Color.Transparent"/>
		[LocalizedDescription("LD_UltraMaskedEdit_P_ImageTransparentColor")]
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

					// Passing true makes the children be rebuilt so the images are redrawn with
					// the new transparent color.
					this.ControlUIElement.DirtyChildElements( true );

					//Notify controls so that ideal height is recalculated
					this.NotifyPropChange( PropertyIds.ImageTransparentColor );
				}
			}
		}

		/// <summary>
		/// Returns true if the ImageTransparentColor should be serialized.
		/// </summary>
		protected bool ShouldSerializeImageTransparentColor( )
		{
			return ! this.transparentColor.Equals( Color.Transparent );
		}

		/// <summary>
		/// Resets the ImageTransparentColor property.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetImageTransparentColor( )
		{
			this.ImageTransparentColor = Color.Transparent;
		}
		#endregion //ImageTransparentColor
		
		#region EditorOwner
		/// <summary>
		/// Returns an instance of the owner implementation of an embeddable editor.
		/// </summary>
		protected override Infragistics.Win.EmbeddableEditorOwnerBase EditorOwner
		{
			get
			{
				return this.EditorOwnerInfo;
			}
		}
		#endregion //EditorOwner
		
		#endregion
		#endregion //Implementation

		#region Delegates

		/// <summary>
		/// Delegate for handling the <see cref="DataTypeChanged"/> event.
		/// </summary>
		public delegate void DataTypeChangedEventHandler(object sender, DataTypeChangedEventArgs e);

		/// <summary>
		/// Delegate for handling the <see cref="InvalidChar"/> event.
		/// </summary>
		public delegate void InvalidCharEventHandler(object sender, InvalidCharEventArgs e);

		/// <summary>
		/// Delegate for handling the <see cref="InvalidOperation"/> event.
		/// </summary>
		public delegate void InvalidOperationEventHandler(object sender, InvalidOperationEventArgs e);

		/// <summary>
		/// Delegate for handling the <see cref="MaskChanged"/> event.
		/// </summary>
		public delegate void MaskChangedEventHandler(object sender, MaskChangedEventArgs e);

		/// <summary>
		/// Delegate for handling the <see cref="MaskValidationError"/> event.
		/// </summary>
		public delegate void MaskValidationErrorEventHandler(object sender, MaskValidationErrorEventArgs e);

		#endregion //Delegates
    }

    #endregion  // MaskedEdit
}
