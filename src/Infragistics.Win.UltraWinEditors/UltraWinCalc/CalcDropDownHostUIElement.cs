using System;
using System.Drawing;
using Infragistics.Win;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinEditors.UltraWinCalc
{
	/// <summary>
	/// Calc drop down host control ui element.
	/// </summary>
	public class CalcDropDownHostUIElement : ControlUIElementBase
	{
		private CalcDropDownHostButtonUIElement cancelButtonElement = null;
		private CalcDropDownHostButtonUIElement okButtonElement = null;

		/// <summary>
		/// Initializes a new instance of the CalcDropDownHostUIElement
		/// </summary>
		/// <param name="calcDropDownHost"><see cref="CalcDropDownHost"/></param>
		public CalcDropDownHostUIElement(CalcDropDownHost calcDropDownHost)
			: base( calcDropDownHost, calcDropDownHost )	// why?  because we need to implement the IUltraControl interface
		{
		}

		#region PositionChildElements
		/// <summary>
		/// Positions the element's children in the element's rectangle
		/// </summary>
		protected override void PositionChildElements()
		{
			// First empty out the old list
			this.ChildElements.Clear();

			if (this.CalcDropDownHost.ShowOKCancel)
			{

				// Cancel sits right-aligned under the calculator, DefaultButtonVPad below its
				// bottom edge. For example, a calculator at (1,2) of size 196x100 with 75x23
				// buttons and VPad 4 puts Cancel at (122,106).
				Rectangle bounds = new Rectangle(new Point(this.CalcDropDownHost.UltraCalculator.Location.X + this.CalcDropDownHost.UltraCalculator.Size.Width - this.CalcDropDownHost.DefaultButtonSize.Width, this.CalcDropDownHost.UltraCalculator.Location.Y + this.CalcDropDownHost.UltraCalculator.Size.Height + this.CalcDropDownHost.DefaultButtonVPad), this.CalcDropDownHost.DefaultButtonSize );

				this.CancelButtonElement.Rect = bounds;
				// OK goes to the left of Cancel, separated by DefaultButtonHPad.
				bounds.Offset(-(bounds.Width + this.CalcDropDownHost.DefaultButtonHPad), 0);
				this.OKButtonElement.Rect = bounds;
				// If OK would start left of the border, both buttons are shrunk to just under half
				// the inner width and laid out left to right. For a 200 inner width with HPad 4,
				// each is 92 wide, starting at Left+4 and Left+100.
				if (bounds.Left < this.RectInsideBorders.Left)
				{
					bounds.X = this.RectInsideBorders.Left + this.CalcDropDownHost.DefaultButtonHPad;
					bounds.Width = (this.RectInsideBorders.Width / 2) - this.CalcDropDownHost.DefaultButtonHPad * 2;
					this.OKButtonElement.Rect = bounds;
					bounds.Offset(bounds.Width + this.CalcDropDownHost.DefaultButtonHPad, 0);
					this.CancelButtonElement.Rect = bounds;
				}

				// OK is added before Cancel, which sets the order of the child elements.
				this.ChildElements.Add(this.OKButtonElement);
				this.ChildElements.Add(this.CancelButtonElement);
			}
		}
		#endregion PositionChildElements

		#region CalcDropDownHost
		/// <summary>
		/// Returns the control for this ui element.
		/// </summary>
		internal CalcDropDownHost CalcDropDownHost
		{
			get
			{
				return this.Control as CalcDropDownHost;
			}
		}
		#endregion CalcDropDownHost

		#region Privates
		/// <summary>
		/// Ok button ui element
		/// </summary>
		private ButtonUIElement OKButtonElement
		{
			get
			{
				if ( this.okButtonElement == null )
				{
					// Created once per element; the click handler and localized text are attached
					// only at creation.
					this.okButtonElement = new CalcDropDownHostButtonUIElement( this, CalcDropDownHostButtonType.OK );
					this.okButtonElement.ElementClick += new UIElementEventHandler(this.CalcDropDownHost.OKButtonPressed);
					this.okButtonElement.Text = SR.GetString("DropDownHostOK");
				}

				return this.okButtonElement;
			}
		}

		/// <summary>
		/// Returns the cancel button ui element
		/// </summary>
		private ButtonUIElement CancelButtonElement
		{
			get
			{
				if ( this.cancelButtonElement == null )
				{
					this.cancelButtonElement = new CalcDropDownHostButtonUIElement( this, CalcDropDownHostButtonType.Cancel );
					this.cancelButtonElement.ElementClick += new UIElementEventHandler(this.CalcDropDownHost.CancelButtonPressed);
					this.cancelButtonElement.Text = SR.GetString("DropDownHostCancel");
				}

				return this.cancelButtonElement;
			}
		}
		#endregion privates

		#region BorderStyle
		/// <summary>
		/// Gets the resolved border style
		/// </summary>
		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				return this.CalcDropDownHost.BorderStyleResolved;
			}
		}
		#endregion BorderStyle

		#region InitAppearance
		/// <summary>
		/// Overridden. Initializes the appearance structure with the custom settings for this element.
		/// </summary>
		/// <param name="appearance">Appearance data to initialize.</param>
		/// <param name="requestedProps">Members to initialize. After method returns, the flags
		/// representing initialized members in the appearance are removed from this value.</param>
		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			// The calculator's appearance is resolved first, so it takes precedence over the base
			// control element's defaults.
			this.CalcDropDownHost.UltraCalculator.ResolveAppearance( ref appearance, ref requestedProps );

			base.InitAppearance( ref appearance, ref requestedProps );
		}
		#endregion
	}

	/// <summary>
	/// Event arg class for the BeforeButtonClicked event
	/// </summary>
	public class OnBeforeButtonClickedEventArgs : System.ComponentModel.CancelEventArgs
	{
		private CalculatorButton button;

		/// <summary>
		/// Initializes an instance of the OnBeforeButtonClicked event argument class
		/// </summary>
		/// <param name="button">The calculator button that has just been clicked</param>
		public OnBeforeButtonClickedEventArgs(CalculatorButton button)
		{
			this.button = button;
		}

		/// <summary>
		/// Returns or sets the Calculator button that was clicked.
		/// </summary>
		public CalculatorButton Button
		{
			get{ return this.button; }
			set{ this.button = value; }
		}
	}

	/// <summary>
	/// Event argument container for an immediate calculation.
	/// </summary>
	public class OnCalculateImmediateEventArgs : System.ComponentModel.CancelEventArgs
	{
		private string currentValue;
		private string operation;


		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="currentValue">The current value</param>
		/// <param name="operation">The operation to perform</param>
		public OnCalculateImmediateEventArgs(string currentValue, string operation)
		{
			this.currentValue = currentValue;
			this.operation = operation;
		}

		/// <summary>
		/// Returns or sets the current value.
		/// </summary>
		public string CurrentValue
		{
			get
			{
				return this.currentValue;
			}
			set
			{
				this.currentValue = value;
			}
		}

		/// <summary>
		/// Returns or sets the current value as a decimal.
		/// </summary>
		public decimal CurrentValueDecimal
		{
			get
			{
				try
				{
					// Any parse failure, including a null string, is rethrown as a general
					// Exception with a localized message, and the original exception is lost.
					return System.Decimal.Parse(this.currentValue);
				}
				catch
				{
					throw new Exception(SR.GetString("LE_V2_Exception_11"));
				}
			}
			set
			{
				// Stored with the current culture's ToString, matching the culture that Parse uses
				// on read.
				this.currentValue = value.ToString();
			}
		}

		/// <summary>
		/// Returns or sets the operation.
		/// </summary>
		public string Operation
		{
			get
			{
				return this.operation;
			}
			set
			{
				this.operation = value;
			}
		}
	}

	/// <summary>
	/// Event argument container for a pending calculation.
	/// </summary>
	public class OnCalculatePendingEventArgs : OnCalculateImmediateEventArgs
	{
		private string previousValue;

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="currentValue">The current value</param>
		/// <param name="previousValue">The previous value</param>
		/// <param name="operation">The operation to perform</param>
		public OnCalculatePendingEventArgs(string currentValue, string previousValue, string operation) : base(currentValue, operation)
		{
			this.previousValue = previousValue;
		}

		/// <summary>
		/// Returns or sets the previous value.
		/// </summary>
		public string PreviousValue
		{
			get
			{
				return this.previousValue;
			}
			set
			{
				this.previousValue = value;
			}
		}

		/// <summary>
		/// Returns or sets the previous value as a decimal.
		/// </summary>
		public decimal PreviousValueDecimal
		{
			get
			{
				try
				{
					// Same parse and rethrow rule as CurrentValueDecimal.
					return System.Decimal.Parse(this.previousValue);
				}
				catch
				{
					throw new Exception(SR.GetString("LE_V2_Exception_11"));
				}
			}
			set
			{
				this.previousValue = value.ToString();
			}
		}
	}

	/// <summary>
	/// Event argument container for the DefaultCalculationFail event.
	/// </summary>
	public class OnDefaultCalculationFailEventArgs : System.ComponentModel.CancelEventArgs
	{
		private string errMsg = "";
		/// <summary>
		/// Null unless one is passed in; the array is kept by reference, not copied.
		/// </summary>
		private string[] values = null;
		private string operation = "";

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="errMsg">Error message of failure</param>
		/// <param name="values">The values passed to the calculation routine that failed</param>
		/// <param name="operation">The operation that was performed.</param>
		public OnDefaultCalculationFailEventArgs(string errMsg, string[] values, string operation)
		{
			this.errMsg = errMsg;
			this.values = values;
			this.operation = operation;
		}

		/// <summary>
		/// Returns or sets the error message associated with this failure
		/// </summary>
		public string ErrMsg
		{
			get 
			{
				return errMsg;
			}
			set
			{
				errMsg = value;
			}
		}

		/// <summary>
		/// Returns or sets the values that resulted in this failure.
		/// </summary>
		public string[] Values
		{
			get 
			{
				return values;
			}
			set
			{
				values = value;
			}
		}

		/// <summary>
		/// Returns or sets the operation that was performed when the failure occurred
		/// </summary>
		public string Operation
		{
			get 
			{
				return operation;
			}
			set
			{
				operation = value;
			}
		}

	}

	/// <summary>
	/// Event argument container for the AfterButtonClicked event.
	/// </summary>
	public class CalculatorButtonEventArgs : System.EventArgs
	{
        #region CalculatorButtonEventArgs

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="button">The calculator button that was originally clicked</param>
        public CalculatorButtonEventArgs( CalculatorButton button )
        {
            this.button = button;
        }

        #endregion //CalculatorButtonEventArgs

        #region Button

        private CalculatorButton button;

        /// <summary>
        /// Returns the calculator button that was originally clicked
        /// </summary>
        public CalculatorButton Button
        {
            get { return button; }
        }

        #endregion //Button
	}
}
