using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Microsoft.Win32;

using Infragistics.Shared;

using Design = System.Drawing.Design;

namespace Infragistics.Win.UltraWinEditors.UltraWinCalc
{
    #region CalculatorButton Class

    [TypeConverter(typeof(CalculatorButton.CalculatorButtonTypeConverter))]
    public class CalculatorButton : KeyedSubObjectBase
    {
        #region Members

        private bool visible = true;
        private int index = -1;
        private string text = string.Empty;
        private int keyCode = 0;
        private int keyCodeAlternate = 0;
        private AppearanceHolder appearanceHolder = null;
        private AppearanceHolder hotTrackingAppearanceHolder = null;

        private CalculatorButtonType type;

        private AccessibleObject accessibleObject = null;
        private string accessibleDescription = null;
        private string accessibleName = null;

        #endregion // Members

        #region Constructors

        /// <summary>
        ///  Constructor.
        /// </summary>
        public CalculatorButton( int Index )
            : this(
                true,
                GetBasicInitInfoFromIndex( Index ).Text,
                Index,
                GetBasicInitInfoFromIndex( Index ).Type,
                GetBasicInitInfoFromIndex( Index ).KeyCode,
                GetBasicInitInfoFromIndex( Index ).SecondaryKeyCode )
        {
        }

        /// <summary>
        ///  Constructor.
        /// </summary>
        internal CalculatorButton( bool Visible, string Text, int Index, CalculatorButtonType type, Keys keyCode, Keys keyCodeAlternate )
        {
            this.type = type;

            this.visible = Visible;
            this.text = Text;
            this.index = Index;
            this.keyCode = (int)keyCode;
            this.keyCodeAlternate = (int)keyCodeAlternate;
        }

        internal CalculatorButton( string buttonKey, CalculatorButtonType type )
        {
            this.Key = buttonKey;
            this.type = type;
        }

        #endregion // Constructors

        #region Properties

        #region Text

        /// <summary>
        ///  Gets or sets the type the button represents.
        /// </summary>
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
        public CalculatorButtonType Type
        {
            get
            {
                return this.type;
            }

            set
            {
                this.type = value;
            }
        }

        /// <summary>
        ///  Gets or sets the text for calculator.
        /// </summary>
        /// <remarks>
        ///  <p class="body">The <b>Text</b> property is used to display the text for each
        /// CalculatorButton.  To add button text, you click on the property then on the
        /// ellipses.  This will bring up a dialog box in which you may enter the text
        /// you would like to display each calculator button.</p>
        /// </remarks>
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
        [LocalizedDescription("LD_CalculatorButton_P_Text")]
        [LocalizedCategory("LC_Appearance")]
        public string Text
        {
            get
            {
                return this.text;
            }

            set
            {
                this.text = value;
                this.NotifyPropChange( PropertyID.Text );
            }
        }

        #endregion // Text

        #region KeyCode

        /// <summary>
        ///  Gets or sets value of the key object.
        /// </summary>
        [Browsable( false )]
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
        public int KeyCodeValue
        {
            get
            {
                return this.keyCode;
            }

            set
            {
                // Unlike the KeyCode setter path through ResetKeyCode, this does not notify. The
                // designer uses this int form to persist the value, because KeyCode itself is
                // hidden from serialization.
                this.keyCode = value;
            }
        }

        /// <summary>
        /// An integer value containing a Keys enumeration value.
        /// </summary>
        [LocalizedCategory("LC_Appearance")]
        [LocalizedDescription("LD_CalculatorButton_P_KeyCode")]
        [Editor( typeof( Infragistics.Win.UltraWinEditors.UltraWinCalc.KeyCodeUIEditor ), typeof( Design.UITypeEditor ) )]
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
        [TypeConverter( typeof( Infragistics.Win.UltraWinEditors.UltraWinCalc.KeyCodeTypeConverter ) )]
        public Keys KeyCode
        {
            get
            {
                return (Keys)this.keyCode;
            }

            set
            {
                this.keyCode = (int)value;
            }
        }

        /// <summary>
        /// This method returns true if the KeyCode property value is not
        /// the default value.
        /// </summary>
        /// <returns>Specifies whether the KeyCode value is the default value or not.</returns>
        [ EditorBrowsable( EditorBrowsableState.Never ) ]
        public bool ShouldSerializeKeyCode()
        {
            // A keyCode of 0 counts as a change for entries whose primary key is nonzero, so
            // clearing the shortcut is persisted.
            return this.keyCode != (int)GetBasicInitInfoFromIndex( this.index ).KeyCode;
        }

        /// <summary>
        /// This method will reset the KeyCode property to its default value.
        /// </summary>
        [ EditorBrowsable( EditorBrowsableState.Never ) ]
        public void ResetKeyCode()
        {
            if ( this.ShouldSerializeKeyCode( ) )
            {
                this.keyCode = (int)GetBasicInitInfoFromIndex( this.index ).KeyCode;
                this.NotifyPropChange( PropertyID.KeyCode );
            }
        }

        #endregion // KeyCode

        #region KeyCodeAlternate

