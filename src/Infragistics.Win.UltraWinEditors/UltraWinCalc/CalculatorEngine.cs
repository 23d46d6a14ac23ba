namespace Infragistics.Win.UltraWinEditors.UltraWinCalc
{
	using System;
	using System.Collections;
	using System.Globalization;
	using System.Windows.Forms;
	using Microsoft.VisualBasic;
	using Infragistics.Shared;

	/// <summary>
	/// The core maths engine, providing the mathematical functionality of the Ultra Calculator
	/// </summary>
    public class CalculatorEngine
	{
		string				decimalSymbol				= ".";
		bool				autoDetectDecimalSymbol		= true;
		string				groupSymbol					= ",";
		bool				autoDetectGroupSymbol		= true;
		int					groupSize					= 3;
		bool				digitGrouping				= true;
		bool				calculationPerformed		= false;

		ArrayList			buttonArrayList				= null;
		CalculatorButton	lastUsedPendingCalculationOperator = new CalculatorButton("", CalculatorButtonType.Operator);
		CalculatorButton	lastPendingValue			= new CalculatorButton("", CalculatorButtonType.Numeric);
		bool				errorHasOccured				= false;
		string				errorText					= "";
		CalculatorButton	memoryValue					= new CalculatorButton("", CalculatorButtonType.Numeric);
		int					dummySignValue				= 1;
		CalculatorButton	lastButtonPushed			= null;

		/// <summary>
		/// The event is fired when a button is clicked before the UltraCalculator processes the event.
		/// </summary>
		public event BeforeButtonClickedEventHandler BeforeButtonClicked;

		/// <summary>
		/// Occurs when UltraCalculator calculation is complete.
		/// </summary>
		public event System.EventHandler AfterCalculationComplete;

		/// <summary>
		/// Occurs when a button is clicked before the UltraCalculator pending calculations are performed.
		/// </summary>
		public event BeforeCalculatePendingEventHandler BeforeCalculatePending;

		/// <summary>
		/// Occurs when a button is clicked after the UltraCalculator pending calculations are performed.
		/// </summary>
		public event System.EventHandler AfterCalculatePending;

		/// <summary>
		/// Occurs when a button is clicked before the UltraCalculator performs immediate calculations.
		/// </summary>
		public event BeforeCalculateImmediateEventHandler BeforeCalculateImmediate;

		/// <summary>
		/// Occurs when a button is clicked after the UltraCalculator performs immediate calculations.
		/// </summary>
		public event System.EventHandler AfterCalculateImmediate;

		/// <summary>
		/// Occurs if an error occurs when trying to perform a calculation.
		/// </summary>
		public event BeforeDefaultCalculationFailEventHandler DefaultCalculationFail;

		/// <summary>
		/// Occurs when an action button is clicked before the UltraCalculator performs an action.
		/// </summary>
		public event BeforeCalculateImmediateEventHandler BeforeActionButtonPressed;

		/// <summary>
		/// Occurs when an action button is clicked after the UltraCalculator performs an action.
		/// </summary>
		public event System.EventHandler AfterActionButtonPressed;

		/// <summary>
		/// Occurs after a button has been completely processed by the calculator.
		/// </summary>
		public event CalculatorButtonEventHandler AfterButtonClicked;

		/// <summary>Serializers</summary>
		public bool ShouldSerializeAutoDetectDecimalSymbol() { return false == this.autoDetectDecimalSymbol; }
		/// <summary>Serializers</summary>
		public bool ShouldSerializeAutoDetectGroupSymbol() { return false == this.autoDetectGroupSymbol; }
		/// <summary>Serializers</summary>
		public bool ShouldSerializeDigitGrouping() { return false == this.digitGrouping; }
		/// <summary>Serializers</summary>
		public bool ShouldSerializeGroupSize() { return 3 != this.groupSize; }

		/// <summary>Serializers</summary>
		public bool ShouldSerializeDecimalSymbol() 
		{
			if ( ! this.autoDetectDecimalSymbol )
			{
				System.Globalization.NumberFormatInfo numFmt = 
					System.Globalization.CultureInfo.CurrentCulture.GetFormat( typeof(System.Globalization.NumberFormatInfo))
					as System.Globalization.NumberFormatInfo;
				return null != numFmt && this.decimalSymbol != numFmt.NumberDecimalSeparator;
			}

			return false;
		}

		/// <summary>Serializers</summary>
		public bool ShouldSerializeGroupSymbol() 
		{
			if ( ! this.autoDetectGroupSymbol )
			{
				System.Globalization.NumberFormatInfo numFmt = 
					System.Globalization.CultureInfo.CurrentCulture.GetFormat( typeof(System.Globalization.NumberFormatInfo))
					as System.Globalization.NumberFormatInfo;
				return null != numFmt && this.groupSymbol != numFmt.NumberGroupSeparator;
			}

			return false;
		}

		/// <summary>
		/// Resets the value for the DigitGrouping property.
		/// </summary>
		public void ResetDigitGrouping() { this.digitGrouping = true; }

		/// <summary>
		/// Resets the value for the AutoDetectDecimalSymbol property.
		/// </summary>
		public void ResetAutoDetectDecimalSymbol() { this.autoDetectDecimalSymbol = true; }

		/// <summary>
		/// Resets the value for the AutoDetectGroupSymbol property.
		/// </summary>
		public void ResetAutoDetectGroupSymbol() { this.autoDetectGroupSymbol = true; }

		/// <summary>
		/// Resets the value for the GroupSize property.
		/// </summary>
		public void ResetGroupSize() { this.groupSize = 3; }

		/// <summary>
		/// Resets the value for the DecimalSymbol property.
		/// </summary>
		public void ResetDecimalSymbol() 
		{ 
			System.Globalization.NumberFormatInfo numFmt = 
				System.Globalization.CultureInfo.CurrentCulture.GetFormat( typeof(System.Globalization.NumberFormatInfo))
				as System.Globalization.NumberFormatInfo;
			this.decimalSymbol = null != numFmt ? numFmt.NumberDecimalSeparator : ".";		
		}

		/// <summary>
		/// Resets the value for the GroupSymbol property.
		/// </summary>
		public void ResetGroupSymbol() 
		{
			System.Globalization.NumberFormatInfo numFmt = 
				System.Globalization.CultureInfo.CurrentCulture.GetFormat( typeof(System.Globalization.NumberFormatInfo))
				as System.Globalization.NumberFormatInfo;
			this.groupSymbol = null != numFmt ? numFmt.NumberGroupSeparator : ".";
		}

		/// <summary>
		/// Gets or sets the value to be used as a digit group separator in the UltraCalculator.
		/// </summary>
		/// <remarks>
		/// <p class="body">Use the <b>GroupSymbol</b> property to specify the character(s) to use for 
		/// separating group digits in the UltraCalculatorDisplay. If <b>AutoDetectGroupSymbol</b> is 
		/// <b>True</b>, this value is overridden by the value specified in the <b>CurrentInfo.NumberGroupSymbol</b> 
		/// property of the <b>NumberFormatInfo</b> class. To distinguish more clearly between different number groups, 
		/// consider using a symbol that differs from the one that separates integers and decimal fractions in the 
		/// output of the Ultra Calculator. This property can contain one or more characters.</p>
		/// </remarks>
		public string GroupSymbol
		{
			get
			{
				// Auto-detect reads the currency group separator of the current culture, not the
				// number group separator used by ShouldSerializeGroupSymbol.
				if( this.autoDetectGroupSymbol )
					return System.Globalization.NumberFormatInfo.CurrentInfo.CurrencyGroupSeparator;
				else
					return this.groupSymbol;
			}
			set
			{
				this.groupSymbol = value;
			}
		}

		/// <summary>
		/// Gets or sets whether the <b>GroupSymbol</b> is determined automatically based on system information.
		/// </summary>
		/// <remarks>
		/// <p class="body">When <b>AutoDetectGroupSymbol</b> is <b>True</b>, the value for the <b>GroupSymbol</b> setting is 
		/// determined based on the settings from the <b>CurrentInfo.CultureInfo</b> property of the <b>NumberFormatInfo</b> object. 
		/// Each Culture has its own formatting rules. The GroupSymbol is also known as the NumberGroupSeparator. Set this 
		/// property to <b>False</b> to specify a GroupSymbol yourself. This property affects the display only, and does 
		/// NOT reflect the way numbers are entered into the Ultra Calculator.</p>
		/// </remarks>
		public bool AutoDetectGroupSymbol
		{
			get
			{
				return this.autoDetectGroupSymbol;
			}
			set
			{
				this.autoDetectGroupSymbol = value;
			}
		}
    
		/// <summary>
		/// Gets or sets the value that is used for separating whole numbers from decimals in the output of the UltraCalculator.
		/// </summary>
		/// <remarks>
		/// <p class="body">Use the <b>DecimalSymbol</b> property to specifiy the value that is used for separating whole numbers 
		/// from decimals in the output of the UltraCalculator. This setting is independent of the DecimalSymbol setting of the 
		/// UltraNumericEditor. If <b>AutoDetectDecimalSymbol</b> is <b>True</b>, the characters for the UltraCalculator's output 
		/// are determined by the <b>CurrentInfo.NumberDecimalSymbol</b> of thecurrent Culture.</p>
		/// </remarks>
		public string DecimalSymbol
		{
			get
			{
				// Auto-detect reads the currency decimal separator of the current culture, not the
				// number decimal separator used by ShouldSerializeDecimalSymbol.
				if( this.autoDetectDecimalSymbol )
					return System.Globalization.NumberFormatInfo.CurrentInfo.CurrencyDecimalSeparator;
				else
					return this.decimalSymbol;
			}
			set
			{
				this.decimalSymbol = value;
			}
		}

		/// <summary>
		/// Gets or sets whether the UltraCalculator automatically sets the symbol to be used to separate whole numbers from decimals in the display.
		/// </summary>
		/// <remarks>
		/// <p class="body">When <b>AutoDetectDecimalSymbol</b> is <b>True</b>, the value for the <b>DecimalSymbol</b> setting is determined based on the 
		/// the settings from the <b>CurrentInfo.CultureInfo</b> property of the <b>NumberFormatInfo</b> object. Each Culture has its own formatting rules. 
		/// Set this property to <b>False</b> to specify a DecimalSymbol value yourself. Regardless of whether this property is set to <b>True</b> or 
		/// <b>False</b>, you can enter only one decimal value into the UltraCalculator display.</p>
		/// </remarks>
		public bool AutoDetectDecimalSymbol
		{
			get
			{
				return this.autoDetectDecimalSymbol;
			}
			set
			{
				this.autoDetectDecimalSymbol = value;
			}
		}

		/// <summary>
		/// Gets or sets the number of digits in a digit group.
		/// </summary>
		/// <remarks>
		/// <p class="body">Use the <b>GroupSize</b> property to specify the number of digits in 
		/// each digit group of a calculator number, as long as this does not exceed the total number
		/// of characters of the entry. Typically, Digit grouping is used to group thousands 
		/// (= 3-digit groups) or ten thousands (= 4-digit groups).</p>
		/// </remarks>
		public int GroupSize
		{
			get
			{
				return this.groupSize;
			}
			set
			{
				// Zero is allowed and turns grouping off, as FormatDisplayString only groups when
				// GroupSize is above 0.
				if (value < 0)
					throw new ArgumentException( SR.GetString("LER_UltraWinCalculator_GroupSize_Exception"));
				this.groupSize = value;
			}
		}

		/// <summary>
		/// Gets the value of the display region of UltraCalculator as a string. 
		/// The property always returns the FIRST CalculatorButton of Type Number
		/// that was pushed after a calculation. The FIRST button is pushed returns the next button 
		/// and so on in sequential order until the current value is reached.
		/// </summary>
		public string DisplayString
		{
			get
            {
                if( this.errorHasOccured)
					return this.errorText;

				// Scans from the front of the list, so the newest numeric entry is shown; with an
				// error the error text replaces any number.
				for (int i=0; i <this.ButtonArrayList.Count; i++)
				{
					if (((CalculatorButton)this.ButtonArrayList[i]).Type == CalculatorButtonType.Numeric)
					{
						return this.FormatDisplayString(((CalculatorButton)this.ButtonArrayList[i]).Key);
					}
				}
                // An empty list still shows a zero with the decimal symbol, matching how
                // FormatDisplayString pads numbers without a fraction.
                return (String.Concat("0", this.DecimalSymbol));
            }
		}

		/// <summary>
		/// Reflects whether the Digit Grouping is used.
		/// </summary>
		public bool DigitGrouping
		{
			get
			{	
				return this.digitGrouping;
			}
			set
			{
				this.digitGrouping = value;
			}
		}

		/// <summary>
		/// Provides a read-only facility to retrieve the current decimal value for the UltraCalculator.
		/// </summary>
		/// <remarks>
		/// <p class="body">You can use the <b>DisplayNumeric</b> property to access the current decimal value 
		/// in the UltraCalculator readonly regardless of whether the UltraCalculator is in Decimal mode.</p>
		/// </remarks>
		public decimal DisplayValue
		{
			get
			{
				try
				{
					// Parsed with the invariant culture, matching how keys are stored; a failed
					// parse raises the fail event and returns 0.
					if(this.CurrentValue != null && this.CurrentValue.Key.Length > 0)
						return Decimal.Parse(this.CurrentValue.Key, this.FormatProvider);
					else
						return new Decimal(0);

				}
				catch
				{
					string message = "LDR_UltraCalculator_Exception_UnableToConvertToDecimal";
					string[] values = 
						{
							CurrentValue != null ? CurrentValue.Key : string.Empty,
							PreviousValue != null ? PreviousValue.Key : string.Empty
						};
					
					string operation = CurrentOperator != null ? CurrentOperator.Key : string.Empty;
                    				
					FireCalculationFailEvent(Infragistics.Shared.SR.GetString(message), values, operation);
					return new Decimal(0);
				}
			}
		}

		/// <summary>
		/// Clears the current calculation. Occurs when the CE button is clicked.
		/// </summary>
		/// <remarks>
		/// <p class="body">Oftentimes you will want to clear just the entry of a number. For example, if you were to
		/// enter 1234 in the UltraCalculator and then actually mean to enter 12345, you would simply want to clear 
		/// the 1234 and retype 12345. Just as we did this with our last calculator, we can do the same with 
		/// UltraCalculator by clicking the CE button. The CE button is simliar to that of a total reset, but instead, 
		/// only the displayed total is cleared. So if we would click the CE button now, the total will return to 0.</p>
		/// <p class="body">Although by calling this method you do not have to write any additional code, the following
		/// method describes what is taking place behind the scenes.</p>
		/// 
		/// <code>
		/// Private Sub ClearEntry()
		///     If Not Me.CurrentValue Is Nothing Then
		///         Me.CurrentValue.Key = "0"
		///     End If
		/// End Sub
		/// </code>
		/// </remarks>
		public void ClearEntry()
		{
			// Only a number at the front is cleared; an operator and earlier operand stay, so the
			// pending calculation continues.
			if (this.HasCurrentValue)
			{
				this.CurrentValue.Key = "0";
			}
			this.dummySignValue = 1;
		}

		/// <summary>
		/// Clears the last digit of a number.
		/// </summary>
		public void BackSpace()
		{
			if (this.HasCurrentValue && this.CurrentValue.Key.Length>0)
			{
				if (this.CurrentValue.Key.Length == 1)
				{
					this.CurrentValue.Key = "0";
				}
				else if (this.CurrentValue.Key[this.CurrentValue.Key.Length-1] == '.')
				{
					// A trailing "." is removed with the digit before it, e.g. "12." becomes "1".
					this.CurrentValue.Key = this.CurrentValue.Key.Substring(0,this.CurrentValue.Key.Length-2);
				}
				else
				{
					this.CurrentValue.Key = this.CurrentValue.Key.Substring(0,this.CurrentValue.Key.Length-1);
					// Check to make sure after this value has been removed, there are no superfulous chacacters
					// left in the key.
				
					if (this.CurrentValue.Key.Length == 1)
					{
						if (!Char.IsNumber(this.CurrentValue.Key,0))	
						{
							this.CurrentValue.Key = "0";						
							this.dummySignValue = 1;
						}
					}
				}
			}
		}

		/// <summary>
		/// Clears the current calculation. This operation occurs when the C button clicked.
		/// </summary>
		/// <remarks>
		/// <p class="body">The C button is similar to that of a total reset in that all calculations 
		/// and states pertaining to the calculations are lost. The DisplayNumeric property should 
		/// be 0 after this button is clicked.</p>
		/// <p class="body">The following pseudo code describes the logic that UltraCalculator performs when the
		/// method is invoked to clear everything.</p>
		/// 
		/// <code>
		/// Private Sub ClearAll()
		///		' clear the list off all entries
		///		Me.ButtonArrayList.Clear()
		///		
		///		' reset the last pending operators
		///		Me.ResetLastPendingOperators()
		///		
		///		' reset the dummySignValue
		///		Me.dummySignValue = 1
		/// End Sub
		/// </code>
		/// </remarks>
		public void ClearAll()
		{
			// ClearAll is the only place shown that clears the error flag directly, apart from a
			// cancelled fail event.
			this.errorHasOccured = false;

			this.ButtonArrayList.Clear();

			this.ResetLastPendingOperators();

			this.dummySignValue = 1;
		}

		/// <summary>
		/// Add the number in the display region to the number in memory.
		/// </summary>
		/// <remarks>
		/// <p class="body">This method logically performs an MS and 
		/// M+ in that order. This occurs only if a value is present, otherwise it returns without
		/// performing any operations.</p>
		/// </remarks>
		public void MemoryAdd()
		{	
			if(!this.HasCurrentValue)
				return;

			bool IsDecimalNumber = true;

			// Both values are parsed first to pick decimal or double addition; the double path
			// covers values outside decimal range.
			try
			{
				Decimal.Parse(this.CurrentValue.Key, this.FormatProvider);
				Decimal.Parse(this.MemoryValue.Key, this.FormatProvider);
			}
			catch
			{
				IsDecimalNumber = false;
			}
	
			try
			{
				if (IsDecimalNumber)
				{
					Decimal dblValue = new Decimal(0);
					if (this.CurrentValue != null && this.CurrentValue.Key != "")
					{
						dblValue = Decimal.Parse( this.CurrentValue.Key, this.FormatProvider );
					}
					this.MemoryAdd ( dblValue );
				}
				else
				{
					double dblOldValue = Double.Parse( this.CurrentValue.Key, this.FormatProvider );
					// An empty memory counts as zero.
					double dblMemoryValue        = (this.MemoryValue.Key == null || this.MemoryValue.Key.Length==0 ) ? 0 : Double.Parse( this.MemoryValue.Key, this.FormatProvider );

					dblMemoryValue += dblOldValue;

					this.MemoryValue.Key = dblMemoryValue.ToString(this.FormatProvider);
				}
			}
			catch
			{
				string[] values = 
					{
						CurrentValue != null ? CurrentValue.Key : string.Empty,
						PreviousValue != null ? PreviousValue.Key : string.Empty
					};
				string operation = CurrentOperator != null ? CurrentOperator.Key : string.Empty;
                string message = "LDR_UltraCalculator_Exception_UnableToConvertToDecimal";				

				FireCalculationFailEvent(Infragistics.Shared.SR.GetString(message), values, operation); 
			}
		}

		/// <summary>
		/// Add the parameter's value to the number in memory.
		/// </summary>
		/// <param name="number">The number to add to the memory.</param>
		public void MemoryAdd(Decimal number)
		{
			try
			{
				Decimal memoryValue = new Decimal(0);
	
				// An empty memory counts as zero; the sum is stored as text in the invariant culture
				// by ToString().
				if (this.MemoryValue.Key != "")
					memoryValue = Decimal.Parse(this.MemoryValue.Key, this.FormatProvider);

				memoryValue += number;
				this.MemoryValue.Key = memoryValue.ToString(this.FormatProvider);
			}
			catch
			{
				string[] values = 
					{
						CurrentValue != null ? CurrentValue.Key : string.Empty,
						PreviousValue != null ? PreviousValue.Key : string.Empty
					};
					
				string operation = CurrentOperator != null ? CurrentOperator.Key : string.Empty;

                string message = "LDR_UltraCalculator_Exception_UnableToConvertToDecimal";

				FireCalculationFailEvent(Infragistics.Shared.SR.GetString(message), values, operation); 
			}
		}

		/// <summary>
		/// The memory of the calculator is set to an empty value.
		/// </summary>
		public void MemoryClear()
		{
			this.memoryValue.Key = "";
		}

		/// <summary>
		/// Provides a read/write property of the memory value.
		/// </summary>
		public CalculatorButton MemoryValue
		{
			get{ return this.memoryValue; }
			set{ this.memoryValue = value; }
		}

		/// <summary>
		/// Places a copy of what is currently in the display to the memory area.
		/// </summary>
		public void MemoryStore()
		{
			if (this.HasCurrentValue)
			{
				// Memory receives its own copy of the text, so later typing does not change it.
				this.memoryValue.Key = (string)this.CurrentValue.Key.Clone();
			}
		}

		/// <summary>
		/// Overloaded method to allow a parameter to be passed which will be used to set the memory value.
		/// </summary>
		/// <param name="number">The decimal value to store into memory.</param>
		public void MemoryStore(Decimal number)
		{
			this.memoryValue.Key = number.ToString(this.FormatProvider);
		}

		/// <summary>
		/// Overloaded method to allow a parameter to be passed which will be used to set the memory value.
		/// </summary>
		/// <param name="stringValue">The string value to store into the memory.</param>
		public void MemoryStore(string stringValue)
		{
			this.memoryValue.Key = stringValue;
		}

		/// <summary>
		/// Retrieves the number stored in memory into the display region. 
		/// </summary>
		public void MemoryRecall()
		{
			if (this.HasCurrentValue)
			{	
				this.CurrentValue.Key = (string)this.memoryValue.Key.Clone();
			}
			else
			{
				// With no current number, the recalled value is inserted as the new front entry.
				this.CurrentValue = new CalculatorButton(this.memoryValue.Key, CalculatorButtonType.Numeric);
			}
		}

		/// <summary>
		/// Reflects whether an error has occured during a calculation.
		/// </summary>
		public bool HasErrorOccurred
		{
			get{ return this.errorHasOccured; }
		}
		
		/// <summary>
		/// Reflects whether a valid memory value exists.
		/// </summary>
		public bool HasMemoryValue
		{
			get
			{
				if (this.memoryValue.Key != string.Empty)
				{
					return true;
				}
				return false;
			}
		}
	
		/// <summary>
		/// Writes out a calculator button for processing. This method directs what actions will take
		/// place in the UltraCalculator.
		/// </summary>
		public void PushButton(CalculatorButton calcButton)
		{
			// Cancel the event
			//
			OnBeforeButtonClickedEventArgs buttonClickedArgs = new OnBeforeButtonClickedEventArgs(calcButton);
			// Host code may cancel the press or substitute another button; a cancelled press skips
			// processing and never reaches AfterButtonClicked, because the return comes before the
			// try.
			this.OnBeforeButtonClicked(this, buttonClickedArgs);
			if (buttonClickedArgs.Cancel)
				return;

			try
			{
				// The OnBeforeButtonClicked can return a new button in which case we
				// should be using the button returned via the event args.
				//
				CalculatorButton calculatorButton = 
					new CalculatorButton( buttonClickedArgs.Button.Key, buttonClickedArgs.Button.Type );

				// While in the error state only action buttons (C, CE, MR and so on) are
				// processed, which is how the user gets out of the error.
				if (this.errorHasOccured == true)
                {
                    // If the key being pushed is an ActionButton, it's ok to process
                    // because only a few actions can be performend when an error has
                    // occured.  Otherwise, no operations can be calculated.
                    if ( CalculatorButtonType.ActionButton != calculatorButton.Type )
                        return;
				}

				switch ( calculatorButton.Type )
				{
					/////////////////////
					// Number button
					/////////////////////
					case CalculatorButtonType.Numeric:
						{
							// After "=" or a memory button, the next digit starts a new number
							// instead of appending to the result.
							if ( this.ShouldClearExistingText && this.ListHasOperator && this.HasCurrentValue )
							{
								this.ButtonArrayList.RemoveAt(0);
							}
							else if ( this.ShouldClearExistingText )
							{
								// Reset the pending operators so that after a completed calculation the
								// resulting value is not erroneously taken as the previous value.
								this.ResetLastPendingOperators();
								this.ButtonArrayList.Clear();
							}
							
							// triage the button type to determine what action to take
							// disallowing multiple decimals in a number
							if (this.IsStringNumeric(calculatorButton.Key) || calculatorButton.Key == ".")
							{		
								if (this.HasCurrentValue)
								{	
									// Handle unusual values such as 012, with no decimals in it.
									////////////////////////
									if (this.CurrentValue.Key.Length > 1)
									{
										// A leading zero is dropped only when there is no decimal
										// point: "012" becomes "12", while "0.5" is kept.
										if (this.CurrentValue.Key[0].ToString() == "0")
										{
											if (Strings.InStr(this.CurrentValue.Key, ".", CompareMethod.Text) == 0)
											{
												this.CurrentValue.Key = this.CurrentValue.Key.Substring(1);
											}
										}
									}
									////////////////////////

									if ( (calculatorButton.Key == ".") && (this.CurrentValue.Key.IndexOf(".") > -1) ) 
									{
										return;
									}
									// Also ignore the series of two or more zeros.
									//
									else if ( ( calculatorButton.Key == "0" ) && ( this.CurrentValue.Key.IndexOf( "0" ) == 0 ) && this.CurrentValue.Key.IndexOf(".") == -1 && this.CurrentValue.Key.IndexOf("0") > -1 )
									{
										return;
									}

									// Keys are capped at 32 characters (see IsCurrentValueAtMax);
									// further digits only beep.
									if (this.IsCurrentValueAtMax)
									{
										// If the value has reached maximum size, beep to alert the user
										//
										Interaction.Beep();
									}
									else
									{
										// If the current value is already numeric, add on to it by using string concatenation
										//
										this.CurrentValue.Key += calculatorButton.Key;
									}

								}
								else
								{
									// With no number at the front (empty list or an operator
									// last), the digit starts a new value at index 0.
									this.ButtonArrayList.Insert(0, calculatorButton);
								}
							}
							break;
						}
						

					/////////////////////
					// Action Button
					/////////////////////
					case CalculatorButtonType.ActionButton:
						{
							this.PerformActionButton( calculatorButton );
							break;
						}

					/////////////////////
					// Operator Button
					/////////////////////
					case CalculatorButtonType.Operator:
						{
							// Any operator ends the pending +/- toggle for the current entry.
							this.dummySignValue = 1;

							// A chain like 2 + 3 * evaluates 2 + 3 first, and the * is then placed
							// in front of the result 5.
							if (this.HasCurrentValue && this.ListHasOperator && this.HasPreviousValue)
							{
								this.PerformPendingCalculations();
							}
							else if(this.ListHasOperator)
							{
								// user simply clicked the button twice; simply toggle the operator type
								this.CurrentOperator = calculatorButton;
								return;
							}

							// An operator is stored only when a number precedes it; an operator
							// pressed into an empty list is dropped.
							if (this.HasCurrentValue)
							{
								this.ButtonArrayList.Insert(0, calculatorButton);
							}
							this.ResetLastPendingOperators();

							
							break;
						}

					/////////////////////////////
					// Immediate Action Button
					/////////////////////////////
					case CalculatorButtonType.OperatorImmediateAction:
						{
							if ( null != calculatorButton )
							{
								if (calculatorButton.Key == "")
								{
									calculatorButton.Key = "0";
								}
								this.PerformImmediateCalculation( calculatorButton.Key );
							}

							this.ResetLastPendingOperators();

							break;
						}

					case CalculatorButtonType.OperatorPerformImmediateThenPendingCalculations:
						{
							if ( null != calculatorButton )
							{
								if (calculatorButton.Key == "")
								{
									calculatorButton.Key = "0";
								}
								this.PerformImmediateCalculation( calculatorButton.Key );
								if ( this.ListHasOperator )
									this.PerformPendingCalculations( );
							}

							this.ResetLastPendingOperators();

							break;	
						}

					////////////////////////////////
					// Handle Pending Calculations
					////////////////////////////////
					case CalculatorButtonType.OperatorPerformPendingCalculations:
						{
							this.dummySignValue = 1;

							if (this.ListHasOperator)
							{
								// Set the last pending value only when the current value is numeric.
								//
								if ( this.HasCurrentValue && this.IsStringNumeric( this.CurrentValue.Key ) )
								{					
									this.lastPendingValue = this.CurrentValue;
									this.lastUsedPendingCalculationOperator = this.CurrentOperator;
								}
								this.PerformPendingCalculations();
							}
							else if (this.HasLastPendingOperators)
							{
								// Use the previous operator & value to redo the calculation
								this.ButtonArrayList.Insert(0, this.lastUsedPendingCalculationOperator);
								this.ButtonArrayList.Insert(0, this.lastPendingValue);

								this.PerformPendingCalculations();
							}

							break;	
						}
				}

				// The flag is set by the Perform methods and cleared after every press, so
				// AfterCalculationComplete fires at most once per press.
				if (this.calculationPerformed)
				{
					// Indicates that a pending or immediate calculation has completed
					this.OnAfterCalculationComplete(this, new EventArgs());
				}
				calculationPerformed = false;
			}
			finally
			{
				// Runs in the finally block, so lastButtonPushed and AfterButtonClicked are
				// updated even after an early return such as an ignored duplicate decimal point.
				// The original button is recorded, not the one the event may have substituted.
				this.lastButtonPushed = calcButton;
				this.OnAfterButtonClicked( new CalculatorButtonEventArgs( calcButton ) );
			}
		}

		/// <summary>
		/// Helper function to determine whether a string value contains only numeric digits
		/// </summary>
		/// <param name="number"></param>
		/// <returns></returns>
		protected bool IsStringNumeric(string number)
		{
			// Digits, "." and "-" are accepted in any number and order; an empty string counts as
			// numeric.
			for (int i=0;i<number.Length;i++)
			{
				if (!Char.IsNumber(number,i)
					&& number[i] != '.'			
					&& number[i] != '-') 
				{
					return false;
				}
			}

			return true;
		}

		/// <summary>
		/// Returns the IFormatProvider to use for conversions relevant to the calculator.
		///	For example, CalculatorEngine uses this to format the display string.
		/// </summary>
		internal IFormatProvider FormatProvider
		{
			get
			{
				return System.Globalization.CultureInfo.InvariantCulture;
			}
		}

		/// <summary>
		///  Formats a string for display in the calculator
		/// </summary>
		/// <param name="displayText"></param>
		/// <returns></returns>
		protected virtual string FormatDisplayString( string displayText )
		{
			// Non-numeric text such as an error message is shown unchanged.
			if (this.IsStringNumeric(displayText)==false)
			{	
				return displayText;
			}

			// check the string to see if the decimal exists, if not, add it
			//
			int posDecimal = displayText.IndexOf(".");
			
			if (displayText == "")
			{
				// Every numeric display shows the decimal symbol: "12" becomes "12." and ".5"
				// becomes "0.5".
				displayText = "0" + this.DecimalSymbol;
			}
			else if (posDecimal == -1)	//not found
			{
				displayText += this.DecimalSymbol;
			}
			else if (posDecimal == 0)
			{
				displayText = displayText.Insert(0, "0");
			}

			// Keys always hold "." internally; only the display uses the culture or custom symbol.
			displayText = displayText.Replace(".", this.DecimalSymbol);

			// get the new decimal position
			//
			posDecimal = displayText.IndexOf(this.DecimalSymbol);

			// Only check if it is enabled ( > 0 )
			//
			if ( this.GroupSize > 0 )
			{
				// know check to see if digit grouping is required to seperate out the integer stuff
				// This requires that the number is > GroupSize + the fractional part ( including the 
				// decimal point )
				//
				if (this.DigitGrouping && displayText.Length > this.GroupSize+(displayText.Length-posDecimal))
				{
					// calculate the position to start the grouping
					//
					int pos = (displayText.Length-(displayText.Length-posDecimal))-this.GroupSize;

					for (;pos > 0; pos -= this.GroupSize)
					{
						displayText = displayText.Insert(pos,this.GroupSymbol);
					}
				}
				if (displayText.Length > 2)
				{
					// Removes a separator that grouping put right after a sign, e.g. "-,123."
					// becomes "-123.".
					if ( displayText[0] == '+' || displayText[0] == '-' ) 
					{
						if( displayText[1].ToString() == this.GroupSymbol )
							displayText = displayText[0]+displayText.Substring(2);
					}
				}
			}
			
			string negativeSign;
			try
			{
				negativeSign = System.Globalization.NumberFormatInfo.CurrentInfo.NegativeSign;
			
				// The sign is added only when the current value parses; the catch keeps the
				// formatted text otherwise.
				decimal.Parse(this.CurrentValue.Key, this.FormatProvider);

				// This also writes the sign into the key, so a pending negative toggle is applied
				// to the stored value the first time the display is formatted.
				if ((this.dummySignValue < 1) &&
					(Strings.InStr(displayText, negativeSign, CompareMethod.Text) == 0))
				{
					displayText = negativeSign + displayText;
					this.CurrentValue.Key = negativeSign + this.CurrentValue.Key;
				}
			}
			catch
			{
				// Keep the formatted text even if the display holds a string that can't be parsed.
				//
			}
		
			return displayText;
		}
	
		/// <summary>
		/// Convenience method for getting the current value of the calculator
		/// </summary>
		protected CalculatorButton CurrentValue
		{
			get
            { 
                if(this.HasCurrentValue)
				    return(CalculatorButton)this.ButtonArrayList[0]; 
                else
                    return new CalculatorButton("0", CalculatorButtonType.Numeric);
            }
			set
			{
				if ( this.HasCurrentValue )
					this.ButtonArrayList[ 0 ] = value;
				else
					this.ButtonArrayList.Insert( 0, value );
			}
		}
		
		/// <summary>
		/// Convenience method for getting the current operator of the calculator
		/// </summary>
		protected CalculatorButton CurrentOperator
		{
			get
            { 
                // When an operator is present it is expected at index 1, behind the value being
                // typed.
                if( this.ListHasOperator )
					return (CalculatorButton)this.ButtonArrayList[1]; 
				else
					return null;
            }
			set
			{
				if( this.ListHasOperator )
				{
					// The setter replaces the first operator found rather than index 1, so a
					// repeated operator press right after another operator (operator at index 0)
					// is swapped in place.
					for (int i = 0; i < this.ButtonArrayList.Count; i++)
					{
						if (((CalculatorButton)this.ButtonArrayList[i]).Type == CalculatorButtonType.Operator)
						{
							this.ButtonArrayList[ i ] = value;
							break;
						}
					}
				}
			}
		}

		/// <summary>
		/// Convenience method for getting the previous value of the calculator
		/// </summary>
		protected CalculatorButton PreviousValue
		{
			get
            { 
                // Index 2 is read only once two numeric entries exist, which in the newest-first
                // layout means value, operator, value.
                if(this.HasPreviousValue)
				    return (CalculatorButton)this.ButtonArrayList[2]; 
				else
					return new CalculatorButton("0", CalculatorButtonType.Numeric);
            }
			set
			{
				// The guard tests for a current value, not a previous one, so the write goes to
				// index 2 whenever the front entry is numeric.
				if ( this.HasCurrentValue )
					this.ButtonArrayList[ 2 ] = value;
				else
					this.ButtonArrayList.Insert( 2, value );
			}
		}

		/// <summary>
		/// Convenience method for checking if the calculator has a current value.
		/// </summary>
		protected bool HasCurrentValue
		{
			get
            { 
                // The list is kept newest-first: index 0 is the value being typed, index 1 the
                // operator, index 2 the earlier operand. A current value exists only when the
                // front entry is numeric, so right after an operator is pushed this is false.
                if( this.ButtonArrayList.Count > 0 && (((CalculatorButton)this.ButtonArrayList[0]).Type == CalculatorButtonType.Numeric))
					return true; 
				else
					return false;
            }
		}

		/// <summary>
		/// Convenience method for checking if the calculator has a previous value.
		/// </summary>
		protected bool HasPreviousValue
		{
			get
			{
			// Count the numeric items in the button array list.
				int nbrValues = 0;
				for (int i=0; i<this.ButtonArrayList.Count;i++)
				{
					if (((CalculatorButton)ButtonArrayList[i]).Type == CalculatorButtonType.Numeric)
					{
						nbrValues+=1;
						if(nbrValues == 2)
						{
							return true;
						}
					}
				}
				return false;
			}
		}
		/// <summary>
		/// Convenience method for checking if the list has an operator in it.
		/// </summary>
		protected bool ListHasOperator
		{
			get
			{
				for (int i = 0; i <this.ButtonArrayList.Count; i++)
				{
					if (((CalculatorButton)this.ButtonArrayList[i]).Type == CalculatorButtonType.Operator)
					{	
						return true;
					}
				}
				return false;
			}
		}

		/// <summary>
		/// Lazy instantiation of the buttonArrayList
		/// </summary>
		protected ArrayList ButtonArrayList
		{ 
			get 
			{ 
				// Lazily created rather than in the constructor so that derived classes are not
				// affected by virtual calls made during construction.
				//
				if ( null == this.buttonArrayList )
					this.buttonArrayList = new ArrayList( 3 );

				return this.buttonArrayList; 
			} 
		}

		/// <summary>
		///  Helper function to fire the calculation fail event.
		/// </summary>
		/// <param name="errorMessage"></param>
		/// <param name="values"></param>
		/// <param name="operation"></param>
		protected void FireCalculationFailEvent(string errorMessage, string[] values, string operation)
		{
			// The flag is set before the event so handlers see the error state; cancelling the
			// event clears it again and leaves errorText as it was.
			errorHasOccured = true;

			OnDefaultCalculationFailEventArgs calcFailArgs = new OnDefaultCalculationFailEventArgs(errorMessage, values, operation);
			OnDefaultCalculationFail(this, calcFailArgs);

			if (!calcFailArgs.Cancel)
			{
				this.errorText = calcFailArgs.ErrMsg;
			}
			else
			{
				errorHasOccured = false;
			}
		}

		/// <summary>
		/// Occurs when a button is clicked, which logically can only surround the MS or MR action.
		/// Example Code:
		/// 
		/// ' code for MR button - this happens automatically, but for illustration purposes the action is shown
		/// 
		/// Dim beforeButtonClick as new OnBeforeActionButtonPressedEventArgs(Me.currentValue, "MS")
		/// OnEventBeforeCalculateImmediate(me, beforeButtonClick)
		/// Me.memoryValue = beforeButtonClick.currentValue
		/// 
		/// Parameters:
		/// currentValue passed in as currentValueOfNumberType
		/// operation = "MR" or "MS" passed in to indicate which button has been clicked.
		/// 
		/// Uses:
		/// Typically you will need to update the memoryValue for the UltraCalculator when an "MR" or 
		/// "MS" button is clicked. As a result of the update by the user, an updated currentvalue will
		/// be returned in the arguments so the UltraCalculator can update the currentValue.
		/// Can only cancel for "" or null operators
		/// </summary>
		/// <param name="button"></param>
		private void PerformActionButton(CalculatorButton button)
		{
			// The handler may change the current value; for M+ and MS that changed value is what
			// goes to memory.
			OnCalculateImmediateEventArgs args = new OnCalculateImmediateEventArgs(CurrentValue.Key, button.Key);
			OnBeforeActionButtonPressed(this, args);
			if (!args.Cancel)
			{
				// Only update the current value if an error has not occured
				if (!this.errorHasOccured)
				{
					this.CurrentValue.Key = args.CurrentValue;
					if (button.Key == "M+")
					{
						this.MemoryAdd();
					}
					else if (button.Key == "MS")
					{ 
						this.MemoryStore();
					}
				}

				// Now perform the action even if an error has occured. These actions will clear
				// the error state in some cases
				//
				if (button.Key == "MR")
				{
					this.MemoryRecall();
				}
				else if (button.Key == "MC")
				{
					this.MemoryClear();
				}
				else if (button.Key == "Backspace")
				{
					this.BackSpace();
				}
				else if (button.Key == "C")
				{
					this.ClearAll();
				}
				else if (button.Key == "CE")
				{
					this.ClearEntry();
				}

				OnAfterActionButtonPressed(this, new System.EventArgs());
			}
			else
			{
				// Update the calculator with the value supplied on cancel
				if (args.CurrentValue != CurrentValue.Key)
				{
					CurrentValue.Key = args.CurrentValue;
					OnAfterActionButtonPressed(this, new System.EventArgs());
				}
			}
		}

		/// <summary>
		/// Called when a button is pressed that is marked as a OperatorPerformPendingCalculations button type. It will
		/// perform the current operation.
		/// </summary>
		private void PerformPendingCalculations()
		{
            // All three parts are needed; e.g. "5 +" with nothing typed after it does nothing
            // here.
            if( ListHasOperator && HasCurrentValue && HasPreviousValue )
			{
				bool IsDecimalNumber = true;
		
				// This first parse decides decimal or double arithmetic; values decimal cannot
				// parse fall back to double, which can hold larger magnitudes and infinity.
				try
				{
					Decimal.Parse(CurrentValue.Key, this.FormatProvider);
					Decimal.Parse(PreviousValue.Key, this.FormatProvider);
				}
				catch
				{
					IsDecimalNumber = false;
				}

				bool EventCancelled = false;

				// Need to check for empty strings, because parsing throws an exception.
				// Since it is a pending calculation and we are evaluating the currentvalue
				// key, we can default to zero
				//
				if (PreviousValue.Key == "")
					PreviousValue.Key = "0";

				if (CurrentValue.Key == "")
					CurrentValue.Key = "0";

				OnCalculatePendingEventArgs preCalcArgs;
				preCalcArgs = new OnCalculatePendingEventArgs(CurrentValue.Key, PreviousValue.Key, CurrentOperator.Key);
				OnBeforeCalculatePending(this, preCalcArgs);
				EventCancelled = preCalcArgs.Cancel;

				if (!EventCancelled)
				{	
					// do the calculation
					try
					{
						// If a handler replaced a value with non-numeric text, no calculation runs
						// and the list is left unchanged.
						if (IsStringNumeric(preCalcArgs.CurrentValue) && IsStringNumeric(preCalcArgs.PreviousValue))
						{
							try
							{
								object calculationResult = null;
								object preValue = null;
								object newValue = null;

								// Use the value replaced by the user
								//
								if (IsDecimalNumber)
								{
									// The handler's values are used, but the decimal-or-double
									// choice was made from the values before the event.
									newValue = Decimal.Parse(preCalcArgs.CurrentValue, this.FormatProvider);
									preValue = Decimal.Parse(preCalcArgs.PreviousValue, this.FormatProvider);
								}
								else
								{
									newValue = Double.Parse(preCalcArgs.CurrentValue, this.FormatProvider);
									preValue = Double.Parse(preCalcArgs.PreviousValue, this.FormatProvider);
								}
							
								switch (CurrentOperator.Key)
								{
									case "/" : 
										if (IsDecimalNumber)
										{
											// Decimal division by zero throws and is reported
											// through the catch below with the exception message;
											// double division gives infinity instead.
											calculationResult = ((Decimal)preValue / (Decimal)newValue);   // divide
										}
										else
										{
											calculationResult = ((Double)preValue / (Double)newValue);   // divide
										}
										break;
									case "*" : 
										if (IsDecimalNumber)
										{
											calculationResult = ((Decimal)preValue * (Decimal)newValue);   // times
										}
										else
										{
											calculationResult = ((Double)preValue * (Double)newValue);   // times
										}
										break;
									case "-" : 
										if (IsDecimalNumber)
										{
											calculationResult = ((Decimal)preValue - (Decimal)newValue);   // subtract
										}
										else
										{
											calculationResult = ((Double)preValue - (Double)newValue);   // subtract
										}
										break;
									case "+" : 
										if (IsDecimalNumber)
										{
											calculationResult = ((Decimal)preValue + (Decimal)newValue);   // add
										}
										else
										{
											calculationResult = ((Double)preValue + (Double)newValue);   // add
										}
										break;
									default :
										calculationResult = newValue;
										break;
											
								}
								// The list collapses to the single result, so the result becomes
								// the previous value of the next operation.
								this.ButtonArrayList.Clear();

								CalculatorButton calcButtonValue = new CalculatorButton(Convert.ToString(calculationResult, this.FormatProvider), CalculatorButtonType.Numeric);
								this.ButtonArrayList.Insert(0, calcButtonValue);

								// Let the calculator know a digit was inserted so it can update the
								// display region.
								calculationPerformed = true;

								OnAfterCalculatePending(this, new System.EventArgs());
							}
							catch (Exception e)
							{
								string[] values = 
									{
										CurrentValue != null ? CurrentValue.Key : string.Empty,
										PreviousValue != null ? PreviousValue.Key : string.Empty
									};
								
								string operation = CurrentOperator != null ? CurrentOperator.Key : string.Empty;

								// The message of the caught exception gives information about the cause,
								// so that choices can be made about what operations may be performed when
								// the DefaultCalculationFail event is raised.
								FireCalculationFailEvent(e.Message, values, operation);
								return;
							}
						}
					}
					catch
					{
						string[] values = 
							{
								CurrentValue != null ? CurrentValue.Key : string.Empty,
								PreviousValue != null ? PreviousValue.Key : string.Empty
							};
	
						string operation = CurrentOperator != null ? CurrentOperator.Key : string.Empty;

                        string message = "LDR_UltraCalculator_Exception_UnableToConvertToDecimal";

						FireCalculationFailEvent(Infragistics.Shared.SR.GetString(message), values, operation);
					}
				}
				// Set the value supplied on cancel back to the calculator.
				else
				{
					// On cancel the list is replaced only when the handler changed the current
					// value; otherwise the pending state stays as it was.
					if (preCalcArgs.CurrentValue != CurrentValue.Key)
					{
						this.ButtonArrayList.Clear();
						CalculatorButton calcButtonValue = new CalculatorButton(preCalcArgs.CurrentValue, CalculatorButtonType.Numeric);
						this.ButtonArrayList.Insert(0, calcButtonValue);
																  
						// Let the calculator know a digit was inserted so it can update the
						// display region.
						calculationPerformed = true;

						OnAfterCalculatePending(this, new System.EventArgs());
					}
				}
			}

		}

        /// <summary>
        /// Helper member to clear the pending values
        /// </summary>
        private void ResetLastPendingOperators()
        {
            // Keys are cleared in place rather than replacing the objects, which
            // HasLastPendingOperators then treats as "no repeat available".
            this.lastPendingValue.Key = "";
            this.lastUsedPendingCalculationOperator.Key = "";
        }
		 
		/// <summary>
		/// Helper member to determine whether the calculator can pass values that were entered into the fields
		/// </summary>
		private bool HasLastPendingOperators
		{
			get
			{
				if(this.lastPendingValue.Key != "" && this.lastUsedPendingCalculationOperator.Key != "")
				{
					return true;
				}
				return false;
			}
		}

		/// <summary>
		///  Performs a calculation immediately. No pending calculation work is performed.
		/// </summary>
		/// <param name="operation"></param>
		private void PerformImmediateCalculation(string operation)
		{
			
			bool IsDecimalNumber = true;

			// check for errors that would indicate the method should return since the currentvalue would not be
			// valid - will throw an exception if there is a non-number.  
			decimal dblValue;
			try
			{
				// Parsing here only decides the number type; 1/x on a zero decimal throws
				// DivideByZeroException, which switches to double so the result can be infinity.
				dblValue = Decimal.Parse(this.CurrentValue.Key, this.FormatProvider);
				if (operation == "1/x")
				{
					dblValue = 1 / dblValue;
				}
			}
			catch (Exception e)
			{
				IsDecimalNumber = false;
				if (e is System.DivideByZeroException)
				{
					// revert to double since Double can store +/- infinity
					//
					double dblValueTemp = Double.Parse(this.CurrentValue.Key, this.FormatProvider);
					if (dblValueTemp != 0)
					{
						IsDecimalNumber = false;
					}
				}
			}

			bool dblValueIsZero = false;

			// Nothing happens unless a number is at the front of the list, e.g. right after an
			// operator.
			if (this.HasCurrentValue)
			{
				bool cancelEventCalled = false;

				OnCalculateImmediateEventArgs preCalcArgs;
				preCalcArgs = new OnCalculateImmediateEventArgs(CurrentValue.Key, operation);
				this.OnBeforeCalculateImmediate(this, preCalcArgs);
				cancelEventCalled = preCalcArgs.Cancel;

				if (!cancelEventCalled)
				{
					try
					{
						if (IsStringNumeric(preCalcArgs.CurrentValue))
						{
							// Use the current value that was possibly modified by the user
							object tempDblValue = null;
							if (IsDecimalNumber)
							{
								tempDblValue = Decimal.Parse(preCalcArgs.CurrentValue, this.FormatProvider);
							}
							else
							{
								tempDblValue = Double.Parse(preCalcArgs.CurrentValue, this.FormatProvider);
							}

							switch (operation)
							{
								case "sqrt" :	
									try
									{
										// Square root always goes through double and is converted
										// back to decimal when possible; a very large or NaN
										// result makes that conversion throw and reports a
										// failure.
										double sqrtValue = Double.Parse(preCalcArgs.CurrentValue, this.FormatProvider);
										sqrtValue = Math.Sqrt(sqrtValue);
										
										if ( IsDecimalNumber )
											tempDblValue = (Decimal)sqrtValue;
										else
											tempDblValue = sqrtValue;
									}
									catch ( Exception e)
									{
										
										string[] values = 
											{
												CurrentValue != null ? CurrentValue.Key : string.Empty,
												PreviousValue != null ? PreviousValue.Key : string.Empty
											};
	
										string operationTemp = CurrentOperator != null ? CurrentOperator.Key : string.Empty;

										FireCalculationFailEvent(e.Message, values, operationTemp);
									}	
									break;
				
								case "%" :	
									if (IsDecimalNumber)
									{
										// Percent divides by 100: 50 becomes 0.50 in decimal mode.
										tempDblValue  = (Decimal)tempDblValue * .01M;
									}
									else
									{
										tempDblValue  = (Double)tempDblValue * .01;
									}
									break;
								case "1/x" :  
									try
									{
										if (IsDecimalNumber)
										{
											tempDblValue  = 1 / (Decimal)tempDblValue;
										}
										else
										{
											tempDblValue  = 1 / (Double)tempDblValue;
										}
									}
									catch
									{
										IsDecimalNumber = false;
										tempDblValue  = Double.Parse(preCalcArgs.CurrentValue, this.FormatProvider);
										tempDblValue  = 1 / (Double)tempDblValue;	
									}

									break;
								case "+/-" :
									// dummySignValue tracks the sign the user asked for, so a
									// zero, which cannot carry a sign in the number, can still
									// show a minus sign through FormatDisplayString.
									this.dummySignValue *= -1;
									
									if (IsDecimalNumber)
									{
										dblValueIsZero = ((Decimal)tempDblValue == 0);
									}
									else
									{
										dblValueIsZero = ((Double)tempDblValue == 0);
									}

									if (dblValueIsZero)
									{
										dblValueIsZero = true;
									}
									if (IsDecimalNumber)
									{
										tempDblValue = (Decimal)tempDblValue * -1;
									}
									else
									{
										tempDblValue = (Double)tempDblValue * -1;
									}
									break;
							}
							// A zero keeps its text key; the minus sign is stripped only when the
							// toggle is back to positive.
							if (!dblValueIsZero)
							{
								// Cast tempDblValue according to IsDecimalNumber so that big numbers
								// are converted correctly.
								//
								if ( IsDecimalNumber )
									this.CurrentValue.Key = ((Decimal)tempDblValue).ToString( this.FormatProvider );
								else
									this.CurrentValue.Key = ((Double)tempDblValue).ToString( this.FormatProvider );
							}
							else if (this.dummySignValue > 0)
							{
								this.CurrentValue.Key = this.CurrentValue.Key.Replace("-",string.Empty);
							}

							// Let the calculator know a digit was inserted so it can update the
							// display region.
							calculationPerformed = true;

							OnAfterCalculateImmediate(this, new System.EventArgs());
						}
					}
					catch (Exception e)
					{
						string[] values = 
							{
								CurrentValue != null ? CurrentValue.Key : string.Empty,
								PreviousValue != null ? PreviousValue.Key : string.Empty
							};

						string operationTemp = CurrentOperator != null ? CurrentOperator.Key : string.Empty;

						FireCalculationFailEvent(e.Message, values, operationTemp);
					}
				}
				// Readd the current value to the calculator on cancel.
				else if (preCalcArgs.CurrentValue != CurrentValue.Key)
				{
					CurrentValue.Key = preCalcArgs.CurrentValue;
					calculationPerformed = true;

					OnAfterCalculateImmediate(this, new System.EventArgs());
				}
			}
		}

		/// <summary>
		/// Occurs before calculations are performed that require the values of the calculator be evaluated.
		/// </summary>
		/// <param name="sender">The calculator class.</param>
		/// <param name="e">Event <see cref="OnCalculatePendingEventArgs"/>.</param>
		protected virtual void OnBeforeCalculatePending(object sender, OnCalculatePendingEventArgs e)
		{
			if(BeforeCalculatePending != null)
				this.BeforeCalculatePending(this, e);
		}

		/// <summary>
		/// Occurs after calculations are performed that require the values of the calculator be evaluated.
		/// </summary>
		/// <param name="sender">The calculator class.</param>
		/// <param name="e">Event <see cref="EventArgs"/>.</param>
		protected virtual void OnAfterCalculatePending(object sender, System.EventArgs e)
		{
			if(AfterCalculatePending != null)
				this.AfterCalculatePending(sender, e);
		}
		
		/// <summary>
		/// Occurs before calculations are performed that require the values of the calculator be evaluated.
		/// </summary>
		/// <param name="sender">The calculator class.</param>
		/// <param name="e">Event <see cref="OnCalculateImmediateEventArgs"/>.</param>
		protected virtual void OnBeforeCalculateImmediate(object sender, OnCalculateImmediateEventArgs e)
		{
			if(BeforeCalculateImmediate != null)
				this.BeforeCalculateImmediate(this, e);
		}

		/// <summary>
		/// Occurs after calculations are performed that require the values of the calculator be evaluated.
		/// </summary>
		/// <param name="sender">The calculator class.</param>
		/// <param name="e">Event <see cref="EventArgs"/>.</param>
		protected virtual void OnAfterCalculateImmediate(object sender, System.EventArgs e)
		{
			if(AfterCalculateImmediate != null)
				this.AfterCalculateImmediate(sender, e);
		}
		
		/// <summary>
		/// Occurs when a calculation has finished, allowing client code to check if the Calculator has
		/// completed calculations, for example a UltraClientNumericEditor object can check if this
		/// event is called and update itself.
		/// </summary>
		/// <param name="sender">The calculator class.</param>
		/// <param name="e">Event <see cref="EventArgs"/>.</param>
		protected virtual void OnAfterCalculationComplete(object sender, System.EventArgs e)
		{
			if(AfterCalculationComplete != null)
				this.AfterCalculationComplete(sender, e);
		}		

		/// <summary>
		/// Occurs when a CalculatorButton is clicked, before the UltraCalculator processes the event.
		/// </summary>
		/// <param name="sender">The calculator class.</param>
		/// <param name="e">Event <see cref="OnBeforeButtonClickedEventArgs"/>.</param>
		protected virtual void OnBeforeButtonClicked(object sender, OnBeforeButtonClickedEventArgs e)
		{
			if(BeforeButtonClicked != null)
				this.BeforeButtonClicked(sender, e);
		}		

		/// <summary>
		/// Occurs when a button is clicked before the UltraCalculator processes the event.
		/// </summary>
		/// <param name="sender">The calculator class.</param>
		/// <param name="e">Event <see cref="OnCalculateImmediateEventArgs"/>.</param>
		protected virtual void OnBeforeActionButtonPressed(object sender, OnCalculateImmediateEventArgs e)
		{
			if(BeforeActionButtonPressed != null)
				this.BeforeActionButtonPressed(sender, e);
		}

		/// <summary>
		/// Occurs when a button has been clicked so we can react accordingly. Can only cancel for "" or null operators.
		/// </summary>
		/// <param name="sender">The calculator class.</param>
		/// <param name="e">Event <see cref="EventArgs"/>.</param>
		protected virtual void OnAfterActionButtonPressed(object sender, System.EventArgs e)
		{
			if(AfterActionButtonPressed != null)
				this.AfterActionButtonPressed(sender, e);
		}
		
		/// <summary>
		/// Occurs when a calculation fails.
		/// </summary>
		/// <param name="sender">The calculator class.</param>
		/// <param name="e">Event <see cref="OnDefaultCalculationFailEventArgs"/>.</param>
		protected virtual void OnDefaultCalculationFail(object sender, OnDefaultCalculationFailEventArgs e)
		{
			if(DefaultCalculationFail != null)
				this.DefaultCalculationFail(sender, e);
		}

		/// <summary>
		/// Occurs when a calculator button has been clicked
		/// </summary>
		/// <param name="args"></param>
		protected virtual void OnAfterButtonClicked( CalculatorButtonEventArgs args )
		{
			if ( null != this.AfterButtonClicked )
				this.AfterButtonClicked( this, args );
		}

		/// <summary>
		/// Returns whether the current value has reached the maximum length.
		/// </summary>
		internal bool IsCurrentValueAtMax
		{
			get
			{	
				// The limit counts key characters, including any sign and decimal point.
				if (CurrentValue.Key.Length >= 32)
				{
					return true;
				}
				return false;
			}
		}

		/// <summary>
		/// Posts that a parse exception has occurred and fires off the necessary methods
		/// </summary>
		/// <param name="invalidText"></param>
		/// <param name="errorMessage"></param>
		/// <returns></returns>
		internal bool HandleParseError(string invalidText, out string errorMessage)
		{
			string operation = CurrentOperator != null ? CurrentOperator.Key : string.Empty;
			string[] values = 
				{
					CurrentValue != null ? CurrentValue.Key : string.Empty,
					PreviousValue != null ? PreviousValue.Key : string.Empty
				};
					
			FireCalculationFailEvent(Infragistics.Shared.SR.GetString("LDR_UltraCalculator_Exception_UnableToParse",invalidText), values, operation);
			
			errorMessage = this.errorText;

			return this.errorHasOccured;
		}

		// Helper function to determine whether to clear existing text in the calculator
		internal bool ShouldClearExistingText
		{
			get
			{
				// Existing text doesn't get cleared when the user doesn't make any modifications.
				//
				if ( null == this.lastButtonPushed )
					return false;
				
				// After these keys the display holds a finished value, so the next digit replaces
				// it.
				if ( 
				     this.lastButtonPushed.Key == "=" ||
					 this.lastButtonPushed.Key == "MS" ||
					 this.lastButtonPushed.Key == "MC" ||
					 this.lastButtonPushed.Key == "MR" ||
					 this.lastButtonPushed.Key == "M+")
				{
					return true;
				}
				else
				{
					return false;
				}
			}
		}
	}
}
