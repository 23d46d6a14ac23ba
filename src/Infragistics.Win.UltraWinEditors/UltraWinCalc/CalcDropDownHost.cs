using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using Infragistics.Win;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinEditors.UltraWinCalc
{
	/// <summary>
	/// Class used for the calculator dropdown
	/// </summary>
	[ToolboxItem(false)]
	public class CalcDropDownHost : UltraControlBase
	{
		/// <summary>
		/// Used internally to determine if the edit portion should change
		/// </summary>
		private bool shouldCommitValue = false;

		/// <summary>
		/// The embedded editor that this control is linked with.
		/// </summary>
		private CalcDropDownEditor calcDropDownEditor;

		// Local member variable for the border style
		private UIElementBorderStyle dropDownBorderStyle;

		/// <summary>
		/// Holds the UltraCalculatorDropDown object
		/// </summary>
		private UltraCalculatorDropDown ultraCalculatorDropDown;

		/// <summary>
		/// <see cref="SubObjectPropChangeEventHandler"/> for notification of property changes to <see cref="Infragistics.Win.AppearanceHolder"/> subobjects.
		/// </summary>
		private SubObjectPropChangeEventHandler subObjectPropChangeHandler;

		//local vars to hold the appearance of the OK and Cancel buttons
		private AppearanceHolder oKButtonAppearanceHolder;
		private AppearanceHolder cancelButtonAppearanceHolder;
		/// <summary>
		/// Height reserved under the calculator for the OK and Cancel strip, taken off the
		/// calculator height when ShowOKCancel is true.
		/// </summary>
		private readonly int defaultButtonSpace;
		private readonly int defaultButtonHPad;
		private readonly int defaultButtonVPad;
		readonly System.Drawing.Size defaultButtonSize;

		/// <summary>
		/// The calculator hosted by this control
		/// </summary>
		private UltraCalculator ultraCalculator;

		/// <summary>
		/// Whether the ok and cancel buttons are displayed
		/// </summary>
		private bool showOKCancel;

		/// <summary>
		/// The main ui element of this control
		/// </summary>
		private CalcDropDownHostUIElement mainElement;

		/// <summary>
		/// Components owned by this control
		/// </summary>
		private System.ComponentModel.Container components;

		/// <summary>
		/// Gets the border style to use for the control.
		/// </summary>
		internal UIElementBorderStyle BorderStyleResolved
		{
			get
			{
				// Default means the style was never set: Raised without theme support, Solid with
				// it.
				if (this.dropDownBorderStyle == UIElementBorderStyle.Default)
				{
					// the border style wasn't set, check the theme settings
					if (this.SupportThemes == false)
						return UIElementBorderStyle.Raised;
					else
						return UIElementBorderStyle.Solid;

				}

				// nothing to resolve, we have a style to use no matter what
				return this.dropDownBorderStyle;
			}
		}

		/// <summary>
		/// The calculator that this control is using
		/// </summary>
		internal UltraCalculator UltraCalculator
		{
			get { return this.ultraCalculator; }
		}

		/// <summary>
		/// Gets the default size of the button.
		/// </summary>
		/// <value>The default size of the button.</value>
		internal Size DefaultButtonSize
		{
			get { return this.defaultButtonSize; }
		}

		/// <summary>
		/// Gets the height of button space.
		/// </summary>
		/// <value>The height of button space.</value>
		internal int DefaultButtonSpace
		{
			get { return this.defaultButtonSpace; }
		}

		/// <summary>
		/// Gets the button HPAD.
		/// </summary>
		/// <value>The button HPAD.</value>
		internal int DefaultButtonHPad
		{
			get { return this.defaultButtonHPad; }
		}

		/// <summary>
		/// Gets the button VPAD.
		/// </summary>
		/// <value>The button VPAD.</value>
		internal int DefaultButtonVPad
		{
			get { return this.defaultButtonVPad; }
		}

		#region SubObjectPropChangeHandler
		/// <summary>
		/// <see cref="SubObjectPropChangeEventHandler"/> for notification of property changes to <see cref="Infragistics.Win.AppearanceHolder"/> subobjects.
		/// </summary>
		protected SubObjectPropChangeEventHandler SubObjectPropChangeHandler
		{
			get
			{
				// Created once and reused, so the same delegate is added to both appearance
				// holders.
				if (null == this.subObjectPropChangeHandler)
				{
					this.subObjectPropChangeHandler = new SubObjectPropChangeEventHandler(this.OnSubObjectPropChanged);
				}

				return this.subObjectPropChangeHandler;
			}
		}
		#endregion SubObjectPropChangeHandler

		#region CancelButtonAppearance
		/// <summary>
		/// Provides access to appearance settings specific to the Cancel button within the <see cref="CalcDropDownHost"/> object.
		/// </summary>
		[LocalizedCategory("LC_OK Button Appearance")]
		[LocalizedDescription("LD_CalcDropDownHost_P_CancelButtonAppearance")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public AppearanceBase CancelButtonAppearance
		{
			get
			{
				// The holder is created on first read and hooked up so that later changes to the
				// appearance reach OnSubObjectPropChanged.
				if (null == this.cancelButtonAppearanceHolder)
				{
					this.cancelButtonAppearanceHolder = new AppearanceHolder();

					// hook up the SubObjectPropChangeHandler event
					this.cancelButtonAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.cancelButtonAppearanceHolder.Appearance;
			}

			set
			{
				// see if setting the value will change it
				if (null == this.cancelButtonAppearanceHolder ||
					!this.cancelButtonAppearanceHolder.HasAppearance ||
					value != this.cancelButtonAppearanceHolder.Appearance)
				{
					// create the holder if necessary
					if (null == this.cancelButtonAppearanceHolder)
					{
						this.cancelButtonAppearanceHolder = new AppearanceHolder();

						// hook up the SubObjectPropChangeHandler event
						this.cancelButtonAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}


					// set it
					this.cancelButtonAppearanceHolder.Appearance = value;

					// Both button appearances raise PropertyID.Appearance, so listeners can't tell
					// which button changed.
					this.NotifyPropChange(PropertyID.Appearance);
				}
			}
		}
		#endregion // CancelButtonAppearance

		#region OKButtonAppearance
		/// <summary>
		/// Provides access to appearance settings specific to the OK button within the <see cref="CalcDropDownHost"/> object.
		/// </summary>
		[LocalizedCategory("LC_OK Button Appearance")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[LocalizedDescription("LD_CalcDropDownHost_P_OKButtonAppearance")]
		public AppearanceBase OKButtonAppearance
		{
			get
			{
				// Same lazy creation and hookup as CancelButtonAppearance.
				if (null == this.oKButtonAppearanceHolder)
				{
					this.oKButtonAppearanceHolder = new AppearanceHolder();

					// hook up the SubObjectPropChangeHandler event
					this.oKButtonAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.oKButtonAppearanceHolder.Appearance;
			}
			set
			{
				// see if setting the value will change it
				if (null == this.oKButtonAppearanceHolder ||
					!this.oKButtonAppearanceHolder.HasAppearance ||
					value != this.oKButtonAppearanceHolder.Appearance)
				{
					// create the holder if necessary
					if (null == this.oKButtonAppearanceHolder)
					{
						this.oKButtonAppearanceHolder = new AppearanceHolder();

						// hook up the SubObjectPropChangeHandler event
						this.oKButtonAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}


					// set it
					this.oKButtonAppearanceHolder.Appearance = value;

					this.NotifyPropChange(PropertyID.Appearance);
				}
			}
		}
		#endregion // OKButtonAppearance

		/// <summary>
		/// Returns the parent UltraCalculatorDropDown object
		/// </summary>
		internal UltraCalculatorDropDown UltraCalculatorDropDown
		{
			get { return ultraCalculatorDropDown; }
		}


		/// <summary>
		/// Initializes the control
		/// </summary>
		/// <param name="ultraCalculatorDropDown">The reference control to synch up the calculator object.</param>
		private void InitializeComponent(UltraCalculatorDropDown ultraCalculatorDropDown)
		{
			this.ultraCalculator = new UltraCalculator(ultraCalculatorDropDown);

			// Subscribe to needed events in ultracalculator object
			this.ultraCalculator.BeforeCalculateImmediate += new BeforeCalculateImmediateEventHandler(Calculator_BeforeCalculateImmediate);
			this.ultraCalculator.BeforeCalculatePending += new BeforeCalculatePendingEventHandler(Calculator_BeforeCalculatePending);
			this.ultraCalculator.DefaultCalculationFail += new BeforeDefaultCalculationFailEventHandler(Calculator_DefaultCalculationFail);
			this.ultraCalculator.AfterCalculateImmediate += new EventHandler(Calculator_AfterCalculateImmediate);
			this.ultraCalculator.BeforeActionButtonPressed += new BeforeCalculateImmediateEventHandler(Calculator_BeforeActionButtonPressed);
			this.ultraCalculator.AfterCalculatePending += new EventHandler(Calculator_AfterCalculatePending);
			this.ultraCalculator.AfterActionButtonPressed += new EventHandler(Calculator_AfterActionButtonPressed);
			this.ultraCalculator.AfterCalculationComplete += new EventHandler(Calculator_AfterCalculationComplete);
			this.ultraCalculator.BeforeButtonClicked += new BeforeButtonClickedEventHandler(Calculator_BeforeButtonClicked);
			this.ultraCalculator.AfterButtonClicked += new CalculatorButtonEventHandler(Calculator_AfterButtonClicked);

			this.Controls.AddRange( new Control[] { this.ultraCalculator } );

			// keep the calculator laid out when the size changes
			this.SizeChanged += new EventHandler(Control_SizeChanged);
		}

		#region ControlUIElement

		/// <summary>
		/// Used internally to provide smart access to the ControlUIElement
		/// </summary>
		protected override Infragistics.Win.ControlUIElementBase ControlUIElement
		{
			get
			{
				// if we haven't created the main element for the control yet, create it now
				if (null == this.mainElement)
					this.mainElement = new CalcDropDownHostUIElement(this);
				return this.mainElement;
			}
		}
		#endregion ControlUIElement

		#region CalcDropDownHostUIElement

		/// <summary>
		/// Ui element that belongs to this control instace
		/// </summary>
		private CalcDropDownHostUIElement CalcDropDownHostUIElement
		{
			get
			{
				return this.ControlUIElement as CalcDropDownHostUIElement;
			}
		}

		#endregion CalcDropDownHostUIElement

		#region OnSubObjectPropChanged

		/// <summary>
		/// Called when a sub object property changes.
		/// </summary>
		/// <param name="propChangeInfo">Change notification information.</param>
		protected void OnSubObjectPropChanged(PropChangeInfo propChangeInfo)
		{
			// There are all kinds of exceptions that were occurring because this was being
			// called in the constructor.
			// 
			if ( !this.Created )
				return;

			PropertyID propToNotifyAs;

			// Only changes to the two button appearances are passed on; they mark the child button
			// elements dirty so they repaint with the new settings.
			if ( this.HasCancelButtonAppearance && propChangeInfo.Source == this.cancelButtonAppearanceHolder.RootAppearance )
			{
				propToNotifyAs = PropertyID.Appearance;
				this.CalcDropDownHostUIElement.DirtyChildElements( true );
			}
			else if ( this.HasOkButtonAppearance && this.oKButtonAppearanceHolder.RootAppearance == propChangeInfo.Source )
			{
				propToNotifyAs = PropertyID.Appearance;
				this.CalcDropDownHostUIElement.DirtyChildElements( true );
			}
			else
			{
				// Notifications from any other source are dropped.
				return;
			}

			this.NotifyPropChange( propToNotifyAs, propChangeInfo );
		}


		#endregion OnSubObjectPropChanged

		#region Dispose
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (this.components != null)
				{
					this.components.Dispose();
				}
				if (this.ultraCalculator != null)
				{
					//un-attach events
					this.ultraCalculator.BeforeCalculateImmediate -= new BeforeCalculateImmediateEventHandler(Calculator_BeforeCalculateImmediate);
					this.ultraCalculator.BeforeCalculatePending -= new BeforeCalculatePendingEventHandler(Calculator_BeforeCalculatePending);
					this.ultraCalculator.DefaultCalculationFail -= new BeforeDefaultCalculationFailEventHandler(Calculator_DefaultCalculationFail);
					this.ultraCalculator.AfterCalculateImmediate -= new EventHandler(Calculator_AfterCalculateImmediate);
					this.ultraCalculator.BeforeActionButtonPressed -= new BeforeCalculateImmediateEventHandler(Calculator_BeforeActionButtonPressed);
					this.ultraCalculator.AfterCalculatePending -= new EventHandler(Calculator_AfterCalculatePending);
					this.ultraCalculator.AfterActionButtonPressed -= new EventHandler(Calculator_AfterActionButtonPressed);
					this.ultraCalculator.AfterCalculationComplete -= new EventHandler(Calculator_AfterCalculationComplete);
					this.ultraCalculator.BeforeButtonClicked -= new BeforeButtonClickedEventHandler(Calculator_BeforeButtonClicked);
					this.ultraCalculator.AfterButtonClicked -= new CalculatorButtonEventHandler(Calculator_AfterButtonClicked);

					// Cleared after the handlers are removed so this control no longer refers to
					// the disposed calculator.
					this.ultraCalculator = null;
				}
			}
			base.Dispose(disposing);
		}
		#endregion Dispose

		#region Event Handlers
		/// <summary>
		/// Each handler forwards the calculator's event to the owning drop-down, with this host as
		/// the sender, so subscribers see it as coming from the drop-down.
		/// </summary>
		private void Calculator_AfterCalculationComplete(object sender, EventArgs e)
		{
			this.UltraCalculatorDropDown.OnAfterCalculationComplete(this, e);
		}

		private void Calculator_BeforeButtonClicked(object sender, OnBeforeButtonClickedEventArgs e)
		{
			this.UltraCalculatorDropDown.OnBeforeButtonClicked(this, e);
		}

		private void Calculator_AfterActionButtonPressed(object sender, EventArgs e)
		{
			this.UltraCalculatorDropDown.OnAfterActionButtonPressed(this, e);
		}

		private void Calculator_AfterCalculateImmediate(object sender, EventArgs e)
		{
			this.UltraCalculatorDropDown.OnAfterCalculateImmediate(this, e);
		}

		private void Calculator_AfterCalculatePending(object sender, EventArgs e)
		{
			this.UltraCalculatorDropDown.OnAfterCalculatePending(this, e);
		}

		private void Calculator_DefaultCalculationFail(object sender, OnDefaultCalculationFailEventArgs e)
		{
			this.UltraCalculatorDropDown.OnDefaultCalculationFail(this, e);
		}

		private void Calculator_BeforeActionButtonPressed(object sender, OnCalculateImmediateEventArgs e)
		{
			this.UltraCalculatorDropDown.OnBeforeActionButtonPressed(this, e);
		}

		private void Calculator_BeforeCalculateImmediate(object sender, OnCalculateImmediateEventArgs e)
		{
			this.UltraCalculatorDropDown.OnBeforeCalculateImmediate(this, e);
		}

		private void Calculator_BeforeCalculatePending(object sender, OnCalculatePendingEventArgs e)
		{
			this.UltraCalculatorDropDown.OnBeforeCalculatePending(this, e);
		}

		/// <summary>
		/// Unlike the other handlers, this one forwards only the event arguments, without a sender.
		/// </summary>
		private void Calculator_AfterButtonClicked( object sender, CalculatorButtonEventArgs e )
		{
			this.UltraCalculatorDropDown.OnAfterButtonClicked( e );
		}
		#endregion // Event Handlers

		#region HasOkButtonAppearance
		/// <summary>
		/// Returns true if appearance attributes have been set for the element within this object.
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool HasOkButtonAppearance
		{
			get
			{
				return null != this.oKButtonAppearanceHolder && this.oKButtonAppearanceHolder.HasAppearance;
			}
		}
		#endregion // HasOkButtonAppearance

		#region HasCancelButtonAppearance
		/// <summary>
		/// Returns true if appearance attributes have been set for the element within this object.
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool HasCancelButtonAppearance
		{
			get
			{
				return null != this.cancelButtonAppearanceHolder && this.cancelButtonAppearanceHolder.HasAppearance;
			}
		}
		#endregion // HasCancelButtonAppearance

		/// <summary>
		/// Boolean value indicating whtether the ok and cancel buttons should be displayed.
		/// </summary>
		public bool ShowOKCancel
		{
			get
			{
				return this.showOKCancel;
			}
			// Setting this neither relays out nor repaints; the calculator size only changes on
			// the next SizeChanged.
			set
			{
				this.showOKCancel = value;
			}
		}

		/// <summary>
		/// Lays out the calculator when the size of the control changes.
		/// </summary>
		/// <param name="sender">delegate parameter</param>
		/// <param name="e">delegate parameter</param>
		private void Control_SizeChanged(object sender, EventArgs e)
		{
			// Shrinks the client area by 2 on every side and shifts it right by 1, so the
			// calculator sits inside the border. For a 200x150 control the calculator gets (1,2)
			// and 196x146.
			Rectangle r = new Rectangle(new Point(0, 0), this.Size);
			r.Inflate(-2, -2);
			r.Offset(1, 0);

			// When the buttons are shown, the button strip height is taken off the bottom.
			// PositionChildElements places the buttons below the calculator's bottom edge, so the
			// calculator must be sized first.
			if (this.showOKCancel)
			{
				this.ultraCalculator.Location = r.Location;
				Size sz = r.Size;
				sz.Height -= this.defaultButtonSpace;
				this.ultraCalculator.Size = sz;
			}
			else
			{
				ultraCalculator.Location = r.Location;
				ultraCalculator.Size = r.Size;
			}
		}

		/// <summary>
		/// Resolves the appearance for the CancelButton ui element
		/// </summary>
		/// <param name="appData">the structure to resolve</param>
		/// <param name="requestedProps">Requested props. They will be stripped out of this variable once they have been resolved.</param>
		public void ResolveCancelButtonAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
		{
			if ( this.HasCancelButtonAppearance )
			{
				// Explicit settings are merged first; MergeData clears the flags it resolves, and
				// if none are left the defaults below are skipped.
				this.cancelButtonAppearanceHolder.Appearance.MergeData(ref appData, ref requestedProps);

				if ((AppearancePropFlags)0 == requestedProps)
					return;
			}

			// See if some props are already set or the appearances has the default values for them in which case
			// we don't need to do anything.

			if ( (AppearancePropFlags.TextHAlign & requestedProps) != 0 &&
				 ! appData.HasPropertyBeenSet( AppearancePropFlags.TextHAlign ) )
			{
				appData.TextHAlign = Infragistics.Win.HAlign.Center;
				requestedProps &= ~AppearancePropFlags.TextHAlign;
			}

			if ( (AppearancePropFlags.TextVAlign & requestedProps) != 0 &&
				 ! appData.HasPropertyBeenSet( AppearancePropFlags.TextVAlign ) )
			{
				appData.TextVAlign = Infragistics.Win.VAlign.Middle;
				requestedProps &= ~AppearancePropFlags.TextVAlign;
			}
		}

		/// <summary>
		/// Resolves the apeparance for the OK button ui element
		/// </summary>
		/// <param name="appData">The structure to be resolved.</param>
		/// <param name="requestedProps">Requested props. They will be stripped out of this variable once they have been resolved.</param>
		public void ResolveOkButtonAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
		{
			// Same order as ResolveCancelButtonAppearance: the explicit appearance first, then
			// centered alignment as the default.
			if ( this.HasOkButtonAppearance )
			{
				this.oKButtonAppearanceHolder.Appearance.MergeData( ref appData, ref requestedProps );

				if ( (AppearancePropFlags)0 == requestedProps )
					return;
			}

			// See if some props are already set or the appearances has the default values for them in which case
			// we don't need to do anything.

			if ( (AppearancePropFlags.TextHAlign & requestedProps) != 0 &&
				 ! appData.HasPropertyBeenSet( AppearancePropFlags.TextHAlign ) )
			{
				appData.TextHAlign = Infragistics.Win.HAlign.Center;
				requestedProps &= ~AppearancePropFlags.TextHAlign;
			}

			if ( (AppearancePropFlags.TextVAlign & requestedProps) != 0 &&
				 ! appData.HasPropertyBeenSet( AppearancePropFlags.TextVAlign ) )
			{
				appData.TextVAlign = Infragistics.Win.VAlign.Middle;
				requestedProps &= ~AppearancePropFlags.TextVAlign;
			}
		}

		/// <summary>
		/// Internal member that attaches this control to the calcdropdowneditor.
		/// </summary>
		/// <param name="editor"><see cref="CalcDropDownEditor"/> that embedds this control</param>
		internal void AttachToCalcDropDownEditor(CalcDropDownEditor editor)
		{
			this.calcDropDownEditor = editor;
		}

		/// <summary>
		/// Used internally to address that the OK button had been pressed.
		/// </summary>
		/// <param name="sender">Parameter definition from delegate</param>
		/// <param name="e">Parameter definition from delegate</param>
		internal void OKButtonPressed(object sender, UIElementEventArgs e)
		{
			// Update the main editor's value with the new value that this control contains
			shouldCommitValue = true;

			// Send a CloseUp to the editor so that it behaves like a usual dropdown
			calcDropDownEditor.CloseUp();
		}

		/// <summary>
		/// Used internally to handle dropdown cancel
		/// </summary>
		/// <param name="sender">Parameter definition from delegate</param>
		/// <param name="e">Parameter definition from delegate</param>
		internal void CancelButtonPressed(object sender, UIElementEventArgs e)
		{
			// Cleared before CloseUp so that the editor discards the calculator's value.
			shouldCommitValue = false;
			calcDropDownEditor.CloseUp();
		}

		/// <summary>
		/// Used internally to reset this control
		/// </summary>
		internal void ResetControl()
		{
			// Puts the commit flag back to true, so a drop-down closed without pressing Cancel
			// commits its value.
			shouldCommitValue = true;
		}

		/// <summary>
		/// Used internally to determines if the parent editor should change or not.
		/// </summary>
		/// <returns>Boolean</returns>
		internal bool ShouldCommitControlValue()
		{
			return shouldCommitValue;
		}
	}
}