        /// <summary>
        /// An integer value containing a Keys enumeration value.
        /// </summary>
        [ Browsable( false ) ]
        [ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
        public int KeyCodeAlternateValue
        {
            get { return this.keyCodeAlternate; }
            set { this.keyCodeAlternate = value; }
        }

        /// <summary>
        /// An integer value containing a Keys enumeration value.
        /// </summary>
        [TypeConverter(typeof(KeyCodeTypeConverter))]
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_CalculatorButton_P_KeyCodeAlternate")]
		[Editor( typeof( Infragistics.Win.UltraWinEditors.UltraWinCalc.KeyCodeUIEditor ), typeof( Design.UITypeEditor ) )]
        public Keys KeyCodeAlternate
        {
            get
            {
                return ( Keys )this.keyCodeAlternate;
            }
            set
            {
                this.keyCodeAlternate = ( int )value;
            }
        }

        /// <summary>
        /// This method returns true if the KeyCode property value is not
        /// the default value.
        /// </summary>
        /// <returns>Specifies whether the KeyCode value is the default value or not.</returns>
        [ EditorBrowsable( EditorBrowsableState.Never ) ]
        public bool ShouldSerializeKeyCodeAlternate()
        {
            // Most entries have 0 as their alternate default. For those, any nonzero alternate key
            // is persisted, and clearing it back to 0 is not.
            return ( this.keyCodeAlternate != (int)GetBasicInitInfoFromIndex( this.index ).SecondaryKeyCode );
        }

        /// <summary>
        /// This method will reset the KeyCode property to its default value.
        /// </summary>
        [ EditorBrowsable( EditorBrowsableState.Never ) ]
        public void ResetKeyCodeAlternate()
        {
            if ( this.ShouldSerializeKeyCodeAlternate() )
            {
                this.keyCodeAlternate = (int)GetBasicInitInfoFromIndex( this.index ).SecondaryKeyCode;
                this.NotifyPropChange( PropertyID.KeyCodeAlternate );
            }
        }

        #endregion // KeyCodeAlternate

        #region Index

        /// <summary>
        ///  The index of the button.
        /// </summary>
        internal int Index
        {
            get
            {
                return this.index;
            }

            set
            {
                this.index = value;
            }
        }

        #endregion // Index

        #region Visible

        /// <summary>
        ///  Determines whether the particular button is visible.
        /// </summary>
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_CalculatorButton_P_Visible")]
        public bool Visible
        {
            get
            {
                return this.visible;
            }
            set
            {
                this.visible = value;
                this.NotifyPropChange( PropertyID.Visible );
            }
        }

        #endregion // Visible

        #region Appearance

        /// <summary>
        /// Returns or sets an <see cref="Infragistics.Win.AppearanceBase"/> object that defines the formatting attributes applied to the object.
        /// </summary>
        /// <remarks>
        /// <p class="body">Returns or sets an <see cref="Infragistics.Win.AppearanceBase"/> object that defines the display attributes that should be used 
        /// for an object. <see cref="AppearanceHolder"/> object.  The <b>Appearance</b> object allows you to customize 
        /// the display of an object by specifying colors, backdrop, font, etc.  At design time,
        /// an object's appearance may be set from Properties window at design time by accessing 
        /// the object's Appearance property.</p>
        /// <p class="body">More than one object may share the same appearance if the same appearance
        /// object is referenced by more than one object.</p>
        /// <p class="body">When the appearance of an object is modified, the object is updated to 
        /// reflect the new formatting.</p>
        /// </remarks>
        /// <value>Returns or sets an <see cref="Infragistics.Win.AppearanceBase"/> object that defines the formatting attributes applied to the object.</value>
		[LocalizedDescription("LD_CalculatorButton_P_Appearance")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
        public Infragistics.Win.AppearanceBase Appearance
        {
            get
            {
                if ( null == this.appearanceHolder )
                {
                    this.appearanceHolder = new AppearanceHolder();
                    // The handler is hooked only when the holder is created, so the owner is
                    // notified once per holder and not once per access. Changes inside the
                    // appearance flow through OnSubObjectPropChanged.
                    this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
                }

                return this.appearanceHolder.Appearance;
            }

            set
            {
                // Assigns and notifies when there is no holder yet, when the holder has no
                // appearance, or when the value differs. Reassigning the same appearance object is
                // ignored.
                if ( null == this.appearanceHolder || !this.appearanceHolder.HasAppearance ||
                    value != this.appearanceHolder.Appearance )
                {
                    if ( null == this.appearanceHolder )
                    {
                        this.appearanceHolder = new AppearanceHolder();
                        this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
                    }

                    this.appearanceHolder.Appearance = value;
                    this.NotifyPropChange( PropertyID.Appearance );
                }
            }
        }

        #endregion // Appearance

        #region HotTrackingAppearance

        /// <summary>
        /// Returns or sets an Infragistics.Win.AppearanceBase object that defines the formatting attributes applied to the object.
        /// </summary>
        [LocalizedCategory("LC_Appearance")]
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
		[LocalizedDescription("LD_CalculatorButton_P_HotTrackingAppearance")]
        public Infragistics.Win.AppearanceBase HotTrackingAppearance
        {
            get
            {
                if ( null == this.hotTrackingAppearanceHolder )
                {
                    this.hotTrackingAppearanceHolder = new AppearanceHolder();
                    // The holder is created on first read, so reading this property attaches a
                    // holder even if it is never set.
                    this.hotTrackingAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
                }

                return this.hotTrackingAppearanceHolder.Appearance;
            }

            set
            {
                if ( null == this.hotTrackingAppearanceHolder || 
                    !this.hotTrackingAppearanceHolder.HasAppearance ||
                    value != this.hotTrackingAppearanceHolder.Appearance )
                {
                    if ( null == this.hotTrackingAppearanceHolder )
                    {
                        this.hotTrackingAppearanceHolder = new AppearanceHolder();
                        this.hotTrackingAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
                    }

                    this.hotTrackingAppearanceHolder.Appearance = value;
                    // Notifies with PropertyID.Appearance, the same ID the normal appearance uses,
                    // so listeners cannot tell which of the two appearances changed.
                    this.NotifyPropChange( PropertyID.Appearance );
                }
            }
        }

        #endregion // HotTrackingAppearance

        #region AccessibilityObject

        /// <summary>
		/// Accessibility information of this calculator button. Read-only.
        /// </summary>
        /// <remarks>
        /// <para class="body">
        /// This provides programmatic acces to this calculator button's accessibility 
        /// information. As a user you can simply ignore this property and the underlying 
        /// accessibility information will be automatically provided to clients as needed.
        /// </para>
        /// <para class="body">
        /// As a user you typically work with the managed ('base',
        /// 'wrapper') versions of these classes instead of the interop (COM) based ones. You
        /// can cast what is returned by this property to a <see cref="CalculatorButtonAccessibleObject"/>.
        /// </para>
        /// <para class="body">
        /// You can supply custom information (such as a <see cref="AccessibleName"/>) to
        /// this object or you can create one that wraps this object and override its
        /// properties to return custom information.
        /// </para>
        /// </remarks>
        [Browsable( false )]
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
        public AccessibleObject AccessibilityObject
        {
            get
            {
                // Created once and cached for the button's lifetime, so an override of
                // CreateAccessibilityInstance takes effect only on first access.
                if ( null == this.accessibleObject )
                    this.accessibleObject = this.CreateAccessibilityInstance();

                return this.accessibleObject;
            }
        }

        /// <summary>
		/// Description of a calculator button for accessibility clients.
        /// </summary>
        [LocalizedCategory("LC_Accessibility")]
		[LocalizedDescription("LD_CalculatorButton_P_AccessibleDescription")]
        [DefaultValue( null )]
        [Localizable( true )]
        public string AccessibleDescription 
        { 
            get
            {
                return this.accessibleDescription;
            }
            set
            {
                this.accessibleDescription = value;
            }
        }

        /// <summary>
		/// Name of a calculator button for accessibility clients.
        /// </summary>
        [LocalizedCategory("LC_Accessibility")]
		[LocalizedDescription("LD_CalculatorButton_P_AccessibleName")]
        [DefaultValue( null )]
        [Localizable( true )]
        public string AccessibleName 
        { 
            get
            {
                return this.accessibleName;
            }
            set
            {
                this.accessibleName = value;
            }
        }

        #endregion // AccessibilityObject

        #endregion Properties

        #region Methods

        #region ToolStripShouldSerialize

        // We want to know if the toolstrip wants to serialize and therefore if
        // we need to add a new instance.
        //
        // For property serialization support we need this to be default
        // visibility... even though it is now never visible.
        //
        // We could do this via type converter too, but the base serializer wants
        // to serialize this guy, even thoug the converter says it is not visible.
        // It was causing duplicate CalculatorButtons constructions.
        [ EditorBrowsable( EditorBrowsableState.Never ) ]
        internal bool ButtonShouldSerialize
        {
            get
            {
                // Returns true when any setting differs from its table default. The collection
                // serializer uses it to decide whether a button instance needs emitting at all.
                // AccessibleDescription is checked directly against null because it has no
                // ShouldSerialize method, and AccessibleName is not checked.
                return
                    this.ShouldSerializeAppearance() ||	this.ShouldSerializeHotTrackingAppearance() ||
                    this.ShouldSerializeTag() || this.ShouldSerializeType() || this.ShouldSerializeText() ||
                    this.ShouldSerializeVisible() || this.ShouldSerializeKeyCode() ||
                    null != this.accessibleDescription || this.ShouldSerializeKeyCodeAlternate();
            }
        }

        #endregion // ToolStripShouldSerialize

        #region Reset Methods

        /// <summary>
        ///  Resets the appearance of the calculator.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public void ResetAppearance()
        {
            if ( this.HasAppearance )
            {
                this.appearanceHolder.Reset();
                this.NotifyPropChange( PropertyID.Appearance );
            }
        }

        /// <summary>
        ///  Resets the hot tracking appearance of the calculator.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public void ResetHotTrackingAppearance()
        {
            if ( this.HasHotTrackingAppearance )
            {
                this.hotTrackingAppearanceHolder.Reset();
                // Raises the same Appearance property ID as ResetAppearance.
                this.NotifyPropChange( PropertyID.Appearance );
            }
        }

        /// <summary>
        ///  Resets the visible property.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public void ResetVisible()
        {
            if ( this.visible != true )
            {
                this.visible = true;
                this.NotifyPropChange( PropertyID.Visible );
            }
        }

        /// <summary>
        ///  Resets the Text of the button.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public void ResetText()
        {
            if ( this.ShouldSerializeText() )
            {
                this.text = GetBasicInitInfoFromIndex( this.index ).Text;
                this.NotifyPropChange( PropertyID.Text );
            }
        }

        // Reset the Key as well otherwise it won't be persisted.
        // 
        /// <summary>
        ///  Resets the Key of the button.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public override void ResetKey()
        {
            if ( this.ShouldSerializeKey() )
            {
                // The default key is the default label text from the table, for example "MC" for
                // index 0. No change notification is raised here, unlike ResetText.
                this.Key = GetBasicInitInfoFromIndex( this.index ).Text;
            }
        }

        /// <summary>
        ///  Resets the Type of the button.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public void ResetType()
        {
            if ( this.ShouldSerializeType() )
            {
                // No change notification is raised here, and the Type setter does not notify
                // either, so type changes reach listeners only through other means.
                this.type = GetBasicInitInfoFromIndex( this.index ).Type;
            }
        }

        #endregion // Reset Methods

        #region HasAppearance, HasHotTrackingAppearance

        /// <summary>
        /// Returns true if this object has an Appearance.
        /// </summary>
        /// <value>Returns true if this object has an Appearance.</value>
        [Browsable(false)]
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
        public bool HasAppearance
        {
            get
            {
                return ( null != this.appearanceHolder && this.appearanceHolder.HasAppearance );
            }
        }

        /// <summary>
        /// Returns true if this object has a HotTracking Appearance.
        /// </summary>
        /// <value>Returns true if this object has an HotTracking Appearance.</value>
        [Browsable(false)]
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
        public bool HasHotTrackingAppearance
        {
            get
            {
                return ( null != this.hotTrackingAppearanceHolder && this.hotTrackingAppearanceHolder.HasAppearance );
            }
        }

        #endregion // HasAppearance

        #region ShouldSerialize Methods

        /// <summary>
        /// Determines if the key property should be serialized.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public override bool ShouldSerializeKey()
        {
            // Always true, so the key is written even when it equals its default. ResetKey tests
            // this first, so ResetKey always runs its reset.
            return true;
        }

        /// <summary>
        /// Determines if the appearance property should be serialized.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public bool ShouldSerializeAppearance()
        {
            return this.HasAppearance && this.appearanceHolder.ShouldSerialize();
        }

        /// <summary>
        /// Determines if the HotTrackingAppearance property should be serialized.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public bool ShouldSerializeHotTrackingAppearance()
        {
            return this.HasHotTrackingAppearance && this.hotTrackingAppearanceHolder.ShouldSerialize();
        }

        /// <summary>
        /// Determines if the visible property should be serialized.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public bool ShouldSerializeVisible()
        {
            return this.visible != ( true );
        }

        /// <summary>
        /// Determines if the text property should be serialized.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public bool ShouldSerializeText()
        {
            return ( this.text != GetBasicInitInfoFromIndex( this.index ).Text );
        }

        /// <summary>
        /// Determines if the <see cref="Type"/> should be serialized.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public bool ShouldSerializeType()
        {
            return this.type != GetBasicInitInfoFromIndex( this.index ).Type;
        }

        #endregion // ShouldSerialize Methods

        #region Internal Methods

        #region ResolveAppearance

        /// <summary>
        /// Used internally to resolve the appearance for this CalculatorButton.
        /// </summary>
        /// <param name="element">Used internally to resolve the appearance for this CalculatorButton.</param>
        /// <param name="appData">Used internally to resolve the appearance for this CalculatorButton.</param>
        /// <param name="requestedProps">Used internally to resolve the appearance for this CalculatorButton.</param>
        internal void ResolveAppearance(CalculatorButtonUIElement element, ref AppearanceData appData, ref AppearancePropFlags requestedProps )
        {
            if ( this.HasAppearance )
            {
                this.appearanceHolder.Appearance.MergeData( ref appData, ref requestedProps );

                // The button's own appearance has supplied every requested property, so the
                // calculator-level defaults are skipped.
                if ( 0 == requestedProps )
                    return;
            }

            // The order sets precedence: button appearance first, then the calculator's button
            // appearance, then the fixed fallbacks below. Each step only fills properties still
            // flagged in requestedProps.
            element.UltraCalculator.ResolveButtonAppearance( ref appData, ref requestedProps );

            if ( 0 != ( requestedProps & AppearancePropFlags.ForeColor ) &&
                 !appData.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) )
            {
                // The last fallback for fore color is the per-index table color, for example red
                // for "MC" and blue for the digits. It is used only when neither appearance set a
                // fore color.
                appData.ForeColor = GetBasicInitInfoFromIndex( this.Index ).ForeColor;
                requestedProps &= ~AppearancePropFlags.ForeColor;
            }

            if ( 0 != ( requestedProps & AppearancePropFlags.TextHAlign ) &&
                 !appData.HasPropertyBeenSet( AppearancePropFlags.TextHAlign ) )
            {
                // Text is centered by default. This applies only if nothing earlier set it.
                appData.TextHAlign = Infragistics.Win.HAlign.Center;
                requestedProps &= ~AppearancePropFlags.TextHAlign;
            }

            if ( 0 != ( requestedProps & AppearancePropFlags.TextVAlign ) &&
                 !appData.HasPropertyBeenSet( AppearancePropFlags.TextVAlign ) )
            {
                appData.TextVAlign = Infragistics.Win.VAlign.Middle;
                requestedProps &= ~AppearancePropFlags.TextVAlign;
            }
        }

        #endregion // ResolveAppearance

        #region ResolveHotTrackingAppearance

        /// <summary>
        /// Used internally to resolve the appearance for this CalculatorButton.
        /// </summary>
        /// <param name="element">Used internally to resolve the appearance for this CalculatorButton.</param>
        /// <param name="appData">Used internally to resolve the appearance for this CalculatorButton.</param>
        /// <param name="requestedProps">Used internally to resolve the appearance for this CalculatorButton.</param>
        internal void ResolveHotTrackingAppearance(CalculatorButtonUIElement element, ref AppearanceData appData, ref AppearancePropFlags requestedProps )
        {
            if ( this.HasHotTrackingAppearance )
            {
                this.hotTrackingAppearanceHolder.Appearance.MergeData( ref appData, ref requestedProps );

                if ( 0 == requestedProps )
                    return;
            }

            // Hot tracking has no per-index or alignment fallbacks. Anything not set by the button
            // or the calculator's hot-tracking appearance stays unresolved.
            element.UltraCalculator.ResolveHotTrackingAppearance( ref appData, ref requestedProps );
        }

        #endregion // ResolveHotTrackingAppearance

        #region GetBasicInitInfoFromIndex

		/// <summary>
		/// Shared table of per-index defaults: label, type, primary and alternate shortcut, and
		/// default fore color. The ShouldSerialize and Reset methods compare against this table, so
		/// reordering or inserting entries changes which settings count as defaults for every
		/// existing button index. An index outside the table throws IndexOutOfRangeException, so a
		/// button built with the (string, type) constructor keeps index -1 and any default lookup
		/// on it throws.
		/// </summary>
		internal static CalculatorButtonInitializationInfo GetBasicInitInfoFromIndex( int index )
        {
			// Built lazily on first use and never rebuilt. The check is not locked, so two threads
			// racing here may each build a table; both tables hold the same values.
			if ( null == CalculatorButton.items )
			{
				CalculatorButton.items = new CalculatorButtonInitializationInfo[]
				{
					new CalculatorButtonInitializationInfo( Keys.L | Keys.Control								,	0		, "MC" , CalculatorButtonType.ActionButton										, Color.Red ),
					new CalculatorButtonInitializationInfo( Keys.R | Keys.Control								,	0		, "MR" , CalculatorButtonType.ActionButton										, Color.Red ),
					new CalculatorButtonInitializationInfo( Keys.M | Keys.Control								,	0		, "MS" , CalculatorButtonType.ActionButton										, Color.Red ),
					new CalculatorButtonInitializationInfo( Keys.P | Keys.Control								,	0		, "M+" , CalculatorButtonType.ActionButton										, Color.Red ),
					new CalculatorButtonInitializationInfo( Keys.D7												,	Keys.NumPad7, "7"  , CalculatorButtonType.Numeric													, Color.Blue ),
					new CalculatorButtonInitializationInfo( Keys.D4												,	Keys.NumPad4, "4"  , CalculatorButtonType.Numeric													, Color.Blue ),
					new CalculatorButtonInitializationInfo( Keys.D1												,	Keys.NumPad1, "1"  , CalculatorButtonType.Numeric													, Color.Blue ),
					new CalculatorButtonInitializationInfo( Keys.D0												,	Keys.NumPad0, "0"  , CalculatorButtonType.Numeric													, Color.Blue ),
					new CalculatorButtonInitializationInfo( Keys.D8												,	Keys.NumPad8, "8"  , CalculatorButtonType.Numeric													, Color.Blue ),
					new CalculatorButtonInitializationInfo( Keys.D5												,	Keys.NumPad5, "5"  , CalculatorButtonType.Numeric													, Color.Blue ),
					new CalculatorButtonInitializationInfo( Keys.D2												,	Keys.NumPad2, "2"  , CalculatorButtonType.Numeric													, Color.Blue ),
					new CalculatorButtonInitializationInfo( Keys.F9												,	0		, "+/-", CalculatorButtonType.OperatorImmediateAction											, Color.Blue ),
					new CalculatorButtonInitializationInfo( Keys.D9												,	Keys.NumPad9, "9"  , CalculatorButtonType.Numeric													, Color.Blue ),
					new CalculatorButtonInitializationInfo( Keys.D6												,	Keys.NumPad6, "6"  , CalculatorButtonType.Numeric													, Color.Blue ),
					new CalculatorButtonInitializationInfo( Keys.D3												,	Keys.NumPad3, "3"  , CalculatorButtonType.Numeric													, Color.Blue ),
					new CalculatorButtonInitializationInfo( Keys.Decimal										,	Keys.OemPeriod, "." , CalculatorButtonType.Numeric													, Color.Blue ),
					new CalculatorButtonInitializationInfo( Keys.OemQuestion										,	Keys.Divide	, "/" , CalculatorButtonType.Operator													, Color.Red ),
					new CalculatorButtonInitializationInfo( Keys.D8 | Keys.Shift								,	Keys.Multiply, "*" , CalculatorButtonType.Operator													, Color.Red ),
					new CalculatorButtonInitializationInfo( Keys.OemMinus										,	Keys.Subtract, "-" , CalculatorButtonType.Operator													, Color.Red ),
                    new CalculatorButtonInitializationInfo( Keys.Oemplus | Keys.Shift							,	Keys.Add	, "+" , CalculatorButtonType.Operator													, Color.Red ),
					new CalculatorButtonInitializationInfo( Keys.D2 | Keys.Shift								,	0		, "sqrt" , CalculatorButtonType.OperatorImmediateAction										, Color.Blue ),
					new CalculatorButtonInitializationInfo( Keys.D5 | Keys.Shift								,	0		, "%" , CalculatorButtonType.OperatorPerformImmediateThenPendingCalculations				, Color.Blue ),
					new CalculatorButtonInitializationInfo( Keys.R												,	0		, "1/x"  , CalculatorButtonType.OperatorImmediateAction										, Color.Blue ),
					new CalculatorButtonInitializationInfo( Keys.Enter											,	Keys.Oemplus, "=" , CalculatorButtonType.OperatorPerformPendingCalculations					, Color.Red ),
					new CalculatorButtonInitializationInfo( Keys.F1 | Keys.Shift								,	0		, "C1"   , CalculatorButtonType.ActionButton														, Color.Blue ),
					new CalculatorButtonInitializationInfo( Keys.F2 | Keys.Shift								,	0		, "C2" , CalculatorButtonType.ActionButton														, Color.Blue ),
					new CalculatorButtonInitializationInfo( Keys.F15											,	0		, "C3" , CalculatorButtonType.ActionButton														, Color.Blue ),
					new CalculatorButtonInitializationInfo( Keys.F16											,	0		, "C4" , CalculatorButtonType.ActionButton														, Color.Blue ),
					new CalculatorButtonInitializationInfo( Keys.F13											,	0		, "C5"   , CalculatorButtonType.ActionButton														, Color.Blue ),
					new CalculatorButtonInitializationInfo( Keys.F14											,	0		, "C6"   , CalculatorButtonType.ActionButton														, Color.Blue ),
					new CalculatorButtonInitializationInfo( Keys.F15											,	0		, "C7" , CalculatorButtonType.ActionButton														, Color.Blue ),
					new CalculatorButtonInitializationInfo( Keys.F16											,	0		, "C8" , CalculatorButtonType.ActionButton														, Color.Blue ),
					new CalculatorButtonInitializationInfo( Keys.Back											,	0		, "Backspace"   , CalculatorButtonType.ActionButton											, Color.Red ),
					new CalculatorButtonInitializationInfo( Keys.Delete											,	0		, "CE"  , CalculatorButtonType.ActionButton													, Color.Red ),
					new CalculatorButtonInitializationInfo( Keys.Escape											,	0		, "C"   , CalculatorButtonType.ActionButton													, Color.Red )
				};
			}

			// Index is the position in the table above. For example, index 0 yields "MC" with
			// Ctrl+L, and index 4 yields "7" with D7 and NumPad7 as its alternate.
			return CalculatorButton.items[ index ];
        }

        #endregion // GetBasicInitInfoFromIndex

        #region ResetAll

        /// <summary>
        /// Restores every table default except Type and AccessibleName. ResetKey runs before
        /// ResetText, but both read the table, so their order does not matter. Each reset needs a
        /// valid index.
        /// </summary>
        internal void ResetAll()
        {
            this.ResetAppearance();
            this.ResetHotTrackingAppearance();
            this.ResetKey();
            this.ResetTag();
            this.ResetText();
            this.ResetVisible();
            this.ResetKeyCode();
            this.ResetKeyCodeAlternate();
            this.accessibleDescription = null;
        }
        #endregion // ResetAll

        #endregion // Internal Methods

        #region ToString

        /// <summary>
        ///  Overrides ToString to get the value of the text property.
        /// </summary>
        /// <returns>Returns the value of the Text property.</returns>
        public override string ToString()
        {
            // The fallback order is text, then key, then index. A button built from a key alone
            // shows "Key = ..." until it gets text. A null Text or Key is not equal to
            // string.Empty, so it is concatenated as empty.
            if ( this.Text != string.Empty )
                return "Text = " + this.Text;
            else if ( this.Key != string.Empty )
                return "Key = " + this.Key;
            else
                return "Index = " + this.Index.ToString();
        }

        #endregion // ToString

        #region OnSubObjectPropChanged

        /// <summary>
        ///  Called when a property of the subobject has changed.
        /// </summary>
        protected override void OnSubObjectPropChanged(PropChangeInfo propChange)
        {
            // Changes inside an appearance are reported to listeners as a Buttons change, with the
            // original change nested inside.
            this.NotifyPropChange( PropertyID.Buttons, propChange );
        }

        #endregion

        #region CreateAccessibilityInstance

        /// <summary>
		/// Returns instance of an accesibility object for the calculator button.
        /// </summary>
        /// <returns>The accessibility object for the calculator button.</returns>
        /// <remarks>Subclasses can override this method to provide custom accessibility objects.</remarks>
        protected virtual AccessibleObject CreateAccessibilityInstance()
        {
            // The wrapper's AccessibleObject is handed out, not the wrapper itself.
            return ( new CalculatorButtonAccessibleObject(this) ).AccessibleObject;
        }

        #endregion // CreateAccessibilityInstance

        #endregion // Methods

        #region Static Members

		private static CalculatorButtonInitializationInfo[] items = null;

		#endregion // Static Members

        #region CalculatorButtonTypeConverter

        /// <summary>
        ///  Initialize the CalculatorButtonTypeConverter class.
        /// </summary>
        public sealed class CalculatorButtonTypeConverter : ExpandableObjectConverter
        {
            /// <summary>
            ///  Determines whether the column header has a conversion to InstanceDescriptor object that will
            /// serialize the CalculatorButton object.
            /// </summary>
            /// <param name="context">A TypeDescriptor object that can be used to obtain context information.</param>
            /// <param name="destinationType">The destination type information.</param>
            /// <returns>Returns true if the type of object is an InstanceDescriptorObject or the base is true.</returns>
            public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
            {
                if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor))
                {
                    return true;
                }

                return base.CanConvertTo(context, destinationType);
            }

