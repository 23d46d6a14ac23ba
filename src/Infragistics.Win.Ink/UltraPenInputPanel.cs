/*
 * A pen-input panel control that keeps its own appearance, input-mode, pen and recognition
 * settings and hands them to its base class through the `_Protected` overrides. Its eight
 * appearances live in lazily created holders, each tied to one shared `Appearances` collection.
 * Setters skip unchanged values, validate the new value, apply it to the ink collector or dirty
 * the UI elements, and then raise `NotifyPropChange`. Matching `ShouldSerialize`/`Reset` pairs
 * tell the designer which values differ from their defaults. License validation runs in the
 * constructor before `InitializeControl`.
 */
namespace Infragistics.Win.Ink
{
	using System;
	using System.Drawing;
	using System.Drawing.Design;
	using System.Windows.Forms;
	using System.ComponentModel;
	using System.Drawing.Imaging;
	using System.Drawing.Drawing2D;
	using Microsoft.Ink;
	using Infragistics.Shared;

	// add license info
	//
	[ LicenseProvider( typeof(Infragistics.Shared.UltraLicenseProvider) ) ]
    [Infragistics.Shared.UltraLicense("UltraPenInputPanel")]
	[ ToolboxItem(false) ]
	internal class UltraPenInputPanel : Infragistics.Win.Ink.UltraPenInputPanelBase, Infragistics.Shared.IUltraLicensedComponent
	{
		#region Private Members

		// License support
		//
		private Infragistics.Shared.UltraLicense license = null;

		// flag indicating whether gesture panel should be visible 
		//
		private bool showGesturePanel = true;

		// current text input mode
		//
		private InputMode inputMode = InputMode.Ink; 

		// flag to be determined if an end user should have a capability to switch input mode
		//
		private bool inputModeSelectable = true;

		// appearances
		//
		private AppearanceHolder    appearanceHolder							= null;
		/// <summary>
		/// Shared pool of appearances, null until `Appearances` is first read or assigned. Each
		/// holder below is pointed at whatever this field holds each time its appearance is read or
		/// set.
		/// </summary>
		private AppearancesCollection appearances						        = null;
		/// <summary>
		/// Each holder stays null until its appearance property is first read or assigned, so the
		/// `Has...` properties can report false without allocating anything.
		/// </summary>
		private AppearanceHolder gesturePanelAppearanceHolder					= null;
		private AppearanceHolder inkAreaAppearanceHolder					    = null; 
		private AppearanceHolder textAreaAppearanceHolder						= null;
		private AppearanceHolder maskCharacterAppearanceHolder					= null;
		private AppearanceHolder activeMaskCharacterAppearanceHolder			= null;
		private AppearanceHolder invalidMaskCharacterAppearanceHolder			= null;

		// text recognition delay in milliseconds. time period, in which no new ink has added since the last
		// user's stroke to be recognized as a new segment by the recognition module
		//
		int textRecognitionDelay = UltraInkProvider.DEFAULT_TEXT_RECOGNITION_DELAY;

		// pen thickness
		//
		int penThickness = UltraInkProvider.DEFAULT_PEN_THICKNESS;

		// flag to point an ink renider to either use or ignore a pen/stylus pressure
		//
		private bool penPressureIgnored = false; // use pressure by default

		#endregion Private Members

		#region Constructors & Destructors

		// UltraPenInputPanel constructor
		//
		internal UltraPenInputPanel()
		{
			// initialize license component
			//
			#region Licsense component init
			//
			try
			{
				// `Validate` throws on a failed check. The `as` cast leaves `license` null if the
				// returned license is of another type.
				license = System.ComponentModel.LicenseManager.Validate( typeof(Infragistics.Win.Ink.UltraPenInputPanel), this ) as Infragistics.Shared.UltraLicense;
			}
			catch (System.IO.FileNotFoundException)
			{
				// do nothing as we don't need it for Design-Time support
				//
			}
			#endregion // Licsense component init

			// Runs only after validation, so a license exception other than
			// `FileNotFoundException` leaves the control uninitialized and propagates to the
			// caller.
			InitializeControl();
		}

		#endregion Constructors & Destructors

        #region Properties

        // About property is used by Infragistics.Shared to show a custom AboutDialog window
        //
        [ ParenthesizePropertyName(true)
        , LocalizedCategory("LC_Design")
        , LocalizedDescriptionAttribute("LD_UltraPenInputPanel_P_About")
        , EditorBrowsable( EditorBrowsableState.Never )
            // The editor is used to popup About dialog box window
        , Editor ( typeof( Infragistics.Shared.AboutDialogEditor ), typeof(UITypeEditor) )
        , DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden)
        , DesignOnly( true )
        ]
        public Object About
        {
            // Always null. Only the attached editor matters, which opens a dialog when the
            // property is edited in the designer.
            get
            { return null; }
        }

        // UltraLicense property for Inragistics.Shared license components
        //
        UltraLicense Infragistics.Shared.IUltraLicensedComponent.License
        {
            // May be null when validation hit `FileNotFoundException` or returned a license of
            // another type.
            get { return this.license; }
        }

