using System;
using System.Drawing;
using System.Drawing.Design;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinEditors.UltraWinCalc
{
	/// <summary>
	/// Component that allows the user to visually determine a numeric value to be stored in the underlying Value property.
	/// </summary>
    /// <seealso cref="Infragistics.Win.UltraWinEditors.UltraWinCalc.CalculatorDropDownStyle"/>
    /// <remarks>
    /// <p class="body">With the UltraCalculatorDropDown, you can allow users to perform calculations directly within a drop-down control that exposes access to a standard calculator tool.  The UltraCalculatorDropDown supports basic arithmetic, memory capabilities and custom buttons.</p>
    /// <p class="body">The UltraCalculatorDropDown is an embeddable editor that can be used within other controls that support embeddable editors.</p>
    /// </remarks>
	[DefaultProperty("Buttons")]
	[LicenseProvider(typeof(UltraLicenseProvider))]
	[UltraLicense("UltraCalculatorDropDown")]
	[ToolboxBitmap(typeof(UltraCalculatorDropDown))]
    [DefaultEvent("ValueChanged")]
    [Designer(typeof(UltraCalculatorDropDownDesigner), typeof(IDesigner))]
    public class UltraCalculatorDropDown : Infragistics.Win.EditorWithTextDropDownControlBase, IUltraLicensedComponent, IProvidesEmbeddableEditor
	{
        #region Constants
        private const CalculatorDropDownStyle defaultCalculatorDropDownStyle = Infragistics.Win.UltraWinEditors.UltraWinCalc.CalculatorDropDownStyle.ResetToZero;
        #endregion Constants

        private System.ComponentModel.Container components = null;
        /// <summary>
        /// This is the fallback for ResetDropDownSize and the reference used by
        /// ShouldSerializeDropDownSize. The dropDownSize field itself starts as an empty Size until
        /// it is assigned.
        /// </summary>
        private readonly Size defaultDropDownSize = new Size(218, 254);
        private Size dropDownSize;
        private UltraLicense license;

        // cache some calc properties for access w/out the dropdown
        private bool autoCloseUpOnEquals = false;

		/// <summary>
		/// The hidden instance of the calculator used to create the associated drop-down control.
		/// </summary>
		protected CalcDropDownHost calcDropDownHostValue = null;

        private CalculatorDropDownStyle calculatorDropDownStyle = defaultCalculatorDropDownStyle;

		#region About

		/// <summary>
		/// Displays the About dialog at design time.
		/// </summary>
		[Editor(typeof(AboutDialogEditor), typeof(UITypeEditor))]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		[LocalizedDescription("LD_UltraCalculatorDropDown_P_About")]
		[LocalizedCategory("LC_Design")]
		[ParenthesizePropertyName(true)]
		[DesignOnly(true)]
		public object About
		{
			// The getter always returns null. The property exists only to open the About dialog
			// from the designer.
			get
			{
				return null;
			}
		}

		#endregion //About

		#region License

		UltraLicense IUltraLicensedComponent.License
		{
			get
			{
				// Until a license is assigned this returns null, because the field has no
				// initializer.
				return this.license;
			}
		}

		#endregion //License

		#region InitializeComponent

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
		}

		#endregion //InitializeComponent

        #region Events

        #region BeforeButtonClicked

        /// <summary>
        /// Called when [before button clicked].
        /// </summary>
        /// <remarks>
        /// <p class="body"> Occurs before a recognized Custom or Memory calculator button is clicked.</p>
        /// </remarks>
        [LocalizedDescription("LD_UltraCalculator_E_BeforeButtonClicked")]
        [LocalizedCategory("LC_Action")]
        public event BeforeButtonClickedEventHandler BeforeButtonClicked;

        #endregion //BeforeButtonClicked

        #region AfterCalculationComplete

        /// <summary>
        /// Called when [after calculation complete].
        /// </summary>
        /// <remarks>
        /// <p class="body">Occurs immediately following calculation completion possibly resulting in value or FormattedText change.</p>
        /// </remarks>
        [LocalizedCategory("LC_Action")]
        [LocalizedDescription("LD_UltraCalculator_E_AfterCalculationComplete")]
        public event System.EventHandler AfterCalculationComplete;

        #endregion //AfterCalculationComplete

        #region BeforeCalculatePending

        /// <summary>
        /// Called when [before calculate pending].
        /// </summary>
        /// <remarks>
        /// <p class="body">Occurs before a calculation is set pending.</p>
        /// </remarks>
        [LocalizedDescription("LD_UltraCalculator_E_BeforeCalculatePending")]
        [LocalizedCategory("LC_Action")]
        public event BeforeCalculatePendingEventHandler BeforeCalculatePending;

        #endregion //BeforeCalculatePending

        #region AfterCalculatePending

        /// <summary>
        /// Called when [after calculate pending].
        /// </summary>
        /// <remarks>
        /// <p class="body">Occurs after the calculation has been set pending.</p>
        /// </remarks>
        [LocalizedCategory("LC_Action")]
        [LocalizedDescription("LD_UltraCalculator_E_AfterCalculatePending")]
        public event System.EventHandler AfterCalculatePending;

        #endregion //AfterCalculatePending

        #region BeforeCalculateImmediate

        /// <summary>
        /// Called when [before calculate immediate].
        /// </summary>
        /// <remarks>
        /// <p class="body">Occurs before an immediate calculation is performed.</p>
        /// </remarks>
        [LocalizedCategory("LC_Action")]
        [LocalizedDescription("LD_UltraCalculator_E_BeforeCalculateImmediate")]
        public event BeforeCalculateImmediateEventHandler BeforeCalculateImmediate;

        #endregion //BeforeCalculateImmediate

        #region AfterCalculateImmediate

        /// <summary>
        /// Called when [after calculate immediate].
        /// </summary>
        /// <remarks>
        /// <p class="body">Occurs after an immediate calculation has been performed.</p>
        /// </remarks>
        [LocalizedDescription("LD_UltraCalculator_E_AfterCalculateImmediate")]
        [LocalizedCategory("LC_Action")]
        public event System.EventHandler AfterCalculateImmediate;

        #endregion //AfterCalculateImmediate

        #region DefaultCalculationFail

        /// <summary>
        /// Called when [default calculation fail].
        /// </summary>
        /// <remarks>
        /// <p class="body">Occurs at any time a numeric calculation failure has been detected.</p>
        /// </remarks>
        [LocalizedDescription("LD_UltraCalculator_E_DefaultCalculationFail")]
        [LocalizedCategory("LC_Action")]
        public event BeforeDefaultCalculationFailEventHandler DefaultCalculationFail;

        #endregion //DefaultCalculationFail

        #region BeforeActionButtonPressed

        /// <summary>
        /// BeforeActionButtonPressed event handler
        /// </summary>
        /// <remarks>
        /// <p class="body">Occurs before an action button press is processed.</p>
        /// </remarks>
        [LocalizedCategory("LC_Action")]
        [LocalizedDescription("LD_UltraCalculator_E_BeforeActionButtonPressed")]
        public event BeforeCalculateImmediateEventHandler BeforeActionButtonPressed;

        #endregion //BeforeActionButtonPressed

        #region AfterActionButtonPressed

        /// <summary>
        /// Called when [after action button pressed].
        /// </summary>
        /// <remarks>
        /// <p class="body"> This event occurs at the end of any action button press.</p>
        /// </remarks>
        [LocalizedDescription("LD_UltraCalculator_E_AfterActionButtonPressed")]
        [LocalizedCategory("LC_Action")]
        public event System.EventHandler AfterActionButtonPressed;

        #endregion //AfterActionButtonPressed

        #region AfterButtonClicked

        /// <summary>
        /// Called when [after button clicked].
        /// </summary>
        /// <remarks>
        /// <p class="body"> Occurs after a Custom or Memory calculator button is clicked.</p>
        /// </remarks>
        [LocalizedDescription("LD_UltraCalculator_E_AfterButtonClicked")]
        [LocalizedCategory("LC_Action")]
        public event CalculatorButtonEventHandler AfterButtonClicked;

        #endregion //AfterButtonClicked


        #region Event Handling

        /// <summary>
        /// Raises the <see cref="AfterCalculationComplete"/> event
        /// </summary>
        protected internal virtual void OnAfterCalculationComplete(object sender, System.EventArgs e)
		{
			// The handler check comes before the null-argument check. So a null e only throws when
			// someone is subscribed and the control has been created, and passes silently
			// otherwise.
			if (AfterCalculationComplete == null)
				return;

			// Subscribers are not notified until the control has been created. Events raised from
			// the calculator before that point are silently dropped, not queued.
			if (this.Created == false)
				return;

			if (null == e)
			    throw new ArgumentNullException(SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10"));


			// The control raises the event with itself as sender, not with the sender it was
			// given, so subscribers always see this control.
			AfterCalculationComplete (this, e);
		}

		/// <summary>
        /// Raises the <see cref="BeforeButtonClicked"/> event
		/// </summary>
		protected internal virtual void OnBeforeButtonClicked(object sender, OnBeforeButtonClickedEventArgs e)
		{
			if (BeforeButtonClicked == null)
				return;

			if (this.Created == false)
				return;

			if (null == e)
			    throw new ArgumentNullException(SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10"));

			BeforeButtonClicked (this, e);
		}

	
		/// <summary>
        /// Raises the <see cref="BeforeCalculatePending"/> event
		/// </summary>
		protected internal virtual void OnBeforeCalculatePending(object sender, OnCalculatePendingEventArgs e)
		{
			if (BeforeCalculatePending == null)
				return;

			if (this.Created == false)
				return;

			if (null == e)
			    throw new ArgumentNullException(SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10"));
					

			BeforeCalculatePending (this,e);
		}

		/// <summary>
        /// Raises the <see cref="AfterCalculatePending"/> event
		/// </summary>
		protected internal virtual void OnAfterCalculatePending(object sender, System.EventArgs e)
		{
			if (AfterCalculatePending == null)
				return;

			if (this.Created == false)
				return;

			if (null == e)
			    throw new ArgumentNullException(SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10"));

			AfterCalculatePending (this, e);
		}

		/// <summary>
        /// Raises the <see cref="BeforeCalculateImmediate"/> event
		/// </summary>
		protected internal virtual void OnBeforeCalculateImmediate(object sender, OnCalculateImmediateEventArgs e)
		{
			if (BeforeCalculateImmediate == null)
				return;

			if (this.Created == false)
				return;
			
			if (null == e)
			    throw new ArgumentNullException(SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10"));

			BeforeCalculateImmediate (this, e);
		}

		/// <summary>
        /// Raises the <see cref="AfterCalculateImmediate"/> event
		/// </summary>
		protected internal virtual void OnAfterCalculateImmediate(object sender, System.EventArgs e)
		{
			if (AfterCalculateImmediate == null)
				return;

			if (this.Created == false)
				return;

			if (null == e)
			    throw new ArgumentNullException(SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10"));

			AfterCalculateImmediate (this, e);
		}

		/// <summary>
        /// Raises the <see cref="BeforeActionButtonPressed"/> event
		/// </summary>
        protected internal virtual void OnBeforeActionButtonPressed(object sender, OnCalculateImmediateEventArgs e)
		{
			if (BeforeActionButtonPressed == null)
				return;

			if (this.Created == false)
				return;

			if (null == e)
			    throw new ArgumentNullException(SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10"));

			BeforeActionButtonPressed (this, e);
		}

		/// <summary>
        /// Raises the <see cref="AfterActionButtonPressed"/> event
		/// </summary>
		protected internal virtual void OnAfterActionButtonPressed(object sender, System.EventArgs e)
		{
			if (AfterActionButtonPressed == null)
				return;

			if (this.Created == false)
				return;

			if (null == e)
			    throw new ArgumentNullException(SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10"));

			AfterActionButtonPressed (this, e);
		}

		/// <summary>
        /// Raises the <see cref="DefaultCalculationFail"/> event
		/// </summary>		
		protected internal virtual void OnDefaultCalculationFail(object sender, OnDefaultCalculationFailEventArgs e) 
		{
			if (DefaultCalculationFail == null)
				return;

			if (this.Created == false)
				return;

			if (null == e)
			    throw new ArgumentNullException(SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10"));
					

			DefaultCalculationFail(this,e);
		}

		/// <summary>
        /// Raises the <see cref="AfterButtonClicked"/> event
		/// </summary>
		protected internal virtual void OnAfterButtonClicked(CalculatorButtonEventArgs e)
		{
			// This raiser omits the Created and null-argument checks used by the other raisers, so
			// it fires whenever a handler is attached.
			if(AfterButtonClicked != null)
			{
				AfterButtonClicked (this, e);
			}
		}          

        #endregion //Event Handling

        #endregion //Events

        #region CalcDropDownHost Property

		/// <summary>
        /// Returns the CalcDropDownHost contained in this control.
		/// </summary>
		internal CalcDropDownHost CalcDropDownHost
		{
			get
			{
                // The host is created lazily on first access. Because almost every
                // calculator-related property goes through this getter, reading or writing any of
                // them creates the host, even if the control is never dropped down.
                if ( null == this.calcDropDownHostValue )
                    this.calcDropDownHostValue = new CalcDropDownHost( this );

                // The drop-down size is pushed onto the host every time this getter runs, not just
                // when the host is created. A change to DropDownSize made after the first access
                // therefore shows up on the next access without any further code.
                this.calcDropDownHostValue.Size = this.dropDownSize;
				return this.calcDropDownHostValue;
			}
		}


		#endregion // CalcDropDownHost Property

		#region UIElement
		/// <summary>
		/// The top level UI element that is associated with this control.
		/// </summary>

		[LocalizedCategory("LC_Misc")]
		[LocalizedDescription("LD_UltraTextEditor_P_UIElement")]
		[Browsable(false)]
		public UIElement UIElement
		{
			get
			{
				return this.ControlUIElement;
			}
		}
		#endregion //UIElement

		#region AutoCloseUpOnEquals Property

		/// <summary>
        /// Returns or sets a value specifying whether the drop-down should automatically close when the 'Equals' button is clicked.
		/// </summary>
        [LocalizedDescription("LD_UltraCalculatorDropDown_P_AutoCloseUpOnEquals")]
		[LocalizedCategory("LC_Behavior")]
		public bool AutoCloseUpOnEquals 
		{
			get
			{
				return this.autoCloseUpOnEquals;
			}
			set
			{
				// Setting this property does not touch CalcDropDownHost, so the host is not
				// created here.
				this.autoCloseUpOnEquals = value;
			}
		}
		#endregion //AutoCloseUpOnEquals

		#region CalculatorDropDownStyle Property

        /// <summary>
        /// Returns or sets a value indicating the style for the calculator drop down which controls the default display value of the calculator.
        /// </summary>
        /// <remarks>
        /// <para class="body"><b>ResetToZero</b> when the drop-down calculator is displayed the calculator display shows a zero value.</para>
        /// <para class="body"><b>KeepCurrentValue</b> when the drop-down calculator is displayed the caluclator display shows the current value.</para>
        /// </remarks>
        [LocalizedDescription("LDR_UltraCalculator_P_CaclulatorDropDownStyle")]
		[LocalizedCategory("LC_Appearance")]
        public CalculatorDropDownStyle CalculatorDropDownStyle 
		{
			get
			{
                return this.calculatorDropDownStyle;
			}
			set
			{
                this.calculatorDropDownStyle = value;
			}
		}

		/// <summary>
		/// Returns or sets the drop down style used to determine a value of the DropDownButton (included for backwards compatibility)
		/// </summary>
		[LocalizedDescription("LDR_UltraCalculator_P_CaclulatorDropDownStyle")]
		[LocalizedCategory("LC_Appearance")]
		[Browsable( false ), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)]
		public CaclulatorDropDownStyle CaclulatorDropDownStyle 
		{
			get
			{
				// The legacy enum has only two outcomes here. Every CalculatorDropDownStyle other
				// than ResetToZero maps to KeepCurrentValue.
				if (this.calculatorDropDownStyle == Infragistics.Win.UltraWinEditors.UltraWinCalc.CalculatorDropDownStyle.ResetToZero)
					return UltraWinEditors.UltraWinCalc.CaclulatorDropDownStyle.ResetToZero;
				else
					return UltraWinEditors.UltraWinCalc.CaclulatorDropDownStyle.KeepCurrentValue;
			}
			set
			{
				// Any legacy value other than ResetToZero becomes KeepCurrentValue, so the setter
				// cannot produce any other style.
				if ( value == UltraWinEditors.UltraWinCalc.CaclulatorDropDownStyle.ResetToZero )
					this.calculatorDropDownStyle = Infragistics.Win.UltraWinEditors.UltraWinCalc.CalculatorDropDownStyle.ResetToZero;
				else
					this.calculatorDropDownStyle = Infragistics.Win.UltraWinEditors.UltraWinCalc.CalculatorDropDownStyle.KeepCurrentValue;
			}
		}
		#endregion //CalculatorDropDownStyle

        #region Buttons

        /// <summary>
        /// The collection of buttons on the calculator
        /// </summary>
        [Editor(typeof(UITypeEditor), typeof(UITypeEditor))]
		[LocalizedDescription("LDR_UltraCalculatorDropDown_P_Buttons")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public CalculatorButtonCollection Buttons
        {
            get
            {
                // The collection belongs to the hosted calculator. Reading it creates the host,
                // and the designer serializes its contents through this property.
                return this.CalcDropDownHost.UltraCalculator.Buttons;
            }
        }

        #endregion Buttons

		#region AutoDetectDecimalSymbol

		/// <summary>
        /// Returns or sets a value indicating whether the calculator automatically detects the correct symbol to use for a decimal symbol.
		/// </summary>
        [LocalizedDescription("LD_UltraCalculator_P_AutoDetectDecimalSymbol")]
		[LocalizedCategory("LC_Behavior")]
		public bool AutoDetectDecimalSymbol 
		{
			get
			{
				return this.CalcDropDownHost.UltraCalculator.AutoDetectDecimalSymbol;
			}
			set
			{
				this.CalcDropDownHost.UltraCalculator.AutoDetectDecimalSymbol = value;
			}
		}

		/// <summary>
		/// Indicates whether a serialization method should be generated for the 'AutoDetectDecimalSymbol' property
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool ShouldSerializeAutoDetectDecimalSymbol()
		{
			return this.CalcDropDownHost.UltraCalculator.ShouldSerializeAutoDetectDecimalSymbol();
		}

		/// <summary>
		/// Resets the 'AutoDetectDecimalSymbol' property to its default value
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetAutoDetectDecimalSymbol()
		{
			this.CalcDropDownHost.UltraCalculator.ResetAutoDetectDecimalSymbol();
		}
		#endregion //AutoDetectDecimalSymbol

		#region AutoDetectGroupSymbol
		/// <summary>
		/// Returns or sets a value indicating whether the calculator automatically detects the correct symbol to use as a group character.
		/// </summary>
        [LocalizedDescription("LD_UltraCalculator_P_AutoDetectGroupSymbol")]
		[LocalizedCategory("LC_Behavior")]
		public bool AutoDetectGroupSymbol 
		{
			get
			{
				return this.CalcDropDownHost.UltraCalculator.AutoDetectGroupSymbol;
			}
			set
			{
				this.CalcDropDownHost.UltraCalculator.AutoDetectGroupSymbol = value;
			}
		}

		/// <summary>
		/// Indicates whether a serialization method should be generated for the 'AutoDetectGroupSymbol' property
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool ShouldSerializeAutoDetectGroupSymbol()
		{
			return this.CalcDropDownHost.UltraCalculator.ShouldSerializeAutoDetectGroupSymbol();
		}
		#endregion //AutoDetectGroupSymbol

		#region CaclulatorDropDownStyle - Not CalculatorDropDownStyle

		/// <summary>
		/// Indicates whether a serialization method should be generated for the 'CalculatorDropDownStyle' property (included for backwards compatibility)
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeCaclulatorDropDownStyle()
		{
			// The legacy Caclulator-spelled serialize and reset members delegate to the
			// current-spelling members. Both names then share the default stored in
			// defaultCalculatorDropDownStyle.
			return this.ShouldSerializeCalculatorDropDownStyle();
		}

		/// <summary>
		/// Resets the 'CalculatorDropDownStyle' property to its default value
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetCaclulatorDropDownStyle()
		{
			this.ResetCalculatorDropDownStyle();
		}
		#endregion //CaclulatorDropDownStyle - Not CalculatorDropDownStyle

		#region CalculatorDropDownStyle

		/// <summary>
		/// Indicates whether a serialization method should be generated for the 'CalculatorDropDownStyle' property
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool ShouldSerializeCalculatorDropDownStyle()
		{
			// The comparison is against the constant default, ResetToZero, so only a non-default
			// style is written out by the designer.
			return this.CalculatorDropDownStyle != defaultCalculatorDropDownStyle;
		}

		/// <summary>
		/// Resets the 'CalculatorDropDownStyle' property to its default value
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetCalculatorDropDownStyle()
		{
			this.CalculatorDropDownStyle = defaultCalculatorDropDownStyle;
		}
		#endregion //CalculatorDropDownStyle

		#region AutoCloseUpOnEquals

		/// <summary>
		/// Resets the 'AutoCloseUpOnEquals' property to its default value
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetAutoCloseUpOnEquals()
		{
			// The reset value false must match the field initializer above.
			this.AutoCloseUpOnEquals = false;
		}
		#endregion //AutoCloseUpOnEquals

		#region AutoDetectGroupSymbol

		/// <summary>
		/// Resets the 'AutoDetectGroupSymbol' property to its default value
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetAutoDetectGroupSymbol()
		{
			this.CalcDropDownHost.UltraCalculator.ResetAutoDetectGroupSymbol();
		}
		#endregion //AutoDetectGroupSymbol

		#region CalculatorMemoryDisplayText

		/// <summary>
		/// Indicates whether a serialization method should be generated for the 'CalculatorMemoryDisplayText' property
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool ShouldSerializeCalculatorMemoryDisplayText()
		{
			return this.CalcDropDownHost.UltraCalculator.ShouldSerializeMemoryDisplayText();
		}

		/// <summary>
		/// Resets the 'CalculatorMemoryDisplayText' property to its default value
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetCalculatorMemoryDisplayText()
		{
			this.CalcDropDownHost.UltraCalculator.ResetMemoryDisplayText();
		}

        /// <summary>
        /// Returns or sets the text to display on the mouse hover tooltip for the memory recall button.
        /// </summary>
        [LocalizedCategory("LC_Appearance")]
        [LocalizedDescription("LDR_UltraCalculatorDropDown_P_CalculatorMemoryText")]
        public string CalculatorMemoryDisplayText
		{
			get
			{
				return this.CalcDropDownHost.UltraCalculator.MemoryDisplayText;
			}
			set
			{
				this.CalcDropDownHost.UltraCalculator.MemoryDisplayText = value;
			}
		}
		#endregion //CalculatorMemoryDisplayText

		#region CalculatorShowCustomButtons

		/// <summary>
		/// Indicates whether a serialization method should be generated for the 'CalculatorShowCustomButtons' property
		/// </summary>
		public bool ShouldSerializeCalculatorShowCustomButtons()
		{
			return this.CalcDropDownHost.UltraCalculator.ShouldSerializeShowCustomButtons();
		}

		/// <summary>
		/// Resets the 'CalculatorShowCustomButtons' property to its default value
		/// </summary>
		public void ResetCalculatorShowCustomButtons()
		{
			this.CalcDropDownHost.UltraCalculator.ResetShowCustomButtons();
		}

        /// <summary>
        /// Returns or sets a value indicating whether the calculator shows the custom buttons added to the collection returned by the Buttons property.
        /// </summary>
        [LocalizedDescription("LDR_UltraCalculatorDropDown_P_CalculatorShowCustomButtons")]
		[LocalizedCategory("LC_Appearance")]
		public bool CalculatorShowCustomButtons
		{
			get
			{
				return this.CalcDropDownHost.UltraCalculator.ShowCustomButtons;
			}
			set
			{
				this.CalcDropDownHost.UltraCalculator.ShowCustomButtons = value;
			}
		}
		#endregion //CalculatorShowCustomButtons

		#region CalculatorAppearance

		/// <summary>
		/// Returns or sets values that define the appearance for the calculator.
		/// </summary>
        [LocalizedDescription("LD_UltraCalculatorDropDown_P_CalculatorAppearance")]
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]		
		[LocalizedCategory("LC_Appearance")]
		public AppearanceBase CalculatorAppearance 
		{
			get
			{
				return this.CalcDropDownHost.UltraCalculator.Appearance;
			}
			set
			{
				this.CalcDropDownHost.UltraCalculator.Appearance = value;
			}
		}
		#endregion //CalculatorAppearance

		#region CalculatorButtonHotTrackingAppearance

		/// <summary>
		/// Returns or sets values that define the appearance when the calculator button is in hot tracking (mouse moves across it).
		/// </summary>
        [LocalizedDescription("LD_UltraCalculatorDropDown_P_CalculatorButtonHotTrackingAppearance")]
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]		
		[LocalizedCategory("LC_Appearance")]
		public AppearanceBase CalculatorButtonHotTrackingAppearance 
		{
			get
			{
				return this.CalcDropDownHost.UltraCalculator.ButtonHotTrackingAppearance;
			}
			set
			{
				this.CalcDropDownHost.UltraCalculator.ButtonHotTrackingAppearance = value;
			}
		}
		#endregion //CalculatorButtonHotTrackingAppearance

		#region CalculatorButtonAppearance

		/// <summary>
		/// Returns or sets values that define the appearance for all buttons (non-hottracked).
		/// </summary>
        [LocalizedDescription("LD_UltraCalculatorDropDown_P_CalculatorButtonAppearance")]
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]		
		[LocalizedCategory("LC_Appearance")]
		public AppearanceBase CalculatorButtonAppearance 
		{
			get
			{
				return this.CalcDropDownHost.UltraCalculator.ButtonAppearance;
			}
			set
			{
				this.CalcDropDownHost.UltraCalculator.ButtonAppearance = value;
			}
		}
		#endregion //CalculatorButtonAppearance

		#region CalculatorEditAppearance

		/// <summary>
		/// Returns or sets values that define the appearance for the calculator textbox.
		/// </summary>
        [LocalizedDescription("LD_UltraCalculatorDropDown_P_CalculatorEditAppearance")]
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]		
		[LocalizedCategory("LC_Appearance")]
		public AppearanceBase CalculatorEditAppearance 
		{
			get
			{
				return this.CalcDropDownHost.UltraCalculator.EditAppearance;
			}
			set
			{
				this.CalcDropDownHost.UltraCalculator.EditAppearance = value;
			}
		}
		#endregion //CalculatorEditAppearance

		#region HasCalculatorButtonHotTrackingAppearance 
		/// <summary>
		/// Indicates whether the 'hot tracking' appearance object has been created.  
		/// </summary>
		/// <remarks>
		/// <para class="body">This method returns true if the 'CalculatorButtonHotTrackingAppearance' object has been created and false otherwise.</para>
		/// </remarks>
		[Browsable( false ), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) , EditorBrowsable(EditorBrowsableState.Advanced)]
		internal bool HasCalculatorButtonHotTrackingAppearance 
		{ 
			get
			{
				return this.CalcDropDownHost.UltraCalculator.HasButtonHotTrackingAppearance;
			}
		}
		#endregion //HasCalculatorButtonHotTrackingAppearance 

		#region HasCalculatorButtonAppearance 

		/// <summary>
		/// Indicates whether the 'ButtonAppearance' object has been created.
		/// </summary>
		/// <remarks>
		/// <para class="body">The 'HasButtonAppearance' returns true if the ButtonAppearance object has been created and false otherwise.</para>
		/// </remarks>
		[Browsable( false ), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) , EditorBrowsable(EditorBrowsableState.Advanced)]
		internal bool HasCalculatorButtonAppearance 
		{ 
			get
			{
				return this.CalcDropDownHost.UltraCalculator.HasButtonAppearance;
			}
		}
		#endregion //HasCalculatorButtonAppearance 

		#region HasCalculatorAppearance 
		/// <summary>
		/// Indicates whether the appearance object has been created.  
		/// </summary>
		/// <remarks>
		/// <para class="body">The 'HasAppearance' returns true if the Appearance object has been created and false otherwise.</para>
		/// </remarks>
		[Browsable( false ), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Advanced) ]
		internal bool HasCalculatorAppearance 
		{ 
			get
			{
				return this.CalcDropDownHost.UltraCalculator.HasAppearance;
			}
		}
		#endregion //HasCalculatorAppearance 

		#region HasCalculatorEditAppearance 
		/// <summary>
		/// Indicates whether the edit appearance object has been created.  
		/// </summary>
		/// <remarks>
		/// <p class="body">The 'HasEditAppearance' property returns true if the EditAppearance object has been created and false otherwise.</p>
		/// </remarks>
		[Browsable( false ), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Advanced)]
		internal bool HasCalculatorEditAppearance 
		{ 
			get
			{
				return this.CalcDropDownHost.UltraCalculator.HasEditAppearance;
			}
		}
		#endregion //HasCalculatorEditAppearance 

		#region CalculatorButtonAppearance Not Supported

		/// <summary>
		/// Indicates whether a serialization method should be generated for the 'CalculatorButtonAppearance' property
		/// </summary>		
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool ShouldSerializeCalculatorButtonAppearance()
		{
			return this.CalcDropDownHost.UltraCalculator.ShouldSerializeButtonAppearance();
		}
		#endregion //CalculatorButtonAppearance Not Supported

		#region CalculatorButtonHotTrackingAppearance Not Supported

		/// <summary>
		/// Indicates whether a serialization method should be generated for the 'CalculatorButtonHotTrackingAppearance' property
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool ShouldSerializeCalculatorButtonHotTrackingAppearance()
		{
			return this.CalcDropDownHost.UltraCalculator.ShouldSerializeButtonHotTrackingAppearance();
		}
		#endregion //CalculatorButtonHotTrackingAppearance Not Supported

		#region CalculatorAppearance Not Supported

		/// <summary>
		/// Indicates whether a serialization method should be generated for the 'CalculatorAppearance' property
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool ShouldSerializeCalculatorAppearance()
		{
			return this.CalcDropDownHost.UltraCalculator.ShouldSerializeAppearance();
		}
		#endregion //CalculatorAppearance Not Supported
		
		#region CalculatorEditAppearance Not Supported 

		/// <summary>
		/// Indicates whether a serialization method should be generated for the 'CalculatorEditAppearance' property
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool ShouldSerializeCalculatorEditAppearance()
		{
			return this.CalcDropDownHost.UltraCalculator.ShouldSerializeEditAppearance();
		}
		#endregion //CalculatorEditAppearance Not Supported 

		#region ResetCalculatorAppearance Not Supported 

		/// <summary>
		/// Resets the 'CalculatorAppearance' property to its default value
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetCalculatorAppearance()
		{
			this.CalcDropDownHost.UltraCalculator.ResetAppearance();
		}
		
		#endregion //ResetCalculatorAppearance Not Supported 

		#region ResetCalculatorButtonAppearance Not Supported 

		/// <summary>
		/// Resets the 'CalculatorButtonAppearance' property to its default value
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetCalculatorButtonAppearance()
		{
			this.CalcDropDownHost.UltraCalculator.ResetButtonAppearance();
		}
		#endregion //ResetCalculatorButtonAppearance Not Supported 

		#region ResetCalculatorButtonHotTrackingAppearance Not Supported 

		/// <summary>
		/// Resets the 'CalculatorButtonHotTrackingAppearance' property to its default value
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetCalculatorButtonHotTrackingAppearance()
		{
			this.CalcDropDownHost.UltraCalculator.ResetButtonHotTrackingAppearance();
		}
		#endregion //ResetCalculatorButtonHotTrackingAppearance Not Supported 

		#region ResetCalculatorEditAppearance Not Supported 

		/// <summary>
		/// Resets the 'CalculatorEditAppearance' property to its default value
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetCalculatorEditAppearance()
		{
			this.CalcDropDownHost.UltraCalculator.ResetEditAppearance();
		}
		#endregion //ResetCalculatorEditAppearance Not Supported 

		#region CalculatorShowMemoryButtons

        /// <summary>
        /// Returns or sets a value indicating whether the calculator shows the memory buttons.
        /// </summary>
        [LocalizedCategory("LC_Appearance")]
        [LocalizedDescription("LDR_UltraCalculatorDropDown_P_CalculatorShowMemoryButtons")]
        public bool CalculatorShowMemoryButtons
		{
			get
			{
				return this.CalcDropDownHost.UltraCalculator.ShowMemoryButtons;
			}

			set
			{
				this.CalcDropDownHost.UltraCalculator.ShowMemoryButtons = value;
			}
		}

		/// <summary>
		/// Indicates whether a serialization method should be generated for the 'CalculatorShowMemoryButtons' property
		/// </summary>
		public bool ShouldSerializeCalculatorShowMemoryButtons()
		{
			return this.CalcDropDownHost.UltraCalculator.ShouldSerializeShowMemoryButtons();
		}

		/// <summary>
		/// Resets the 'CalculatorShowMemoryButtons' property to its default value
		/// </summary>
		public void ResetCalculatorShowMemoryButtons()
		{
			this.CalcDropDownHost.UltraCalculator.ResetShowMemoryButtons();
		}
		#endregion //CalculatorShowMemoryButtons

		#region DecimalSymbol
		
		/// <summary>
		/// Resets the 'DecimalSymbol' property to its default value
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetDecimalSymbol()
		{
			this.CalcDropDownHost.UltraCalculator.ResetDecimalSymbol();
		}

		/// <summary>
		/// Indicates whether a serialization method should be generated for the 'DecimalSymbol' property
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool ShouldSerializeDecimalSymbol()
		{
			return this.CalcDropDownHost.UltraCalculator.ShouldSerializeDecimalSymbol();
		}

        /// <summary>
        /// Returns or sets a character that separates the whole number and decimal portion.
        /// </summary>
        [LocalizedDescription("LDR_UltraCalculator_P_DecimalSymbol")]
        [LocalizedCategory("LC_Appearance")]
        public string DecimalSymbol
		{
			get
			{
				return this.CalcDropDownHost.UltraCalculator.DecimalSymbol;
			}
			set
			{
				this.CalcDropDownHost.UltraCalculator.DecimalSymbol = value;
			}
		}

		#endregion //DecimalSymbol

		#region DigitGrouping

		/// <summary>
		/// Resets the 'DigitGrouping' property to its default value
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetDigitGrouping()
		{
			this.CalcDropDownHost.UltraCalculator.ResetDigitGrouping();
		}

		/// <summary>
		/// Indicates whether a serialization method should be generated for the 'DigitGrouping' property
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool ShouldSerializeDigitGrouping()
		{
			return this.CalcDropDownHost.UltraCalculator.ShouldSerializeDigitGrouping();
		}

        /// <summary>
        /// Returns or sets a value indicating whether the calculator inserts the digit grouping symbol.
        /// </summary>
        [LocalizedDescription("LDR_UltraCalculator_P_DigitGrouping")]
        [LocalizedCategory("LC_Appearance")]
        public bool DigitGrouping
		{
			get
			{
				return this.CalcDropDownHost.UltraCalculator.DigitGrouping;
			}
			set
			{
				this.CalcDropDownHost.UltraCalculator.DigitGrouping = value;
			}
		}

		#endregion //DigitGrouping

		#region DropDownSize

		/// <summary>
		/// Determines whether the drop down size will be serialized
		/// </summary>
		/// <returns>A Boolean indicating whether or not the size will be serialized</returns>
		/// <remarks>
		/// <para class="body">Defines when the DropDownSize property will be serialized. If ShouldSerializeDropDownSize returns true, code will be generated 
		/// to set the DropDownSize property. If it returns false, no code will be generated.</para>
		/// </remarks>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		protected bool ShouldSerializeDropDownSize()
		{
			// Both dimensions are compared against the default. For example, 218x300 against the
			// default of 218x254 is serialized because the height differs.
			if ( this.DropDownSize.Height != defaultDropDownSize.Height ||
				this.DropDownSize.Width != defaultDropDownSize.Width )
				return true;

			return false;
		}

        /// <summary>
        /// Returns or sets the width and height of the drop-down.
        /// </summary>
        [LocalizedCategory("LC_Behavior")]
        [LocalizedDescription("LD_UltraCalculatorDropDown_P_DropDownSize")]
        public Size DropDownSize
		{
			get
			{
                return this.dropDownSize;
            }
			set
			{
                // Only the field is updated here. The host receives the new size the next time the
                // CalcDropDownHost getter runs.
                this.dropDownSize = value;
			}
		}

		/// <summary>
		/// Resets the size of the drop down
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetDropDownSize()
		{
			// The readonly default of 218x254 is copied back in. This is a value-type assignment,
			// so later changes to DropDownSize never alter the default.
			this.DropDownSize = this.defaultDropDownSize;
		}

		#endregion //DropDownSize

		#region GroupSize

		/// <summary>
		/// Resets the 'GroupSize' property to its default value
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetGroupSize()
		{
			this.CalcDropDownHost.UltraCalculator.ResetGroupSize();
		}

		/// <summary>
		/// Indicates whether a serialization method should be generated for the 'GroupSize' property
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool ShouldSerializeGroupSize()
		{
			return this.CalcDropDownHost.UltraCalculator.ShouldSerializeGroupSize();
		}

        /// <summary>
        /// Returns or sets a value specifying the size of the group digits.
        /// </summary>
        [LocalizedDescription("LD_UltraCalculatorDropDown_P_GroupSize")]
        [LocalizedCategory("LC_Behavior")]
        public int GroupSize
		{
			get
			{
				return this.CalcDropDownHost.UltraCalculator.GroupSize;
			}
			set
			{
				this.CalcDropDownHost.UltraCalculator.GroupSize = value;
			}
		}

		#endregion //GroupSize

		#region GroupSymbol
		/// <summary>
		/// Resets the 'GroupSymbol' property to its default value
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetGroupSymbol()
		{
			this.CalcDropDownHost.UltraCalculator.ResetGroupSymbol();
		}

		/// <summary>
		/// Indicates whether a serialization method should be generated for the 'GroupSymbol' property
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool ShouldSerializeGroupSymbol()
		{
			return this.CalcDropDownHost.UltraCalculator.ShouldSerializeGroupSymbol();
		}

        /// <summary>
        /// Returns or sets a character that separates the whole numbers in groups of the specified size.
        /// </summary>
        [LocalizedCategory("LC_Appearance")]
        [LocalizedDescription("LDR_UltraCalculator_P_DecimalSymbol")]
        public string GroupSymbol
		{
			get
			{
				return this.CalcDropDownHost.UltraCalculator.GroupSymbol;
			}
			set
			{
				this.CalcDropDownHost.UltraCalculator.GroupSymbol = value;
			}
		}
		#endregion //GroupSymbol

        /// <summary>
        /// Returns the editor instance associated with the drop down calculator.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Advanced), Browsable(false)]
		public override Infragistics.Win.EmbeddableEditorBase Editor
		{
			// This returns the provided editor, not the base class's editor.
			get { return this.ProvidedEditor; }
		}

		/// <summary>
		/// Creates the editor used by the control.
		/// </summary>
		protected override EditorWithText CreateEditorWithText()
		{
			// Both factory overloads return the calculator-specific editor bound to this control.
			// The owner overload is used when the editor is embedded in another control.
			return new CalcDropDownEditor(this);
		}

		/// <summary>
		/// Creates the editor used by the control for the specified owner.
		/// </summary>
		protected override EditorWithText CreateEditorWithText(EmbeddableEditorOwnerBase owner)
		{
			return new CalcDropDownEditor(owner, this);
		}


        /// <summary>
        /// Returns the current <b>decimal</b> value displayed on the calculator.
        /// </summary>
        [LocalizedDescription("LDR_UltraCalculatorDropDown_P_CalculatorDisplayValue")]
        [LocalizedCategory("LC_Appearance")]
		[Browsable( false )]
		public decimal CalculatorDisplayValue
		{
			get
			{
				// This reads the calculator's current display, which may differ from the control's
				// Value until CloseUp copies it across.
				return this.CalcDropDownHost.UltraCalculator.DisplayValue;
			}
		}


		/// <summary>
		/// Updates the associated drop-down control to reflect the property settings and caluclator display and closes the popup.
		/// </summary>
		/// <param name="cancel">
		/// Set this to true if you want to ignore the contents of the calculator display and simply close the associated window.  
		/// The drop-down portion of the control will be closed.
		/// </param>
		public void CloseUp(bool cancel)
        {
			// Only a non-cancelled close-up copies the calculator's DisplayValue into the editor.
			// With cancel set to true the editor keeps whatever value it had before the drop-down
			// opened, and the calculator's display is discarded.
			if ( cancel == false )
				// Set the value from the calculator display so any special formatting is applied
				//
                this.ControlEditor.Value = this.CalcDropDownHost.UltraCalculator.DisplayValue;

            // The editor is closed in both branches, so the value has to be assigned first.
            // Closing before the assignment would leave the field without the calculator result.
            this.ControlEditor.CloseUp();
		}		

		/// <summary>
        /// Simulates the specified key press on the mouse and raises the event(s) normally.
		/// </summary>
		/// <param name="key">The key as specified as a string which represents a valid shortcut string.</param>
		public void PushButton(string key)
		{
			// The key string is passed unchanged to the calculator, which interprets it.
			this.CalcDropDownHost.UltraCalculator.PushButton(key);
		}

		/// <summary>
		/// Indicates whether the drop down portion of the control is visible.
		/// </summary>
		[Browsable(false)]
		public bool IsDroppedDown
		{
			get { return this.ControlEditor.IsDroppedDown; }
		}

		/// <summary>
        /// Simulates clicking the calculator's 'Clear' button.
		/// </summary>
		public void CalculatorClear()
        {
			this.CalcDropDownHost.UltraCalculator.Clear();
		}

		/// <summary>
        /// Simulates clicking the calculator's 'Clear Entry' button.
		/// </summary>
		public void CalculatorClearEntry()
		{
			this.CalcDropDownHost.UltraCalculator.ClearEntry();
		}
		
		/// <summary>
        /// Removes the last character from the calculator's buffer.
		/// </summary>
		public void CalculatorBackspace()
		{
			this.CalcDropDownHost.UltraCalculator.BackSpace();
		}

		/// <summary>
        /// Simulates clicking the calculator's 'Memory Add' button.
		/// </summary>
		public void CalculatorMemoryAdd()
        {
			this.CalcDropDownHost.UltraCalculator.MemoryAdd();
		}

		/// <summary>
        /// Adds the specified number to the calculator's memory.
		/// </summary>
		/// <param name="number">The value to add to memory.</param>
		public void CalculatorMemoryAdd(decimal number)
        {
			this.CalcDropDownHost.UltraCalculator.MemoryAdd(number);
		}

		/// <summary>
        /// Simulates clicking the calculator's 'Memory Recall' button.
		/// </summary>
		public void CalculatorMemoryRecall()
        {
			this.CalcDropDownHost.UltraCalculator.MemoryRecall();
		}

        /// <summary>
        /// Simulates clicking the calculator's 'Memory Store' button.
        /// </summary>
		public void CalculatorMemoryStore()
        {
			this.CalcDropDownHost.UltraCalculator.MemoryStore();
		}

		/// <summary>
        /// Stores the specified number in the calculator's memory.
		/// </summary>
		/// <param name="number">The value to perform the store operation on.</param>
		public void CalculatorMemoryStore(decimal number)
        {
			this.CalcDropDownHost.UltraCalculator.MemoryStore(number);
		}

        /// <summary>
        /// Simulates clicking the calculator's 'Memory Clear' button.
		/// </summary>
		public void CalculatorMemoryClear()
        {
			this.CalcDropDownHost.UltraCalculator.MemoryClear();
		}

		/// <summary>
		/// Called when the drop down control is going to be displayed.
		/// </summary>		
		/// <param name="args">CancelEventArgs class that can be cancelled to prevent the display of the drop down.</param>
		/// <param name="sender">The sender object.</param>
		protected override void OnBeforeDropDown( object sender, CancelEventArgs args )
		{
			// This is done just in case we need to copy some properties to the child controls
			// before the child controls are realized. This is used by themes
			//
			if ( null != this.CalcDropDownHost )
			{
				// Themes are copied to the host and its drop-down before the base method runs.
				// This way the child controls take the setting before they are realized.
				this.CalcDropDownHost.SupportThemes = this.SupportThemes;

				// The drop-down may not exist yet, so it is only updated when present.
				if (null != this.CalcDropDownHost.UltraCalculatorDropDown)
					this.CalcDropDownHost.UltraCalculatorDropDown.SupportThemes = this.SupportThemes;
			}

			// compose to our base class's method
			base.OnBeforeDropDown (sender, args);
		}

		/// <summary>
		/// Special overload creates an owner specifically for us
		/// </summary>
		protected override EmbeddableEditorOwnerBase CreateOwner()
		{
			// This owner is specific to this control, rather than the base class's default owner.
			return new UltraCalculatorDropDownOwnerInfo(this);
		}
	}
}