            /// <summary>
            ///  Sets up the CalculatorButton to serialize the Index which will
            /// be used to create all the information for the CalculatorButton.
            /// </summary>
            public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
            {
                if (destinationType == null)
                {
                    // Raised before any conversion is attempted, which matches the base
                    // converter's contract for a null destination type.
                    throw new ArgumentNullException(SR.GetString("LE_V2_Exception_0"));
                }
                if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor) && value is CalculatorButton)
                {
                    CalculatorButton c = (CalculatorButton)value;

                    // The public int constructor must keep exactly this signature. If it is
                    // renamed or its parameters change, ctor is null and the code falls back to
                    // base conversion, so buttons stop round-tripping through designer code.
                    System.Reflection.ConstructorInfo ctor = typeof(CalculatorButton).GetConstructor(new Type[] { typeof(int) });

                    if (ctor != null)
                    {
                        // Only the index goes into the InstanceDescriptor. Generated code
                        // therefore calls CalculatorButton(int), which rebuilds every default from
                        // the table, and changed properties are emitted afterwards as separate
                        // assignments. The final false marks the descriptor as incomplete, so the
                        // serializer still writes those property assignments.
                        return new System.ComponentModel.Design.Serialization.InstanceDescriptor(ctor, new object[] { c.Index}, false);
                    }
                }