        /// <summary>
        /// Each `_Protected` override forwards to the public member of the same name, so base-class
        /// code gets the same lazy creation, validation and change notification as external
        /// callers.
        /// </summary>
        protected internal override AppearanceBase ActiveMaskCharacterAppearance_Protected
        {
            get{ return this.ActiveMaskCharacterAppearance; }
            set{ this.ActiveMaskCharacterAppearance = value; }
        }
        /// <summary>
        /// The holder overrides return the raw field, which is null until the matching appearance
        /// has been read or set. Callers must check for null.
        /// </summary>
        protected internal override AppearanceHolder ActiveMaskCharacterAppearanceHolder_Protected
        {
            get{ return this.activeMaskCharacterAppearanceHolder; }
        }
        protected internal override AppearanceBase Appearance_Protected
        {
            get{ return this.Appearance; }
            set{ this.Appearance = value; }
        }
        protected internal override AppearanceHolder AppearanceHolder_Protected
        {
            get{ return this.appearanceHolder; }
        }
        protected internal override AppearancesCollection Appearances_Protected
        {
            get{ return this.Appearances; }
            set{ this.Appearances = value; }
        }
        protected internal override AppearanceBase GesturePanelAppearance_Protected
        {
            get{ return this.GesturePanelAppearance; }
            set{ this.GesturePanelAppearance = value; }
        }
        protected internal override AppearanceHolder GesturePanelAppearanceHolder_Protected
        {
            get{ return this.gesturePanelAppearanceHolder; }
        }
        /// <summary>
        /// The `Has` overrides forward to properties that never create a holder, so calling them
        /// has no side effect.
        /// </summary>
        protected internal override bool HasActiveMaskCharacterAppearance_Protected
        {
            get{ return this.HasActiveMaskCharacterAppearance; }
        }
        protected internal override bool HasAppearance_Protected
        {
            get{ return this.HasAppearance; }
        }
        protected internal override bool HasGesturePanelAppearance_Protected
        {
            get{ return this.HasGesturePanelAppearance; }
        }
        protected internal override bool HasInkAreaAppearance_Protected
        {
            get{ return this.HasInkAreaAppearance; }
        }
        protected internal override bool HasInvalidMaskCharacterAppearance_Protected
        {
            get{ return this.HasInvalidMaskCharacterAppearance; }
        }
        protected internal override bool HasMaskCharacterAppearance_Protected
        {
            get{ return this.HasMaskCharacterAppearance; }
        }
        protected internal override bool HasTextAreaAppearance_Protected
        {
            get{ return this.HasTextAreaAppearance; }
        }
        protected internal override AppearanceBase InkAreaAppearance_Protected
        {
            get{ return this.InkAreaAppearance; }
            set{ this.InkAreaAppearance = value; }
        }
        protected internal override AppearanceHolder InkAreaAppearanceHolder_Protected
        {
            get{ return this.inkAreaAppearanceHolder; }
        }
        /// <summary>
        /// Setting through `InputMode` means base-class code can also trigger
        /// `InvalidEnumArgumentException` and a child-element relayout.
        /// </summary>
        protected internal override InputMode InputMode_Protected
        {
            get{ return this.InputMode; }
            set{ this.InputMode = value; }
        }
        protected internal override bool InputModeSelectable_Protected
        {
            get{ return this.InputModeSelectable; }
            set{ this.InputModeSelectable = value; }
        }
        protected internal override AppearanceBase InvalidMaskCharacterAppearance_Protected
        {
            get{ return this.InvalidMaskCharacterAppearance; }
            set{ this.InvalidMaskCharacterAppearance = value; }
        }
        protected internal override AppearanceHolder InvalidMaskCharacterAppearanceHolder_Protected
        {
            get{ return this.invalidMaskCharacterAppearanceHolder; }
        }
        /// <summary>
        /// The control answers as its own `IUltraControl`.
        /// </summary>
        protected internal override IUltraControl IUltraControlInCharge
        {
            get{ return this; }
        }
        protected internal override AppearanceBase MaskCharacterAppearance_Protected
        {
            get{ return this.MaskCharacterAppearance; }
            set{ this.MaskCharacterAppearance = value; }
        }
        protected internal override AppearanceHolder MaskCharacterAppearanceHolder_Protected
        {
            get{ return this.maskCharacterAppearanceHolder; }
        }
        protected internal override bool PenPressureIgnored_Protected
        {
            get{ return this.PenPressureIgnored; }
            set{ this.PenPressureIgnored = value; }
        }
        /// <summary>
        /// Goes through `PenThickness`, so a value outside 1 to 20 throws here too, and the ink
        /// collector width is recomputed.
        /// </summary>
        protected internal override int PenThickness_Protected
        {
            get{ return this.PenThickness; }
            set{ this.PenThickness = value; }
        }
        protected internal override bool ShowGesturePanel_Protected
        {
            get{ return this.ShowGesturePanel; }
            set{ this.ShowGesturePanel = value; }
        }
        protected internal override AppearanceBase TextAreaAppearance_Protected
        {
            get{ return this.TextAreaAppearance; }
            set{ this.TextAreaAppearance = value; }
        }
        protected internal override AppearanceHolder TextAreaAppearanceHolder_Protected
        {
            get{ return this.textAreaAppearanceHolder; }
        }
        /// <summary>
        /// Goes through `TextRecognitionDelay`, so the 300 to 10000 range check applies to
        /// base-class callers as well.
        /// </summary>
        protected internal override int TextRecognitionDelay_Protected
        {
            get{ return this.TextRecognitionDelay; }
            set{ this.TextRecognitionDelay = value; }
        }

        #endregion Protected_Properties
		
		#region Public Members

		#region ActiveMaskCharacterAppearance

		/// <summary>
		/// Gets the appearance with which active masked character is displayed.
		/// </summary>
		[ LocalizedCategory("LC_Appearance")
		, LocalizedDescription("LD_UltraPenInputPanel_P_ActiveMaskCharacterAppearance")
		, DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )
		]
		public AppearanceBase ActiveMaskCharacterAppearance
		{
			// Lazily creates the holder on first read and subscribes it, so changes made inside
			// the appearance reach `SubObjectPropChangeHandler`.
			get
			{ 
				if ( null == this.activeMaskCharacterAppearanceHolder )
                {
                    this.activeMaskCharacterAppearanceHolder = new AppearanceHolder();
					this.activeMaskCharacterAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
				
				// Reassigned on every read because `Appearances` can be replaced or reset to null.
				// This keeps the holder pointing at the collection currently in use.
				this.activeMaskCharacterAppearanceHolder.Collection = this.Appearances;	
				return this.activeMaskCharacterAppearanceHolder.Appearance;
			}

			set
			{
                // Returns early only when a holder exists, already has an appearance, and that
                // appearance is the same reference. Assigning the same object twice therefore
                // notifies once.
                if ( null == this.activeMaskCharacterAppearanceHolder || !this.activeMaskCharacterAppearanceHolder.HasAppearance || value != this.activeMaskCharacterAppearanceHolder.Appearance )
                {
                    if ( null == this.activeMaskCharacterAppearanceHolder )
					{
                        this.activeMaskCharacterAppearanceHolder = new AppearanceHolder();
						this.activeMaskCharacterAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}
						
					this.activeMaskCharacterAppearanceHolder.Collection = this.Appearances;
					this.activeMaskCharacterAppearanceHolder.Appearance = value;

					// Raised after the holder is updated, so listeners reading the property see
					// the new appearance.
					this.NotifyPropChange( PropertyIds.ActiveMaskCharacterAppearance );
				}
			}
		}

		/// <summary>
		/// Returns true of a control has its own AppearanceHolder for this appearance, false otherwise holder
		/// </summary>
		[ Browsable( false )
		, DesignerSerializationVisibility ( DesignerSerializationVisibility.Hidden)
		]
		public bool HasActiveMaskCharacterAppearance
		{
			// Unlike the getter, this never creates a holder. A never-touched appearance reports
			// false.
			get { return ( null != this.activeMaskCharacterAppearanceHolder && this.activeMaskCharacterAppearanceHolder.HasAppearance ); }
		}

		// return true while deserializing if appearanceHolder is initialized and indeed has something to serialize
		//
		protected bool ShouldSerializeActiveMaskCharacterAppearance()
		{
			// `HasActiveMaskCharacterAppearance` is checked first, which guarantees the holder is
			// non-null before `ShouldSerialize` is called on it.
			return this.HasActiveMaskCharacterAppearance && this.activeMaskCharacterAppearanceHolder.ShouldSerialize();
		}

		// reset the appearance to default one
		//
		[ EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetActiveMaskCharacterAppearance()
		{
			// Without an assigned appearance there is nothing to clear, so no reset and no
			// notification happen.
			if ( this.HasActiveMaskCharacterAppearance )
			{
				this.activeMaskCharacterAppearanceHolder.Reset();
				this.NotifyPropChange( PropertyIds.ActiveMaskCharacterAppearance );
			}
		}

		#endregion ActiveMaskCharacterAppearance

		#region Appearance

		/// <summary>
		/// Gets the default Appearance object for the UltraPenInputPanel
		/// </summary>
		[ LocalizedCategory("LC_Appearance")
		, LocalizedDescription("LD_UltraPenInputPanel_P_Appearance")
		, DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )
		]
		public AppearanceBase Appearance
		{
			// Base appearance of the control. It follows the same lazy-holder pattern as the other
			// seven appearances.
			get
			{ 
				if ( null == this.appearanceHolder )
                {
                    this.appearanceHolder = new AppearanceHolder();
                    this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
				
				// Reading this property can create the `Appearances` collection as a side effect,
				// through its getter.
				this.appearanceHolder.Collection = this.Appearances;	
				return this.appearanceHolder.Appearance;
			}

			set
			{
                // A null value passes this check whenever the holder has no appearance, so
                // assigning null still sets the holder and raises a notification.
                if ( null == this.appearanceHolder || !this.appearanceHolder.HasAppearance || value != this.appearanceHolder.Appearance )
                {
                    if ( null == this.appearanceHolder )
					{
                        this.appearanceHolder = new AppearanceHolder();
                        this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}
						
					this.appearanceHolder.Collection = this.Appearances;
					this.appearanceHolder.Appearance = value;

					// Notifies with the `Appearance` id only. Changes inside the appearance object
					// arrive separately through the subscribed handler.
					this.NotifyPropChange( PropertyIds.Appearance );
				}
			}
		}

		/// <summary>
		/// Returns true of a control has its own AppearanceHolder for this appearance, false otherwise holder
		/// </summary>
		[ Browsable( false )
		, DesignerSerializationVisibility ( DesignerSerializationVisibility.Hidden)
		]
		public bool HasAppearance
		{
			// True only when an appearance was actually assigned or created through the holder.
			get { return ( null != this.appearanceHolder && this.appearanceHolder.HasAppearance ); }
		}

		// return true while deserializing if appearanceHolder is initialized and indeed has something to serialize
		//
		protected bool ShouldSerializeAppearance()
		{
			// Both conditions must hold. A holder that exists but reports nothing to serialize
			// keeps the property out of the designer code.
			return this.HasAppearance && this.appearanceHolder.ShouldSerialize();
		}

		// reset the appearance to default one
		//
		[ EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetAppearance()
		{
			// Clears the holder's appearance but keeps the holder and its subscription, so a later
			// read reuses it.
			if ( this.HasAppearance )
			{
				this.appearanceHolder.Reset();
				this.NotifyPropChange( PropertyIds.Appearance );
			}
		}

		#endregion Appearance

		#region Appearances

		/// <summary>
		/// Gets the collection of predefined Appearance objects
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraPenInputPanel_P_Appearances")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public AppearancesCollection Appearances
		{
			// Created on first read with this control as owner, and subscribed so changes to any
			// contained appearance raise `SubObjectPropChangeHandler`.
			get
			{
				if (this.appearances == null)
				{
					this.appearances = new AppearancesCollection( this );
					this.appearances.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.appearances;
			}
			set
			{
				// Assigning the same collection is a no-op. Assigning null is allowed, and the
				// next read then builds a fresh empty collection.
				if ( value != this.appearances )
				{
					// Unsubscribes from the outgoing collection so its later changes no longer
					// reach this control.
					if ( null != this.appearances)
						this.appearances.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

					this.appearances = value;

					// Null is skipped, so no handler is attached when the collection is cleared.
					if ( null != this.appearances )
						this.appearances.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
			}
		}

		// return true while deserializing if appearances is initialized and indeed has anything to serialize
		//
		[ EditorBrowsable( EditorBrowsableState.Never) ]
		protected bool ShouldSerializeAppearances()
		{
			// Serialized only when it holds at least one appearance. An empty or never-created
			// collection is left out.
			if ( null != this.appearances && this.appearances.Count > 0 )
				return true;
			return false;
		}

		// reset the collection to its initial state
		//
		[ EditorBrowsable( EditorBrowsableState.Never) ]
		public virtual void ResetAppearances()
		{
			// Drops the collection and its subscription without a notification. Holders keep their
			// old `Collection` until their appearance is next read or set, which reassigns it.
			if (this.appearances != null)
			{
				this.appearances.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				this.appearances = null;
			}
		}

		#endregion Appearances

		#region GesturePanelAppearance

		/// <summary>
		/// Gets/sets the appearance of the gesture panel
		/// </summary>
		[ LocalizedCategory("LC_Appearance")
		, LocalizedDescription("LD_UltraPenInputPanel_P_GesturePanelAppearance")
		, DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )
		]
		public AppearanceBase GesturePanelAppearance
		{
			// Same lazy-holder pattern, here for the gesture panel's appearance.
			get
			{ 
				if ( null == this.gesturePanelAppearanceHolder )
                {
                    this.gesturePanelAppearanceHolder = new AppearanceHolder();
					this.gesturePanelAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
				
				this.gesturePanelAppearanceHolder.Collection = this.Appearances;	
				return this.gesturePanelAppearanceHolder.Appearance;
			}

			set
			{
                // Skips only an identical, already-held appearance. A different object or a first
                // assignment always raises `GesturePanelAppearance`.
                if ( null == this.gesturePanelAppearanceHolder || !this.gesturePanelAppearanceHolder.HasAppearance || value != this.gesturePanelAppearanceHolder.Appearance )
                {
                    if ( null == this.gesturePanelAppearanceHolder )
					{
                        this.gesturePanelAppearanceHolder = new AppearanceHolder();
						this.gesturePanelAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}
						
					this.gesturePanelAppearanceHolder.Collection = this.Appearances;
					this.gesturePanelAppearanceHolder.Appearance = value;

					this.NotifyPropChange( PropertyIds.GesturePanelAppearance );
				}
			}
		}

		/// <summary>
		/// Returns true of a control has its own AppearanceHolder for this appearance, false otherwise holder
		/// </summary>
		[ Browsable( false )
		, DesignerSerializationVisibility ( DesignerSerializationVisibility.Hidden)
		]
		public bool HasGesturePanelAppearance
		{
			// Reads the field directly, so it does not allocate the holder.
			get { return ( null != this.gesturePanelAppearanceHolder && this.gesturePanelAppearanceHolder.HasAppearance ); }
		}

		// return true while deserializing if appearanceHolder is initialized and indeed has something to serialize
		//
		protected bool ShouldSerializeGesturePanelAppearance()
		{
			return this.HasGesturePanelAppearance && this.gesturePanelAppearanceHolder.ShouldSerialize();
		}

		// reset the appearance to default one
		//
		[ EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetGesturePanelAppearance()
		{
			// Notifies only when an appearance was actually cleared.
			if ( this.HasGesturePanelAppearance )
			{
				this.gesturePanelAppearanceHolder.Reset();
				this.NotifyPropChange( PropertyIds.GesturePanelAppearance );
			}
		}

		#endregion GesturePanelAppearance

		#region InkAreaAppearance

		/// <summary>
		/// Gets/sets the appearance of the area with placed ink strokes
		/// </summary>
		[ LocalizedCategory("LC_Appearance")
		, LocalizedDescription("LD_UltraPenInputPanel_P_InkAreaAppearance")
		, DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )
		]
		public AppearanceBase InkAreaAppearance
		{
			// Appearance for the ink area, created lazily and tied to the shared collection on
			// every read.
			get
			{ 
				if ( null == this.inkAreaAppearanceHolder )
                {
                    this.inkAreaAppearanceHolder = new AppearanceHolder();
					this.inkAreaAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
				
				this.inkAreaAppearanceHolder.Collection = this.Appearances;	
				return this.inkAreaAppearanceHolder.Appearance;
			}

			set
			{
                // Same-reference guard: re-assigning the current ink area appearance raises no
                // notification.
                if ( null == this.inkAreaAppearanceHolder || !this.inkAreaAppearanceHolder.HasAppearance || value != this.inkAreaAppearanceHolder.Appearance )
                {
                    if ( null == this.inkAreaAppearanceHolder )
					{
                        this.inkAreaAppearanceHolder = new AppearanceHolder();
						this.inkAreaAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}
						
					this.inkAreaAppearanceHolder.Collection = this.Appearances;
					this.inkAreaAppearanceHolder.Appearance = value;

					this.NotifyPropChange( PropertyIds.InkAreaAppearance );
				}
			}
		}

		/// <summary>
		/// Returns true of a control has its own AppearanceHolder for this appearance, false otherwise holder
		/// </summary>
		[ Browsable( false )
		, DesignerSerializationVisibility ( DesignerSerializationVisibility.Hidden)
		]
		public bool HasInkAreaAppearance
		{
			// False both before first use and after `ResetInkAreaAppearance`.
			get { return ( null != this.inkAreaAppearanceHolder && this.inkAreaAppearanceHolder.HasAppearance ); }
		}

		// return true while deserializing if appearanceHolder is initialized and indeed has something to serialize
		//
		protected bool ShouldSerializeInkAreaAppearance()
		{
			return this.HasInkAreaAppearance && this.inkAreaAppearanceHolder.ShouldSerialize();
		}

		// reset the appearance to default one
		//
		[ EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetInkAreaAppearance()
		{
			// The holder survives the reset, so `HasInkAreaAppearance` turns false while the
			// subscription stays in place.
			if ( this.HasInkAreaAppearance )
			{
				this.inkAreaAppearanceHolder.Reset();
				this.NotifyPropChange( PropertyIds.InkAreaAppearance );
			}
		}

		#endregion InkAreaAppearance

		#region InputMode

		[ LocalizedCategory("LC_Behavior")
		, LocalizedDescription("LD_UltraPenInputPanel_P_InputMode")
		]
		public InputMode InputMode
		{
			// Defaults to `InputMode.Ink`, the same value `ShouldSerializeInputMode` and
			// `ResetInputMode` compare against.
			get
			{ return this.inputMode; }

			set
			{
				if ( value != this.inputMode )
				{
					// Rejects integers cast to `InputMode` that match no named member. An
					// unchanged value returns before this check.
					if ( !Enum.IsDefined( typeof(InputMode), value ) )
						throw new InvalidEnumArgumentException( "Invalid value for InputMode!" );
							
					this.inputMode = value;
					// Marks the child elements of the control's main UI element dirty, so the
					// panel is rebuilt for the new mode.
					this.ControlUIElement.DirtyChildElements(true);
					this.NotifyPropChange	( PropertyIds.InputMode );
				}
			}
		}

		// return true while deserializing if property differs from a default value
		//
		protected internal bool ShouldSerializeInputMode()
		{
			// Only a mode other than `Ink` is written out, which keeps the default out of designer
			// code.
			return this.inputMode != InputMode.Ink;
		}

		// reset to the default value
		//
		[ EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetInputMode()
		{
			// Goes through the setter, so nothing is dirtied or notified when the mode is already
			// `Ink`.
			this.InputMode = InputMode.Ink;
		}

		#endregion InputMode

		#region InputModeSelectable

		[ LocalizedCategory("LC_Behavior")
		, LocalizedDescription("LD_UltraPenInputPanel_P_InputModeSelectable")
		]
		public bool InputModeSelectable
		{
			get { return this.inputModeSelectable; }

			set
			{
				// Unchanged values return early, so repeated assignments cost nothing.
				if ( value != this.inputModeSelectable )
				{
					this.inputModeSelectable = value;
					// Only the button area element is dirtied. Toggling this value leaves the ink
					// and text areas untouched.
					this.DirtyButtonAreaElement(true);	
					this.NotifyPropChange( PropertyIds.InputModeSelectable );
				}
			}
		}

		// return true while deserializing if property differs from a default value
		//
		protected internal bool ShouldSerializeInputModeSelectable()
		{
			// Default is `true`, matching the field initializer and `ResetInputModeSelectable`.
			bool defaultValue = true;
			return this.inputModeSelectable != defaultValue;
		}

		// reset to the default value
		//
		[ EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetInputModeSelectable()
		{
			// Uses the property so the button area is redrawn only if the value actually changes.
			this.InputModeSelectable = true;
		}

		#endregion InputModeSelectable

		#region InvalidMaskCharacterAppearance

		/// <summary>
		/// Gets the appearance with which invalid masked character is displayed.
		/// </summary>
		[ LocalizedCategory("LC_Appearance")
		, LocalizedDescription("LD_UltraPenInputPanel_P_InvalidMaskCharacterAppearance")
		, DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )
		]
		public AppearanceBase InvalidMaskCharacterAppearance
		{
			// Appearance for invalid mask characters, backed by a lazily created holder.
			get
			{ 
				if ( null == this.invalidMaskCharacterAppearanceHolder )
                {
                    this.invalidMaskCharacterAppearanceHolder = new AppearanceHolder();
					this.invalidMaskCharacterAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
				
				this.invalidMaskCharacterAppearanceHolder.Collection = this.Appearances;	
				return this.invalidMaskCharacterAppearanceHolder.Appearance;
			}

			set
			{
                // Guard skips the update only for the identical appearance already held. Otherwise
                // the holder is created if needed, relinked to `Appearances`, and assigned.
                if ( null == this.invalidMaskCharacterAppearanceHolder || !this.invalidMaskCharacterAppearanceHolder.HasAppearance || value != this.invalidMaskCharacterAppearanceHolder.Appearance )
                {
                    if ( null == this.invalidMaskCharacterAppearanceHolder )
					{
                        this.invalidMaskCharacterAppearanceHolder = new AppearanceHolder();
						this.invalidMaskCharacterAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}
						
					this.invalidMaskCharacterAppearanceHolder.Collection = this.Appearances;
					this.invalidMaskCharacterAppearanceHolder.Appearance = value;

					this.NotifyPropChange( PropertyIds.InvalidMaskCharacterAppearance );
				}
			}
		}

		/// <summary>
		/// Returns true of a control has its own AppearanceHolder for this appearance, false otherwise holder
		/// </summary>
		[ Browsable( false )
		, DesignerSerializationVisibility ( DesignerSerializationVisibility.Hidden)
		]
		public bool HasInvalidMaskCharacterAppearance
		{
			// Does not create the holder, unlike reading `InvalidMaskCharacterAppearance`.
			get { return ( null != this.invalidMaskCharacterAppearanceHolder && this.invalidMaskCharacterAppearanceHolder.HasAppearance ); }
		}

		// return true while deserializing if appearanceHolder is initialized and indeed has something to serialize
		//
		protected bool ShouldSerializeInvalidMaskCharacterAppearance()
		{
			return this.HasInvalidMaskCharacterAppearance && this.invalidMaskCharacterAppearanceHolder.ShouldSerialize();
		}

		// reset the appearance to default one
		//
		[ EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetInvalidMaskCharacterAppearance()
		{
			// Does nothing when no appearance was assigned, so no spurious property-change
			// notification is sent.
			if ( this.HasInvalidMaskCharacterAppearance )
			{
				this.invalidMaskCharacterAppearanceHolder.Reset();
				this.NotifyPropChange( PropertyIds.InvalidMaskCharacterAppearance );
			}
		}

		#endregion InvalidMaskCharacterAppearance

		#region MaskCharacterAppearance

		/// <summary>
		/// Gets the appearance with which masked character is displayed.
		/// </summary>
		[ LocalizedCategory("LC_Appearance")
		, LocalizedDescription("LD_UltraPenInputPanel_P_MaskCharacterAppearance")
		, DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )
		]
		public AppearanceBase MaskCharacterAppearance
		{
			// Appearance for mask characters that are neither active nor invalid, with the same
			// lazy holder handling.
			get
			{ 
				if ( null == this.maskCharacterAppearanceHolder )
                {
                    this.maskCharacterAppearanceHolder = new AppearanceHolder();
					this.maskCharacterAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
				
				this.maskCharacterAppearanceHolder.Collection = this.Appearances;	
				return this.maskCharacterAppearanceHolder.Appearance;
			}

			set
			{
                // First assignment always passes because the holder is null. Later ones pass
                // unless the same reference is already held.
                if ( null == this.maskCharacterAppearanceHolder || !this.maskCharacterAppearanceHolder.HasAppearance || value != this.maskCharacterAppearanceHolder.Appearance )
                {
                    if ( null == this.maskCharacterAppearanceHolder )
					{
                        this.maskCharacterAppearanceHolder = new AppearanceHolder();
						this.maskCharacterAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}
						
					this.maskCharacterAppearanceHolder.Collection = this.Appearances;
					this.maskCharacterAppearanceHolder.Appearance = value;

					this.NotifyPropChange( PropertyIds.MaskCharacterAppearance );
				}
			}
		}

		/// <summary>
		/// Returns true of a control has its own AppearanceHolder for this appearance, false otherwise holder
		/// </summary>
		[ Browsable( false )
		, DesignerSerializationVisibility ( DesignerSerializationVisibility.Hidden)
		]
		public bool HasMaskCharacterAppearance
		{
			// Combined null and content check, so designer code never sees a
			// `NullReferenceException`.
			get { return ( null != this.maskCharacterAppearanceHolder && this.maskCharacterAppearanceHolder.HasAppearance ); }
		}

		// return true while deserializing if appearanceHolder is initialized and indeed has something to serialize
		//
		protected bool ShouldSerializeMaskCharacterAppearance()
		{
			return this.HasMaskCharacterAppearance && this.maskCharacterAppearanceHolder.ShouldSerialize();
		}

		// reset the appearance to default one
		//
		[ EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetMaskCharacterAppearance()
		{
			// Keeps the holder object, so the next read returns an appearance from the same
			// holder.
			if ( this.HasMaskCharacterAppearance )
			{
				this.maskCharacterAppearanceHolder.Reset();
				this.NotifyPropChange( PropertyIds.MaskCharacterAppearance );
			}
		}

		#endregion MaskCharacterAppearance

		#region PenPressureIgnored

		[ LocalizedCategory("LC_Appearance"),
		LocalizedDescription("LD_UltraPenInputPanel_P_PenPressureIgnored") ]
		public bool PenPressureIgnored
		{
			get { return this.penPressureIgnored; }
			set 
			{
				// An unchanged value returns early, so the ink collector is touched only on a real
				// change.
				if ( value != this.penPressureIgnored )
				{
					this.penPressureIgnored = value;
					// Applied to the collector's default drawing attributes, which governs strokes
					// drawn after this point.
					this.InkCollector.DefaultDrawingAttributes.IgnorePressure = this.penPressureIgnored;
					this.NotifyPropChange( PropertyIds.PenPressureIgnored );
				}
			}
		}

		// reset to the default value
		//
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetPenPressureIgnored()
		{
			// False is the default: pen pressure is used unless this is set.
			this.PenPressureIgnored = false;
		}

		#endregion PenPressureIgnored

		#region PenThickness

		[ LocalizedCategory("LC_Appearance")
		, LocalizedDescription("LD_UltraPenInputPanel_P_PenThickness")
		]
		public int PenThickness
		{
			get { return this.penThickness; }

			set
			{
				// Comparison happens before validation, so assigning the current value never
				// throws.
				if ( value != this.penThickness )
				{
					// Inclusive range: 1 and 20 are accepted, 0 or 21 throw.
					if ( value < 1 || value > 20 )
						throw new InvalidEnumArgumentException( "Invalid value for PenThickness! Valid range is 1 to 20." );

					this.penThickness = value;

					// interpret pen thickness from pxels to ink space
					//
                    Point pt = new Point( this.penThickness, 0 );
                    // A cached `Graphics` for this control supplies the device context the
                    // pixel-to-ink-space conversion needs.
                    Graphics g = DrawUtility.GetCachedGraphics(this);
					// Converts the pixel width into ink-space units. For example, 3 pixels at 96
					// DPI with no view transform become about 79, since ink space uses 0.01 mm
					// units. Only X carries the width, and Y is passed as 0.
					this.InkCollector.Renderer.PixelToInkSpace( g, ref pt );
                    // Returned right after the conversion so the cached graphics is not held
                    // across the notification.
                    DrawUtility.ReleaseCachedGraphics(g);

					// Only the converted X value is used as the default stroke width for new ink.
					this.InkCollector.DefaultDrawingAttributes.Width = pt.X;

					this.NotifyPropChange( PropertyIds.PenThickness );
				}
			}
		}

		// return true while deserializing if property differs from a default value
		//
		protected internal bool ShouldSerializePenThickness()
		{
			// Compared against the same default constant the field starts with, so an untouched
			// value is not serialized.
			return this.penThickness != UltraInkProvider.DEFAULT_PEN_THICKNESS;
		}

		// reset to the default value
		//
		[ EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetPenThickness()
		{
			// Runs through the setter, so the ink-space width is recomputed as for any other
			// assignment.
			this.PenThickness = UltraInkProvider.DEFAULT_PEN_THICKNESS;
		}

		#endregion PenThickness

		#region ShowGesturePanel

		[ LocalizedCategory("LC_Appearance")
		, LocalizedDescription("LD_UltraPenInputPanel_P_ShowGesturePanel")
		]
		public bool ShowGesturePanel
		{
			get
			{
				return this.showGesturePanel;
			}
			set
			{
				// Unchanged values skip the relayout and notification.
				if ( value != this.showGesturePanel )
				{
					this.showGesturePanel = value;
					// Only the ink area element is dirtied when the gesture panel is shown or
					// hidden.
					this.DirtyInkAreaElement( true );
					this.NotifyPropChange( PropertyIds.ShowGesturePanel );
				}
			}
		}

		// return true while deserializing if property differs from a default value
		//
		protected internal bool ShouldSerializeShowGesturePanel()
		{
			// Default is `true`, matching the field initializer and `ResetShowGesturePanel`.
			bool defaultValue = true;
			return this.showGesturePanel != defaultValue;
		}

		// reset to the default value
		//
		[ EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetShowGesturePanel()
		{
			// Goes through the setter, so the ink area is dirtied only when the panel was hidden.
			this.ShowGesturePanel = true;
		}

		#endregion ShowGesturePanel

		#region TextAreaAppearance

		/// <summary>
		/// Gets/sets the appearance of the text area
		/// </summary>
		[ LocalizedCategory("LC_Appearance")
		, LocalizedDescription("LD_UltraPenInputPanel_P_TextAreaAppearance")
		, DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )
		]
		public AppearanceBase TextAreaAppearance
		{
			// Appearance for the text area. Reading it creates the holder and, if needed, the
			// `Appearances` collection.
			get
			{ 
				if ( null == this.textAreaAppearanceHolder )
                {
                    this.textAreaAppearanceHolder = new AppearanceHolder();
					this.textAreaAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
				
				this.textAreaAppearanceHolder.Collection = this.Appearances;	
				return this.textAreaAppearanceHolder.Appearance;
			}

			set
			{
                // Guard lets a null value through when no appearance is held, which still raises
                // `TextAreaAppearance`.
                if ( null == this.textAreaAppearanceHolder || !this.textAreaAppearanceHolder.HasAppearance || value != this.textAreaAppearanceHolder.Appearance )
                {
                    if ( null == this.textAreaAppearanceHolder )
					{
                        this.textAreaAppearanceHolder = new AppearanceHolder();
						this.textAreaAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}
						
					this.textAreaAppearanceHolder.Collection = this.Appearances;
					this.textAreaAppearanceHolder.Appearance = value;

					this.NotifyPropChange( PropertyIds.TextAreaAppearance );
				}
			}
		}

		/// <summary>
		/// Returns true of a control has its own AppearanceHolder for this appearance, false otherwise holder
		/// </summary>
		[ Browsable( false )
		, DesignerSerializationVisibility ( DesignerSerializationVisibility.Hidden)
		]
		public bool HasTextAreaAppearance
		{
			// Reports false until an appearance has been assigned or created through the holder.
			get { return ( null != this.textAreaAppearanceHolder && this.textAreaAppearanceHolder.HasAppearance ); }
		}

		// return true while deserializing if appearanceHolder is initialized and indeed has something to serialize
		//
		protected bool ShouldSerializeTextAreaAppearance()
		{
			return this.HasTextAreaAppearance && this.textAreaAppearanceHolder.ShouldSerialize();
		}

		// reset the appearance to default one
		//
		[ EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetTextAreaAppearance()
		{
			// Clears the held appearance and notifies. With nothing assigned, it returns without
			// notifying.
			if ( this.HasTextAreaAppearance )
			{
				this.textAreaAppearanceHolder.Reset();
				this.NotifyPropChange( PropertyIds.TextAreaAppearance );
			}
		}

		#endregion TextAreaAppearance

		#region TextRecognitionDelay

		[ LocalizedCategory("LC_Behavior")
		, LocalizedDescription("LD_UltraPenInputPanel_P_TextRecognitionDelay")
		]
		public int TextRecognitionDelay
		{
			get { return this.textRecognitionDelay; }

			set
			{
				// An equal value returns before the range check and the notification.
				if ( value != this.textRecognitionDelay )
				{
					// Inclusive range in milliseconds. For example, 299 throws, while 300 and
					// 10000 are accepted.
					if ( value < 300 || value > 10000)
						throw new InvalidEnumArgumentException( "Invalid value for TextRecognitionDelay! Valid range is 300 - 10,000" );
					
					// Only the stored value changes here. No UI element is dirtied, so readers of
					// this property see it on their next use.
					this.textRecognitionDelay = value;

					this.NotifyPropChange( PropertyIds.TextRecognitionDelay );
				}
			}
		}

		// return true while deserializing if property differs from a default value
		//
		protected internal bool ShouldSerializeTextRecognitionDelay()
		{
			// Compared against the same default constant the field starts with.
			return this.textRecognitionDelay != UltraInkProvider.DEFAULT_TEXT_RECOGNITION_DELAY;
		}

		// reset to the default value
		//
		[ EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetTextRecognitionDelay()
		{
			// Runs through the setter, so the default is subject to the same range check and
			// raises a notification only if the delay differs.
			this.TextRecognitionDelay = UltraInkProvider.DEFAULT_TEXT_RECOGNITION_DELAY;
		}

		#endregion TextRecognitionDelay

		#endregion Public Members
	}
}