                return base.ConvertTo(context, culture, value, destinationType);
            }

        }//CalculatorButtonTypeConverter
        #endregion //CalculatorButtonTypeConverter	

        #region CalculatorButtonAccessibleObject

        /// <summary>
		/// An accesibility wrapper for a calculator button.
        /// </summary>
        /// <remarks>
        /// <para class="body">
        /// <b>Central to accessibility.</b> All accessibility classes derive from
		/// <see cref="AccessibleObjectWrapper"/>. Read that topic for a conceptual overview 
        /// of what accessibility support implies.
        /// </para>
        /// </remarks>
        public class CalculatorButtonAccessibleObject : AccessibleObjectWrapper
        {
            private CalculatorButton button = null;

            /// <summary>
            /// Initializes a new instance of <see cref="CalculatorButtonAccessibleObject"/> class.
            /// </summary>
            /// <param name="button">Underlying <see cref="CalculatorButton"/>.</param>
            public CalculatorButtonAccessibleObject(CalculatorButton button)
            {
                this.button = button;
            }

            /// <summary>
            /// Returns the associated <see cref="CalculatorButton"/>.
            /// </summary>
            public CalculatorButton Button
            {
                get
                {
                    return this.button;
                }
            }

            /// <summary>
            /// Returns the calculator in which the button lives in.
            /// </summary>
            public UltraCalculator Calculator
            {
                get
                {
                    // Null while the button is not in a CalculatorButtonCollection or the
                    // collection has no control. Every member below that depends on the calculator
                    // then degrades to null, Empty or no action.
                    CalculatorButtonCollection buttons = this.Button.PrimaryCollection as CalculatorButtonCollection;
                    return null == buttons ? null : buttons.Control;
                }
            }

            /// <summary>
            /// Associated <see cref="UIElement"/>.
            /// </summary>
            public UIElement UIElement
            {
                get
                {
                    UltraCalculator calc = this.Calculator;
                    // A disposed calculator yields no element, so accessibility queries after
                    // disposal do not touch its element tree.
                    return null != calc && !calc.IsDisposed ? 
                        calc.UIElement.GetDescendant( typeof( CalculatorButtonUIElement ), this.Button ) : null;
                }
            }

            /// <summary>
            /// Returns the marshalling control that should be used to access the
            /// underlying element.
            /// </summary>
            /// <returns>Marshalling control.</returns>
            protected override Control GetMarshallingControl()
            {
                return this.Calculator;
            }

            /// <summary>
            /// Returns the parent <see cref="AccessibleObject"/>.
            /// </summary>
            public override AccessibleObject Parent
            {
                get
                {
                    UltraCalculator calc = this.Calculator;
                    return null == calc ? null : calc.AccessibilityObject;
                }
            }

            /// <summary>
			/// Returns the role of the underlying calculator button.
            /// </summary>
            public override System.Windows.Forms.AccessibleRole Role
            {
                get
                {
                    return AccessibleRole.PushButton;
                }
            }

            /// <summary>
            /// Name of this accessibility object.
            /// </summary>
            public override string Name
            {
                get
                {
                    string name = base.Name;

                    // Precedence is an explicitly set accessible name first, then the button's
                    // AccessibleName, then the label text with mnemonic markers removed.
                    if ( null == name )
                    {
                        if ( null != this.Button.AccessibleName )
                            name = this.Button.AccessibleName;
                        else
                            name = Infragistics.Win.Utilities.StripMnemonics( this.Button.Text );
                    }

                    return name;
                }
                set
                {
                    base.Name = value;
                }
            }

            /// <summary>
            /// Returns the keyboard shortcut for the underlying button.
            /// </summary>
			public override string KeyboardShortcut
			{
				get
				{
                    // Only the primary key code is reported. The alternate key is not exposed to
                    // accessibility clients.
                    return Infragistics.Win.Utilities.GetLocalizedKeyString( this.Button.KeyCode );
				}
			}

            /// <summary>
            /// Returns the state of the associated button. 
            /// </summary>
			public override AccessibleStates State
			{
				get
				{
					AccessibleStates state = 0;

                    CalculatorButton btn = this.Button;

                    // if this button is not visible, then return its state as such.
                    // we also do this even when the button's visibility is specified
                    // but it's not actually visible.
                    //
                    UIElement uiElem = null;
                    UltraCalculator calc = this.Calculator;

                    // A button counts as invisible when its own Visible is false or when the
                    // calculator does not show it. The && binds tighter than ||, so a missing
                    // calculator does not by itself hide the button.
                    if ( !btn.Visible || null != calc && !calc.IsButtonVisible( btn ) )
                    {
                        state |= AccessibleStates.Invisible;
                    }
                    else
                    {
                        // Even a button both sides call visible is reported invisible if it has no
                        // element or is fully clipped.
                        uiElem = this.UIElement;

                        // if the ui element is null or if the ClipRect is empty, then 
                        // don't return visible.
                        //
                        if ( null == uiElem || uiElem.ClipRect.IsEmpty )
                            state |= AccessibleStates.Invisible;
                    }

                    // Unavailable is added for a disabled element or for any invisible button.
                    // Pressed and HotTracked are checked only when the button is shown and
                    // enabled, and Pressed wins over HotTracked.
                    if ( null != uiElem && !uiElem.Enabled )
                    {
                        state |= AccessibleStates.Unavailable;
                    }
                    else if ( 0 != ( state & AccessibleStates.Invisible ) )
                    {
                        // if not visible, then add the unavailable flag
                        //
                        state |= AccessibleStates.Unavailable;
                    }
                    else
                    {
                        ButtonUIElementBase buttonUIElm = uiElem as ButtonUIElementBase;

                        // check the mouse down and mouse over state of the button
                        //
                        if ( null != buttonUIElm )
                        {
                            if ( buttonUIElm.IsMouseDownAndOver )
                                state |= AccessibleStates.Pressed;
                            else if ( buttonUIElm.IsMouseOver )
                                state |= AccessibleStates.HotTracked;
                        }
                    }

					return state;
				}
			}


            /// <summary>
            /// The default action. Read-only.
            /// </summary>
			public override string DefaultAction
			{
				get
				{
                    return SR.GetString( "AccessibleActionCalculatorButtonPush" );
				}
			}

            /// <summary>
            /// Performs the default action. Will not throw errors if
            /// the button is disabled.
            /// </summary>
            public override void DoDefaultAction()
			{
                UltraCalculator calc = this.Calculator;

                // With no owning calculator this does nothing and raises no error.
                if ( null != calc )
                    calc.PushButton( this.Button );
			}

            /// <summary>
            /// Gets number of children of the calculator button. Read-only.
            /// </summary>
            /// <returns>Buttons are leaf nodes so 0.</returns>
			public override int GetChildCount()
			{
				return 0;
			}

            /// <summary>
            /// Method called to navigate to another accessible object.
            /// </summary>
            /// <param name="navdir">Navigation direction.</param>
			public override AccessibleObject Navigate(AccessibleNavigation navdir)
			{
				switch ( navdir )
				{
					case AccessibleNavigation.Up:
					case AccessibleNavigation.Down:
					case AccessibleNavigation.Left:
					case AccessibleNavigation.Right:
					case AccessibleNavigation.Next:
					case AccessibleNavigation.Previous:
                        // Spatial and sequential moves are delegated to the calculator, which
                        // knows the button layout. Other directions fall back to base behavior.
                        return null == this.Calculator ? 
                            null : this.Calculator.NavigateChildren( navdir, this.Button );
						
					default:
						return base.Navigate( navdir );
				}
			}

            /// <summary>
            /// Location (in screen co-ordinates) of the accessibility object.
            /// </summary>
			public override Rectangle Bounds
			{
				get
				{
                    UIElement uiElement = this.UIElement;
                    Control control = null == uiElement ? null : uiElement.Control;
                    // Returns Rectangle.Empty when the element or its control is gone or being
                    // disposed, so RectangleToScreen is never called on a dead handle.
                    return null != control && !control.IsDisposed && !control.Disposing ?
                        control.RectangleToScreen( uiElement.Rect ) : Rectangle.Empty;
				}
			}
        }

        #endregion //CalculatorButtonAccessibleObject
    }

    #endregion // CalculatorButton Class
}
