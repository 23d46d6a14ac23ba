#region Using directives

using System;
using System.Text;
using System.ComponentModel.Design;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Design;
using System.Collections;
using System.ComponentModel;
using Infragistics.Win;
using Infragistics.Shared;

#endregion Using directives

namespace Infragistics.Win.UltraWinEditors
{
	namespace UltraWinCalc
	{
		/// <summary>
		/// An UltraCalculator provides the functionality of a basic and advanced calculator.
		/// </summary>
		[ToolboxBitmap(typeof(UltraCalculator))]
		[UltraLicense("UltraCalculator")]
		[LicenseProvider(typeof(UltraLicenseProvider))]
		[DesignerAttribute(typeof(UltraControlDesigner), typeof(IDesigner))]
		[DefaultProperty("Buttons")]
		[DefaultEvent("AfterCalculationComplete")]
		public class UltraCalculator : UltraControlBase, IUltraLicensedComponent
		{
			/// <summary>
			/// An UltraCalculator constructor
			/// </summary>
			public UltraCalculator()
			{
				// A missing license file is ignored and license stays null. Other licensing
				// exceptions propagate out of the constructor.
				try 
				{
					this.license = LicenseManager.Validate(typeof(UltraCalculator), this) as UltraLicense;
				}
				catch(System.IO.FileNotFoundException)
				{
				}

				// This call is required by the Windows.Forms Designer.
				InitializeComponent();

			}

			/// <summary>
			/// Used by the drop-down host. This path skips license validation, and the control
			/// cannot take focus itself, because the drop-down owns the focus.
			/// </summary>
			internal UltraCalculator(UltraCalculatorDropDown ultraCalculatorDropDown)
			{
				this.ultraCalculatorDropDown = ultraCalculatorDropDown;
				this.SetStyle(ControlStyles.Selectable, false);
				InitializeComponent();
			}

			/// <summary>
			/// This method has been overridden in this type to release resources 
			/// when the window is destroyed.
			/// </summary>
			/// <param name="disposing">True if being called from a Dispose operation; false if being called from the finalizer.</param>
			protected override void Dispose( bool disposing )
			{
				if( disposing )
				{
					if(components != null)
					{
						components.Dispose();
					}

					if (null != this.defaultCalculatorEngine)
					{						
						this.defaultCalculatorEngine.BeforeCalculateImmediate -= new Infragistics.Win.UltraWinEditors.UltraWinCalc.BeforeCalculateImmediateEventHandler(CalculatorEngine_BeforeCalculateImmediate);
						this.defaultCalculatorEngine.BeforeCalculatePending -= new Infragistics.Win.UltraWinEditors.UltraWinCalc.BeforeCalculatePendingEventHandler(CalculatorEngine_BeforeCalculatePending);
						this.defaultCalculatorEngine.DefaultCalculationFail -= new Infragistics.Win.UltraWinEditors.UltraWinCalc.BeforeDefaultCalculationFailEventHandler(CalculatorEngine_DefaultCalculationFail);

						this.defaultCalculatorEngine.AfterCalculateImmediate -= new EventHandler(CalculatorEngine_AfterCalculateImmediate);
						this.defaultCalculatorEngine.BeforeActionButtonPressed -= new Infragistics.Win.UltraWinEditors.UltraWinCalc.BeforeCalculateImmediateEventHandler(CalculatorEngine_BeforeActionButtonPressed);
						this.defaultCalculatorEngine.AfterCalculatePending -= new EventHandler(CalculatorEngine_AfterCalculatePending);
						this.defaultCalculatorEngine.AfterActionButtonPressed -= new EventHandler(CalculatorEngine_AfterActionButtonPressed);
						this.defaultCalculatorEngine.AfterCalculationComplete -= new EventHandler(CalculatorEngine_AfterCalculationComplete);
						this.defaultCalculatorEngine.BeforeButtonClicked -= new Infragistics.Win.UltraWinEditors.UltraWinCalc.BeforeButtonClickedEventHandler(CalculatorEngine_BeforeButtonClicked);
						this.defaultCalculatorEngine.AfterButtonClicked -= new Infragistics.Win.UltraWinEditors.UltraWinCalc.CalculatorButtonEventHandler(CalculatorEngine_AfterButtonClicked);
						// Clearing the field means a later access through DefaultCalculatorEngine
						// would build and subscribe a fresh engine.
						this.defaultCalculatorEngine = null;
					}
				}
				base.Dispose( disposing );
			}

			#region Component Designer generated code
			/// <summary>
			/// Required method for Designer support - do not modify 
			/// the contents of this method with the code editor.
			/// </summary>
			private void InitializeComponent()
			{
			}
			#endregion
					
			private void CalculatorEngine_AfterCalculationComplete(object sender, EventArgs e)
			{				
				this.OnAfterCalculationComplete(this, e);
			}

			private void CalculatorEngine_BeforeButtonClicked(object sender, OnBeforeButtonClickedEventArgs e)
			{							      
				this.OnBeforeButtonClicked(this, e);
			}

			private void CalculatorEngine_AfterActionButtonPressed(object sender, EventArgs e)
			{			
				this.OnAfterActionButtonPressed(this, e);
			}

			private void CalculatorEngine_AfterCalculateImmediate(object sender, EventArgs e)
			{			
				this.OnAfterCalculateImmediate(this, e);
			}

			private void CalculatorEngine_AfterCalculatePending(object sender, EventArgs e)
			{							
				this.OnAfterCalculatePending(this, e);
			}

			/// <summary>
			/// The engine may replace the failed result, so the display is refreshed after
			/// subscribers have run.
			/// </summary>
			private void CalculatorEngine_DefaultCalculationFail(object sender, OnDefaultCalculationFailEventArgs e)
			{			
				this.OnDefaultCalculationFail(this, e);
				// Reads the display after the failure event so that a value set by a handler is
				// shown.
				this.Text = DefaultCalculatorEngine.DisplayString;
			}

			private void CalculatorEngine_BeforeActionButtonPressed(object sender, OnCalculateImmediateEventArgs e)
			{						
				this.OnBeforeActionButtonPressed(this, e);
			}

			private void CalculatorEngine_BeforeCalculateImmediate(object sender, OnCalculateImmediateEventArgs e)
			{						
				this.OnBeforeCalculateImmediate(this, e);				
			}

			private void CalculatorEngine_BeforeCalculatePending(object sender, OnCalculatePendingEventArgs e)
			{						
				this.OnBeforeCalculatePending(this, e);    
			}

			private void CalculatorEngine_AfterButtonClicked(object sender, CalculatorButtonEventArgs e)
			{			
				OnAfterButtonClicked(e);
			}

			/// <summary>
			/// Returns the default calculator engine that calculates operations.
			/// </summary>
			protected CalculatorEngine DefaultCalculatorEngine
			{
				// The engine is created lazily on first use and wired to this control's forwarding
				// handlers. Dispose removes exactly this set of handlers, so the two lists must be
				// kept matching.
				get
				{
					if (this.defaultCalculatorEngine == null)
					{
						this.defaultCalculatorEngine = new CalculatorEngine();

						this.defaultCalculatorEngine.BeforeCalculateImmediate += new Infragistics.Win.UltraWinEditors.UltraWinCalc.BeforeCalculateImmediateEventHandler(CalculatorEngine_BeforeCalculateImmediate);
						this.defaultCalculatorEngine.BeforeCalculatePending += new Infragistics.Win.UltraWinEditors.UltraWinCalc.BeforeCalculatePendingEventHandler(CalculatorEngine_BeforeCalculatePending);
						this.defaultCalculatorEngine.DefaultCalculationFail += new Infragistics.Win.UltraWinEditors.UltraWinCalc.BeforeDefaultCalculationFailEventHandler(CalculatorEngine_DefaultCalculationFail);

						this.defaultCalculatorEngine.AfterCalculateImmediate += new EventHandler(CalculatorEngine_AfterCalculateImmediate);
						this.defaultCalculatorEngine.BeforeActionButtonPressed += new Infragistics.Win.UltraWinEditors.UltraWinCalc.BeforeCalculateImmediateEventHandler(CalculatorEngine_BeforeActionButtonPressed);
						this.defaultCalculatorEngine.AfterCalculatePending += new EventHandler(CalculatorEngine_AfterCalculatePending);
						this.defaultCalculatorEngine.AfterActionButtonPressed += new EventHandler(CalculatorEngine_AfterActionButtonPressed);
						this.defaultCalculatorEngine.AfterCalculationComplete += new EventHandler(CalculatorEngine_AfterCalculationComplete);
						this.defaultCalculatorEngine.BeforeButtonClicked += new Infragistics.Win.UltraWinEditors.UltraWinCalc.BeforeButtonClickedEventHandler(CalculatorEngine_BeforeButtonClicked);
						this.defaultCalculatorEngine.AfterButtonClicked += new Infragistics.Win.UltraWinEditors.UltraWinCalc.CalculatorButtonEventHandler(CalculatorEngine_AfterButtonClicked);
					}

					return this.defaultCalculatorEngine;
				}
			}
			
			/// <summary>
			/// Returns the ControlUIElementBase-derived class for the control.
			/// </summary>
			protected override ControlUIElementBase ControlUIElement
			{
				get	
				{
					if (this.mainElement == null)
					{
						this.mainElement = new UltraCalculatorUIElement(this);
					}
					return this.mainElement;
				}
			}

			private UltraCalculatorUIElement UltraCalculatorUIElement
			{
				get	
				{
					return this.ControlUIElement as UltraCalculatorUIElement;
				}
			}

			/// <summary>
			/// Returns the main UIElement for the control.
			/// </summary>
			[Browsable(false)]
			public Infragistics.Win.UIElement UIElement
			{
				get { return this.ControlUIElement; }
			}

			/// <summary>
			/// Called when the ultracalculator loses focus.
			/// </summary>
			/// <param name="e">Event data.</param>
			protected override void OnLostFocus(EventArgs e) 
			{
				base.OnLostFocus(e);

				// The focus cue is redrawn only when ShowFocus is on. Otherwise focus changes
				// cause no repaint.
				if (this.ShowFocus)
				{
					if (this.UIElement != null)
						this.UIElement.DirtyChildElements(true);
				}					
			}

			/// <summary>
			/// Called when the ultracalculator gets focus
			/// </summary>
			/// <param name="e">Event data.</param>
			protected override void OnGotFocus(EventArgs e) 
			{
				base.OnGotFocus(e);

				if (this.ShowFocus)
				{
					if (this.UIElement != null)
						this.UIElement.DirtyChildElements(true);
				}
			}

			/// <summary>
			/// Called when a subobject notifies us of a property change.
			/// </summary>
			/// <param name="propChangeInfo">Contains the notification information.</param>
			protected void OnSubObjectPropChanged(PropChangeInfo propChangeInfo)
			{
				// Notifications that arrive before the window handle exists are dropped. After
				// that, every appearance holder and the buttons collection triggers a repaint and
				// a property-change notice.
				if (this.Created)
				{
					if (this.HasAppearance && propChangeInfo.Source == this.appearanceHolder.RootAppearance)
					{
						this.UltraCalculatorUIElement.DirtyChildElements(true);
						this.NotifyPropChange(PropertyID.Appearance, propChangeInfo);
					}
					else if (this.HasButtonAppearance && propChangeInfo.Source == this.buttonAppearanceHolder.RootAppearance)
					{
						this.UltraCalculatorUIElement.DirtyChildElements(true);
						this.NotifyPropChange(PropertyID.Appearance, propChangeInfo);
					}
					else if (this.HasButtonHotTrackingAppearance && propChangeInfo.Source == this.buttonHotTrackingAppearanceHolder.RootAppearance)
					{
						this.UltraCalculatorUIElement.DirtyChildElements(true);
						this.NotifyPropChange(PropertyID.Appearance, propChangeInfo);
					}
					else if (this.HasEditAppearance && propChangeInfo.Source == this.editAppearanceHolder.RootAppearance)
					{
						this.UltraCalculatorUIElement.DirtyChildElements(true);
						this.NotifyPropChange(PropertyID.Appearance, propChangeInfo);
					}
					else if (this.HasEditAppearance && propChangeInfo.Source == this.editAppearanceHolder.RootAppearance)
					{
						this.UltraCalculatorUIElement.DirtyChildElements(true);
						this.NotifyPropChange(PropertyID.Appearance, propChangeInfo);
					}
					else if (this.buttons == propChangeInfo.Source)
					{	
						this.UltraCalculatorUIElement.DirtyChildElements(true);
						this.NotifyPropChange(PropertyID.Buttons, propChangeInfo);
					}
				}
			}

			/// <summary>
			/// A delegate that should be invoked when notifications are to be sent concerning the
			/// properties of subobjects.
			/// </summary>
			protected Infragistics.Shared.SubObjectPropChangeEventHandler SubObjectPropChangeHandler
			{
				get
				{
					if (this.subObjectPropChangeHandler == null)
						this.subObjectPropChangeHandler = new Infragistics.Shared.SubObjectPropChangeEventHandler(this.OnSubObjectPropChanged);

					return this.subObjectPropChangeHandler;
				}
			}			

			/// <summary>
			/// Returns true if DisplayText is a legal number.
			/// </summary>
			public bool IsDisplayTextNumeric()
			{
				// Was unable to find a way to do this without catching the
				// exception so it can handle localized values.
				//
				try
				{
					// Convert.ToDecimal(string) parses with the current culture, so localized
					// separators are accepted. A null string converts to 0 and counts as numeric.
					Convert.ToDecimal(this.Text);
					return true;
				}
				catch
				{
					return false;
				}
			}
			
			internal UltraCalculatorDropDown UltraCalculatorDropDown
			{
				get{ return this.ultraCalculatorDropDown; }
			}

			internal bool IsDesignMode
			{
				get{ return this.DesignMode; }
			}

			/// <summary>
			/// Initializes the default collection.
			/// </summary>
			private void InitializeBasicButtonCollection()
			{				
				// ** Memory

				// MC
				//
				this.Buttons.Add(CalculatorButton.GetBasicInitInfoFromIndex(0).Text, 
					SR.GetString("CalcMemClear"),
					true,
					CalculatorButton.GetBasicInitInfoFromIndex(0).Type,
					CalculatorButton.GetBasicInitInfoFromIndex(0).KeyCode,
					CalculatorButton.GetBasicInitInfoFromIndex(0).SecondaryKeyCode);      

			    // MR
				//
				this.Buttons.Add(CalculatorButton.GetBasicInitInfoFromIndex(1).Text,
					SR.GetString("CalcMemRestore"),
					true,
					CalculatorButton.GetBasicInitInfoFromIndex(1).Type,
					CalculatorButton.GetBasicInitInfoFromIndex(1).KeyCode,
					CalculatorButton.GetBasicInitInfoFromIndex(1).SecondaryKeyCode);
			   
				// MS
				//
				this.Buttons.Add(CalculatorButton.GetBasicInitInfoFromIndex(2).Text, 
					SR.GetString("CalcMemStore"),
					true,
					CalculatorButton.GetBasicInitInfoFromIndex(2).Type,
					CalculatorButton.GetBasicInitInfoFromIndex(2).KeyCode,
					CalculatorButton.GetBasicInitInfoFromIndex(2).SecondaryKeyCode);
			    
				// M+
				//
				this.Buttons.Add(CalculatorButton.GetBasicInitInfoFromIndex(3).Text,
					SR.GetString("CalcMemAdd"),
					true,
					CalculatorButton.GetBasicInitInfoFromIndex(3).Type,
					CalculatorButton.GetBasicInitInfoFromIndex(3).KeyCode,
					CalculatorButton.GetBasicInitInfoFromIndex(3).SecondaryKeyCode);
			  

				// ** Standard

				// 0,1,2,3,4,5,6,7,8,9 (only in the standard button initial info array)
				// 
				for (int loop = 4; loop <= 14; loop++)
				{
					// These entries come in with their table texts unchanged. Only the buttons
					// added with an SR string get a localized second argument.
					this.Buttons.Add(CalculatorButton.GetBasicInitInfoFromIndex(loop), true);
				}

				// .
				//
				this.Buttons.Add(CalculatorButton.GetBasicInitInfoFromIndex(15).Text, this.DefaultCalculatorEngine.DecimalSymbol, true,
					CalculatorButton.GetBasicInitInfoFromIndex(15).Type,
					CalculatorButton.GetBasicInitInfoFromIndex(15).KeyCode,
					CalculatorButton.GetBasicInitInfoFromIndex(15).SecondaryKeyCode);

				// +/-
				//
				// +
				//
				// -
				//
				// *
				//
				this.Buttons.Add(CalculatorButton.GetBasicInitInfoFromIndex(16), true); 
				this.Buttons.Add(CalculatorButton.GetBasicInitInfoFromIndex(17), true);
				this.Buttons.Add(CalculatorButton.GetBasicInitInfoFromIndex(18), true);
				this.Buttons.Add(CalculatorButton.GetBasicInitInfoFromIndex(19), true);
				
				// Sqrt
				//
				this.Buttons.Add(CalculatorButton.GetBasicInitInfoFromIndex(20).Text,
					SR.GetString("CalcFuncSqrt"),
					true,
					CalculatorButton.GetBasicInitInfoFromIndex(20).Type,
					CalculatorButton.GetBasicInitInfoFromIndex(20).KeyCode,
					CalculatorButton.GetBasicInitInfoFromIndex(20).SecondaryKeyCode);

				// %
				//
				this.Buttons.Add(CalculatorButton.GetBasicInitInfoFromIndex(21).Text,
					SR.GetString("CalcFuncPercent"),
					true,
					CalculatorButton.GetBasicInitInfoFromIndex(21).Type,
					CalculatorButton.GetBasicInitInfoFromIndex(21).KeyCode,	
					CalculatorButton.GetBasicInitInfoFromIndex(21).SecondaryKeyCode);

				// 1/x
				//
				this.Buttons.Add(CalculatorButton.GetBasicInitInfoFromIndex(22).Text,
					SR.GetString("CalcFuncInverse"),
					true,
					CalculatorButton.GetBasicInitInfoFromIndex(22).Type,
					CalculatorButton.GetBasicInitInfoFromIndex(22).KeyCode,
					CalculatorButton.GetBasicInitInfoFromIndex(22).SecondaryKeyCode);

				// =
				//
				// ** Custom
				//
				for (int loop = BasicStandardButtonLast; loop <= BasicCustomButtonLast; loop++)
					this.Buttons.Add(CalculatorButton.GetBasicInitInfoFromIndex(loop), true);

				// <--
				//
				// CE
				//
				// C

				// ** Special
				//
				this.Buttons.Add(CalculatorButton.GetBasicInitInfoFromIndex(BasicBackspaceButton).Text,
					SR.GetString("CalcBackspace"),
					true,
					CalculatorButton.GetBasicInitInfoFromIndex(BasicBackspaceButton).Type,
					CalculatorButton.GetBasicInitInfoFromIndex(BasicBackspaceButton).KeyCode,
					CalculatorButton.GetBasicInitInfoFromIndex(BasicBackspaceButton).SecondaryKeyCode);
				this.Buttons.Add(CalculatorButton.GetBasicInitInfoFromIndex(BasicClearEntryButton).Text,
					SR.GetString("CalcClearEntry"),
					true,
					CalculatorButton.GetBasicInitInfoFromIndex(BasicClearEntryButton).Type,
					CalculatorButton.GetBasicInitInfoFromIndex(BasicClearEntryButton).KeyCode,
					CalculatorButton.GetBasicInitInfoFromIndex(BasicClearEntryButton).SecondaryKeyCode);
				this.Buttons.Add(CalculatorButton.GetBasicInitInfoFromIndex(BasicClearButton).Text, 
					SR.GetString("CalcClear"),
					true,
					CalculatorButton.GetBasicInitInfoFromIndex(BasicClearButton).Type,
					CalculatorButton.GetBasicInitInfoFromIndex(BasicClearButton).KeyCode,
					CalculatorButton.GetBasicInitInfoFromIndex(BasicClearButton).SecondaryKeyCode);				
			}

			/// <summary>
			/// Converts a parse string into button keys, one entry per character. Digits and the
			/// symbols in parsingSymbolTable become single-character keys, so "12+3" gives
			/// "1","2","+","3". Any other character, including a space, rejects the whole string
			/// and returns null.
			/// </summary>
			private string[] SplitParseString(string text)
			{
				ArrayList arrList = new ArrayList();

				for (int index = 0; index < text.Length; index++)
				{
					for (int examinationPosition = index; examinationPosition < text.Length; examinationPosition++)
					{
						// Search for a non empty character
						if (text[examinationPosition] != ' ')
							break;
					}
					    
					if (IsToken(text[index]))
					{
						// A ':' starts a two-character memory command. ":c", ":m", ":p" and ":r"
						// become "MC", "MS", "M+" and "MR", and any other letter becomes "C".
						if (text[index] == ':')
						{
							for (int examinationPosition = index; examinationPosition < text.Length; examinationPosition++)
							{
								// Search for a non empty character
								if (text[examinationPosition] != ' ')
								{
									// The scan starts at the ':' itself, which is not a space, so
									// index stays on the ':' and the increment below moves to the
									// command letter.
									index = examinationPosition;
									break;
								}
							}
							if (index != text.Length)
								index++;

							if (index == text.Length)
								return null; // error

							// A digit or another symbol after ':' yields an empty array rather
							// than null. ParseString then pushes nothing and does not call
							// HandleParseError.
							if (IsToken(text[index]) || Char.IsDigit(text[index]))
							{
								return new string[0];
							}

							switch (text[index])
							{
								case 'c':
									arrList.Add("MC");
									break;
								case 'm':
									arrList.Add("MS");
									break;
								case 'p':
									arrList.Add("M+");
									break;
								case 'r':
									arrList.Add("MR");
									break;
								default:
									arrList.Add("C");
									break;
							}
						}// Function command
						else
						{
							// Operator symbols are used directly as button keys, so buttons whose
							// Key is "*", "/", "-", "+" or "=" must exist for them to be pushed.
							arrList.Add(text[index].ToString());
						}
					}
					else if (Char.IsDigit(text[index]))
					{
						arrList.Add(text[index].ToString());
					}
					else
					{
						return null; // error
					}
				}
				
				string[] buttons = new string[arrList.Count];

				arrList.CopyTo(buttons);

				return buttons;
			
			}
			
			private bool IsToken(char token)
			{
				for (int loop = 0; loop <= parsingSymbolTable.GetUpperBound(0); loop++)
				{
					if (token == parsingSymbolTable[loop])
						return true;
				}

				return false;
			}
			
			/// <summary>
			/// Returns an empty string while the engine holds no memory value, so the indicator
			/// shows only when there is something stored.
			/// </summary>
			internal string GetMemoryText()
			{
				return (false == this.DefaultCalculatorEngine.HasMemoryValue) ? "" : this.memoryText;
			}
			
			private CalculatorButton GetButtonFromKey(string key)
			{
				for (int loop = 0; loop < this.Buttons.Count; loop++)
				{
					if (this.Buttons[loop].Key == key)
						return this.Buttons[loop];
				}

				return null;
			}			

			/// <summary>
			/// The memory text is read before and after the push. A redraw is forced only when the
			/// indicator appears or disappears. GetMemoryText returns "" while no value is stored,
			/// so storing the first value changes "" to the memory text.
			/// </summary>
			internal void OnCalcButtonClick(CalculatorButton button)
			{
				// Workaround for VS.NET bug whereby the control won't repaint unless
				// we explicitly dirty it.
				//
				// Check if the memory indicator changed, and dirty the control if so.
				//
				string original = this.GetMemoryText();

				// Calculate the result of the button pushed.
				//
				this.DefaultCalculatorEngine.PushButton(button);
				
				// The display is refreshed after every push, because the engine owns the value and
				// the control only mirrors DisplayString.
				this.Text = this.DefaultCalculatorEngine.DisplayString;

				if (original != this.GetMemoryText())
					this.ControlUIElement.DirtyChildElements(true);
			}

			/// <summary>
			/// Membership is decided by collection position, not by the button's type. See the
			/// index constants.
			/// </summary>
			internal bool IsMemoryButton(CalculatorButton button)
			{
				int index = this.Buttons.IndexOf(button);

				return index >= 0 && index <= BasicMemoryButtonLast;
			}

			internal bool IsCustomButton(CalculatorButton button)
			{
				int index = this.Buttons.IndexOf(button);

				return index >= BasicCustomButtonFirst && index <= BasicCustomButtonLast;
			}

			/// <summary>
			/// Test whether button should be displayed or not.
			/// </summary>
			/// <param name="button">CalculatorButton instance</param>
			/// <returns>if shown return true.</returns>
			/// <remarks>
			/// <para class="body">
			/// This method checks overall visibility of control, 
			/// visiblity of button itself, 
			/// button collection's includes it or not, 
			/// and other conditions (ShowMemoryButton or ShowCustomButton).
			/// </para>
			/// </remarks>
			internal bool IsButtonVisible(CalculatorButton button)
			{
				// Visibility needs all of these: a non-null button, the button's own Visible flag,
				// the show flags for its range, and the control's Visible.
				if (null == button)
					return false;

				if (false == button.Visible)
					return false;

				if (false == this.ShowCustomButtons && this.IsCustomButton(button))
					return false;

				if (false == this.ShowMemoryButtons && this.IsMemoryButton(button))
					return false;

				return this.Visible;
			}

			/// <summary>
			/// Indicates whether a specified key is a regular input key that the UltraCalculator will process normally. 
			/// </summary>
			/// <param name="keyData">One of the Keys values</param>
			/// <returns>true if the specified key is a regular input key; otherwise, false.</returns>
			protected override bool IsInputKey(Keys keyData)
			{
				// Any key bound to a button, primary or alternate, is reported as an input key.
				// This lets the control receive keys such as arrows or Enter in OnKeyDown when
				// they are mapped to buttons.
				for (int loop = 0; loop < this.Buttons.Count; loop++)
				{
					if (keyData == this.Buttons[loop].KeyCode ||
						keyData == this.Buttons[loop].KeyCodeAlternate)
						return true;
				}

				return false;
			}

			internal bool InternalIsInputKey(Keys keyData)
			{
				return this.IsInputKey(keyData);
			}

			/// <summary>
			/// Invokes the subscribers of the <see cref="AfterCalculationComplete"/> event.
			/// </summary>
			/// <param name="sender">The sender of the event.</param>
			/// <param name="e">Event data associated with the event.</param>
			protected virtual void OnAfterCalculationComplete(object sender, EventArgs e)
			{		
				// Nothing is raised before the handle is created, even when subscribers exist. The
				// null check for e is reached only when there is at least one subscriber. The same
				// pattern repeats in the raisers below.
				if (null != this.AfterCalculationComplete) 
				{ 
					if (!this.Created) 
						return; 

					if (null == e) 
					{ 
						throw new System.ArgumentNullException( SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10") );
					} 

					this.AfterCalculationComplete( this, e ); 
				} 

			}
			/// <summary>
			/// Invokes the subscribers of the <see cref="BeforeButtonClicked"/> event.
			/// </summary>
			/// <param name="sender">The sender of the event.</param>
			/// <param name="e">Event data associated with the event.</param>
			protected virtual void OnBeforeButtonClicked(object sender, OnBeforeButtonClickedEventArgs e)
			{
				if (null != this.BeforeButtonClicked) 
				{ 
					if (!this.Created) 
						return; 

					if (null == e) 
					{ 
						throw new System.ArgumentNullException( SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10") );
					} 

					this.BeforeButtonClicked( this, e ); 
				}
			}
				/// <summary>
				/// Invokes the subscribers of the <see cref="BeforeCalculatePending"/> event.
				/// </summary>
				/// <param name="sender">The sender of the event.</param>
				/// <param name="e">Event data associated with the event.</param>
			protected virtual void OnBeforeCalculatePending(object sender, OnCalculatePendingEventArgs e)
			{
				if ( null != this.BeforeCalculatePending )
				{
					if ( !this.Created )
						return;

					if ( null == e )
					{
						throw new System.ArgumentNullException( SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10") );
					}

					this.BeforeCalculatePending( this, e );
				}
			}
				/// <summary>
				/// Invokes the subscribers of the <see cref="AfterCalculatePending"/> event.
				/// </summary>
				/// <param name="sender">The sender of the event.</param>
				/// <param name="e">Event data associated with the event.</param>
			protected virtual void OnAfterCalculatePending(object sender, EventArgs e)
			{
				if ( null != this.AfterCalculatePending )
				{
					if ( !this.Created )
						return;

					if ( null == e )
					{
						throw new System.ArgumentNullException( SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10") );
					}

					// This raiser and several below pass the incoming sender through. The
					// forwarding handlers always supply this control as sender.
					this.AfterCalculatePending( sender, e );
				}
			}
				/// <summary>
				/// Invokes the subscribers of the <see cref="BeforeCalculateImmediate"/> event.
				/// </summary>
				/// <param name="sender">The sender of the event.</param>
				/// <param name="e">Event data associated with the event.</param>
			protected virtual void OnBeforeCalculateImmediate(object sender, OnCalculateImmediateEventArgs e)
			{
				if ( null != this.BeforeCalculateImmediate )
				{
					if ( !this.Created )
						return;

					if ( null == e )
					{
						throw new System.ArgumentNullException( SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10") );
					}

					this.BeforeCalculateImmediate( this, e );
				}
			}
				/// <summary>
				/// Invokes the subscribers of the <see cref="AfterCalculateImmediate"/> event.
				/// </summary>
				/// <param name="sender">The sender of the event.</param>
				/// <param name="e">Event data associated with the event.</param>
			protected virtual void OnAfterCalculateImmediate(object sender, EventArgs e)
			{
				if ( null != this.AfterCalculateImmediate )
				{
					if ( !this.Created )
						return;

					if ( null == e )
					{
						throw new System.ArgumentNullException( SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10") );
					}

					this.AfterCalculateImmediate( sender, e );
				}
			}
				/// <summary>
				/// Invokes the subscribers of the <see cref="BeforeActionButtonPressed"/> event.
				/// </summary>
				/// <param name="sender">The sender of the event.</param>
				/// <param name="e">Event data associated with the event.</param>
			protected virtual void OnBeforeActionButtonPressed(object sender, OnCalculateImmediateEventArgs e)
			{
				if ( null != this.BeforeActionButtonPressed )
				{
					if ( !this.Created )
						return;

					if ( null == e )
					{
						throw new System.ArgumentNullException( SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10") );
					}

					this.BeforeActionButtonPressed( sender, e );
				}
			}
				/// <summary>
				/// Invokes the subscribers of the <see cref="AfterActionButtonPressed"/> event.
				/// </summary>
				/// <param name="sender">The sender of the event.</param>
				/// <param name="e">Event data associated with the event.</param>
			protected virtual void OnAfterActionButtonPressed(object sender, EventArgs e)
			{
				if ( null != this.AfterActionButtonPressed )
				{
					if ( !this.Created )
						return;

					if ( null == e )
					{
						throw new System.ArgumentNullException( SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10") );
					}

					this.AfterActionButtonPressed( sender, e );
				}
			}
				/// <summary>
				/// Invokes the subscribers of the <see cref="DefaultCalculationFail"/> event.
				/// </summary>
				/// <param name="sender">The sender of the event.</param>
				/// <param name="e">Event data associated with the event.</param>
			protected virtual void OnDefaultCalculationFail(object sender, OnDefaultCalculationFailEventArgs e)
			{
				if ( null != this.DefaultCalculationFail )
				{
					if ( !this.Created )
						return;

					if ( null == e )
					{
						throw new System.ArgumentNullException( SR.GetString("LE_V2_Exception_9"), SR.GetString("LE_V2_Exception_10") );						
					}

					this.DefaultCalculationFail( sender, e );
				}
			}
			
			/// <summary>
			/// Invokes the subscribers of the <see cref="AfterButtonClicked"/> event.
			/// </summary>
			/// <param name="e">Event data associated with the event</param>
			protected virtual void OnAfterButtonClicked(CalculatorButtonEventArgs e)
			{
				// Unlike the other raisers, this one fires even before the handle is created and
				// does not check e for null.
				if (null != this.AfterButtonClicked)
					this.AfterButtonClicked(this, e);
			}

			#region Appearance Related.

			#region ResolveAppearance Methods

			/// <summary>
			/// Resolves buttons appearance.
			/// </summary>
			/// <param name="appData">The appData the appearance data.</param>
			/// <param name="requestedProps">The requestedProps the requested proprty flags.</param>
			public void ResolveButtonAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
			{
				// The holder's values come first. MergeData clears the flags it satisfied, and
				// when nothing is left requested the defaults are skipped.
				if (this.HasButtonAppearance)
				{
					this.buttonAppearanceHolder.Appearance.MergeData(ref appData, ref requestedProps);

					if (AppearancePropFlags.Empty == requestedProps)
						return;
				}

				// If any props that were not initialized are being requested,
				// pass them on to the default appearance.
				if ((AppearancePropFlags.BorderColor         & requestedProps) != 0 &&
					false == appData.HasPropertyBeenSet(AppearancePropFlags.BorderColor))
				{
					appData.BorderColor = SystemColors.ControlDark;
					requestedProps &= ~AppearancePropFlags.BorderColor;
				}
				
				if ((AppearancePropFlags.BorderColor3DBase     & requestedProps) != 0 &&
					false == appData.HasPropertyBeenSet(AppearancePropFlags.BorderColor3DBase))
				{
					// The 3D border base follows the button BackColor when one is set; otherwise
					// it uses the system control color.
					Color color = this.ButtonAppearance.HasPropertyBeenSet(AppearancePropFlags.BackColor)?
						this.ButtonAppearance.BackColor : SystemColors.Control;

					appData.BorderColor3DBase = color;
					requestedProps &= ~AppearancePropFlags.BorderColor3DBase;
				}
			}

			/// <summary>
			/// Resolves Edit appearance.
			/// </summary>
			/// <param name="appData">The appData the appearance data.</param>
			/// <param name="requestedProps">The requestedProps the requested proprty flags.</param>
			public void ResolveEditAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
			{
				if(this.HasEditAppearance)
				{
					this.editAppearanceHolder.Appearance.MergeData(ref appData, ref requestedProps);

					if (AppearancePropFlags.Empty == requestedProps)
						return;
				}

				// If any props that were not initialized are being requested,
				// pass them on to the default appearance.
				if ((AppearancePropFlags.BackColor         & requestedProps) != 0 &&
					false == appData.HasPropertyBeenSet(AppearancePropFlags.BackColor))
				{
					appData.BackColor = SystemColors.Window;
					requestedProps &= ~AppearancePropFlags.BackColor;
				}

				if ((AppearancePropFlags.TextVAlign  & requestedProps) != 0 &&
					false == appData.HasPropertyBeenSet(AppearancePropFlags.TextVAlign))
				{
					appData.TextVAlign = VAlign.Middle;
					requestedProps &= ~AppearancePropFlags.TextVAlign;
				}

				if ((AppearancePropFlags.BorderColor3DBase     & requestedProps) != 0 &&
					false == appData.HasPropertyBeenSet(AppearancePropFlags.BorderColor3DBase))
				{
					appData.BorderColor3DBase = System.Drawing.SystemColors.Control;
					requestedProps &= ~AppearancePropFlags.BorderColor3DBase;
				}
				
				if ((AppearancePropFlags.BorderColor         & requestedProps) != 0 &&
					false == appData.HasPropertyBeenSet(AppearancePropFlags.BorderColor))
				{
					appData.BorderColor = System.Drawing.SystemColors.ControlDark;
					requestedProps &= ~AppearancePropFlags.BorderColor;
				}
	
				if ((AppearancePropFlags.TextHAlign  & requestedProps) != 0 &&
					false == appData.HasPropertyBeenSet(AppearancePropFlags.TextHAlign))
				{
					// The edit area defaults to right-aligned text, vertically centered.
					appData.TextHAlign = HAlign.Right;
					requestedProps &= ~AppearancePropFlags.TextHAlign;
				}
				
				if ((AppearancePropFlags.BorderColor         & requestedProps) != 0 &&
					false == appData.HasPropertyBeenSet(AppearancePropFlags.BorderColor))
				{
					appData.BorderColor = System.Drawing.SystemColors.ControlDark;
					requestedProps &= ~AppearancePropFlags.BorderColor;
				}
			}

			/// <summary>
			/// Resolves general appearance.
			/// </summary>
			/// <param name="appData">The appData the appearance data.</param>
			/// <param name="requestedProps">The requestedProps the requested proprty flags.</param>
			public void ResolveAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
			{
				if(this.HasAppearance)
				{
					this.appearanceHolder.Appearance.MergeData(ref appData, ref requestedProps);

					if (AppearancePropFlags.Empty == requestedProps)
						return;
				}
				
				if ((AppearancePropFlags.BackColorDisabled        & requestedProps) != 0 &&
					false == appData.HasPropertyBeenSet(AppearancePropFlags.BackColorDisabled))
				{
					appData.BackColorDisabled = SystemColors.Control;
					requestedProps &= ~AppearancePropFlags.BackColorDisabled;
				}
				
				if ((AppearancePropFlags.ForeColorDisabled        & requestedProps) != 0 &&
					false == appData.HasPropertyBeenSet(AppearancePropFlags.ForeColorDisabled))
				{
					appData.ForeColorDisabled = SystemColors.ControlDark;
					requestedProps &= ~AppearancePropFlags.ForeColorDisabled;
				}
			}

			/// <summary>
			/// Resolves hot tracking button appearance.
			/// </summary>
			/// <param name="appData">The appData the appearance data.</param>
			/// <param name="requestedProps">The requestedProps the requested proprty flags.</param>
			public void ResolveHotTrackingAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
			{
				// Hot tracking has no defaults of its own; any property the holder leaves unset
				// stays unresolved here.
				if (this.HasButtonHotTrackingAppearance)
				{
					this.buttonHotTrackingAppearanceHolder.Appearance.MergeData(ref appData, ref requestedProps);

					if (AppearancePropFlags.Empty == requestedProps)
					{
						return;
					}
				}
			}

			#endregion // ResolveAppearance Methods

			#endregion //Appearance Related.

			#region Constants

			// Basic button collection information constant.
			//
			private const bool showFocusDefault = false;

			/// <summary>
			/// These ranges describe positions in Buttons as filled by
			/// InitializeBasicButtonCollection. IsMemoryButton, IsCustomButton and
			/// BasicButtonLayout all rely on each button keeping its position. Reordering,
			/// inserting or removing buttons changes which buttons these checks and the navigation
			/// grid refer to.
			/// </summary>
			internal const int BasicMemoryButtonFirst = 0;
			internal const int BasicMemoryButtonLast = 3;
			internal const int BasicStandardButtonFirst = 4;
			/// <summary>
			/// Index 23 is both the last standard button and where the custom-range loop in
			/// InitializeBasicButtonCollection starts. That loop therefore adds positions 23
			/// through 31.
			/// </summary>
			internal const int BasicStandardButtonLast = 23;
			internal const int BasicCustomButtonFirst = 24;
			internal const int BasicCustomButtonLast = 31;
			internal const int BasicSpecialButtonFirst = 32;
			internal const int BasicSpecialButtonLast = 34;
			/// <summary>
			/// The three special buttons sit at the end of the collection in the order backspace
			/// (32), clear entry (33), clear (34).
			/// </summary>
			internal const int BasicClearButton = 34;
			internal const int BasicClearEntryButton = 33;
			internal const int BasicBackspaceButton = 32;

			// can't use 0 here because the 'empty' area of the control pushes across this id
			// in the calculator button array sense.
			private const int EditAreaIndex = -3;
			/// <summary>
			/// Negative ids keep these areas apart from real button indices, which start at 0.
			/// </summary>
			private const int MemoryIndicatorIndex = -2;
			private const int EmptySpaceIndex = -1;
			#endregion //Constants	

			#region Methods

			#region Proper

			/// <summary>
			/// Pushes a calculator's button as the user enters characters, ultra calculator converts this to a calculator button.
			/// </summary>
			/// <param name="key">key which the calculator button has.</param>
			public void PushButton(string key)
			{
				this.PushButton(this.GetButtonFromKey(key));
			}

			internal void PushButton(CalculatorButton button)
			{
				this.OnCalcButtonClick(button);
			}

			/// <summary>
			/// Clears the calculator and pushes the buttons described by the given text.
			/// </summary>
			/// <param name="text">The text holding the digits, operators and commands to push.</param>
			public void ParseString(string text)
			{
				// The engine is cleared before parsing, so a rejected or partly matched string
				// still leaves the calculator reset.
				this.DefaultCalculatorEngine.ClearAll();

				string[] keys = this.SplitParseString(text);

				// Only a null result counts as a parse error. The engine decides, through
				// HandleParseError, whether the display shows anything for it.
				if (keys == null)
				{
					string displayText = string.Empty;

					if (this.DefaultCalculatorEngine.HandleParseError(text, out displayText))
					{
						this.Text = displayText;

						if (this.UIElement != null)
							this.UIElement.DirtyChildElements(true);
					}

					return;
				}

				for (int loop = 0; loop <= keys.GetUpperBound(0); loop++)
				{
					CalculatorButton button = this.GetButtonFromKey(keys[loop]);

					// Stops at the first key with no matching button. Buttons already pushed keep
					// their effect.
					if (button == null)
						return;

					this.OnCalcButtonClick(button);
				}
			}

			/// <summary>
			/// Clears all values of the calculator.
			/// </summary>
			public void Clear()
			{
				this.DefaultCalculatorEngine.ClearAll();

				this.Text = this.DefaultCalculatorEngine.DisplayString;
			}

			/// <summary>
			/// Clears the current entry of the calculator.
			/// </summary>
			public void ClearEntry()
			{
				this.DefaultCalculatorEngine.ClearEntry();

				this.Text = this.DefaultCalculatorEngine.DisplayString;
			}

			/// <summary>
			/// Removes the last character of the current entry.
			/// </summary>
			public void BackSpace()
			{
				this.DefaultCalculatorEngine.BackSpace();

				this.Text = this.DefaultCalculatorEngine.DisplayString;
			}

			#endregion //Proper

			#endregion //Methods
		

			#region ShowFocus ( Semi-Proper )

			/// <summary>
			/// Returns or sets the ShowFocus. <b>Appearance</b> default value is <b>false</b> <b>Category:</b>Appearance.<p/>
			/// <p class="body">This property determines whether UltraCalculator shows to get/lost focus.</p>
			/// </summary>
			/// <remarks>
			/// <p class="body">When user clicks mouse or move focus by tab key, UltraCalculator shows border to indicate or not depend on this property, as select appearance.</p>			
			/// </remarks>
			[ LocalizedDescription("LDR_UltraCalculator_P_ShowFocus") ]
			[ LocalizedCategory("LC_Appearance") ]
			public bool ShowFocus
			{
				get
				{
					return this.showFocus;
				}
				set
				{
					this.showFocus = value;	
				}
			}

			/// <summary>
			/// Resets the ShowFocus property back to its default value of false.
			/// </summary>
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
			public void ResetShowFocus()
			{
				// Only the stored flag changes; no repaint is forced. The focus cue is redrawn on
				// the next focus change.
				this.showFocus = showFocusDefault;
			}

			#endregion //ShowFocus ( Semi-Proper )

			#region HasCalculationErrorOccured ( Proper )

			/// <summary>
			/// Test whether any error has occured during calculation of calculator engine in UltraWinCalculator or not.
			/// </summary>
			[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			protected internal bool HasCalculationErrorOccured
			{
				get
				{
					return this.DefaultCalculatorEngine.HasErrorOccurred;
				}
			}	

			#endregion //HasCalculationErrorOccured ( Proper )

			#region BackgroundImage

			/// <summary>
			/// Hides this property at design-time.
			/// </summary>
			[Browsable(false), 
				EditorBrowsable(EditorBrowsableState.Advanced)]
			public override System.Drawing.Image BackgroundImage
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

			#endregion //BackgroundImage 

			#region TabStop ( hide at design-time )

			/// <summary>
			/// Hides this property at design-time because it doesn't support it.
			/// </summary>		
			[Browsable( false ), 
			EditorBrowsable(EditorBrowsableState.Advanced)]
			public bool TabStop
			{
				get
				{
					return false;
				}
			}

			#endregion //TabStop ( hide at design-time )

			#region BackColor

			/// <summary>
			///		Hides this property at design-time.
			/// </summary>
			[Browsable(false), 
				EditorBrowsable(EditorBrowsableState.Advanced)]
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

			#endregion //BackColor

			#region ForeColor

			/// <summary>
			/// Hides this property at design-time.
			/// </summary>
			[Browsable(false), 
			EditorBrowsable(EditorBrowsableState.Advanced)]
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

			#endregion //ForeColor 

			#region Font

			/// <summary>
			/// Hides this property at design-time
			/// </summary>			
			[Browsable( false ),
				EditorBrowsable(EditorBrowsableState.Advanced)]
			public override System.Drawing.Font Font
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

			#endregion //Font 

			#region DisplayValue ( Semi proper )

			/// <summary>
			/// Returns the decimal valule that is displayed on the calculator, or 0 if an error occured while converting to a decimal value.
			/// </summary>
			[RefreshProperties(RefreshProperties.All)]
				[Browsable(false)]
				[LocalizedDescription("LDR_UltraCalculator_P_DisplayValue")]
				[LocalizedCategory("LC_Appearance")]		
			public decimal DisplayValue
			{
				get
				{
					return this.DefaultCalculatorEngine.DisplayValue;
				}
			}

			#endregion //DisplayValue ( Semi proper )

			#region DisplayString ( Semi proper )

			/// <summary>
			/// Returns the string value that is displayed on the calculator.
			/// </summary>
			[Browsable(false)]
			[LocalizedDescription("LDR_UltraCalculator_P_DisplayValue")]
			[LocalizedCategory("LC_Appearance")]		
			public string DisplayString
			{
				get
				{
					return this.DefaultCalculatorEngine.DisplayString;
				}
			}

			#endregion //DisplayString ( Semi proper )

			#region Text

			/// <summary>
			/// Returns or sets the Text displayed on the control.
			/// <p class="body">This property returns the Text displayed on calculator(edit area). Equals ultraCalculator.UltraCalculatorUIElement.TextElement.Text.</p>
			/// </summary>
			[LocalizedDescription("LDR_UltraCalculator_P_Text")]
			[RefreshProperties(RefreshProperties.All)]
			[LocalizedCategory("LC_Appearance")]
			[Browsable(false)]
			public override string Text
			{
				get
				{
					// The text is held by the UI element's text element, not by the Control base.
					// Reading or writing it creates the main UI element if needed.
					return UltraCalculatorUIElement.TextElement.Text;
				}

				set
				{
					// TextChanged is raised only when the value actually changes. Repeated
					// refreshes with the same display string stay silent.
					if (UltraCalculatorUIElement.TextElement.Text != value)
					{
						UltraCalculatorUIElement.TextElement.Text = value;
						base.OnTextChanged(new EventArgs());
					}
				}
			}


			#endregion//Text

			#region MemoryDisplayText


			/// <summary>
			/// Returns or sets the Text displayed in the memory area of the control.
			/// <p class="body">This property returns the Text displayed on the memory indicator.</p>
			/// </summary>
			[LocalizedDescription("LDR_UltraCalculator_P_MemoryText")]
			[LocalizedCategory("LC_Appearance")]
			public string MemoryDisplayText
			{
				get
				{
					return this.memoryText;
				}

				set
				{
					this.memoryText = value;
					// The indicator is redrawn at once. This setter needs UIElement, which is
					// always available because ControlUIElement is created lazily.
					this.UIElement.DirtyChildElements(true);
				}
			}

			#endregion //MemoryDisplayText 

			#region AutoDetectDecimalSymbol

			/// <summary>
			/// Returns or sets the a value indicating whether catch value of the current thread(normally user's control panel) as a decimal symbol or not.
			/// <p class="body">This Property Determines whether calculator should use decimal symbol of current thread object.</p>
			/// Default value is <b>true</b>. <b>Category: </b>Behavior.
			/// </summary>
			/// <remarks>
			/// <p class="body">If this property is set to true, calculator uses the value from current thread static object, normally from user's setting that is in control panel.</p>
			/// </remarks>
			[LocalizedDescription("LD_UltraCalculator_P_AutoDetectDecimalSymbol")]
			[LocalizedCategory("LC_Behavior")]		
			[DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
			public bool AutoDetectDecimalSymbol
			{
				get
				{
					return this.DefaultCalculatorEngine.AutoDetectDecimalSymbol;
				}
				set
				{
					this.DefaultCalculatorEngine.AutoDetectDecimalSymbol = value;
				}
			}

			/// <summary>
			/// Returns a boolean value indicating whether the AutoDetectDecimalSymbol property should be serialized.
			/// </summary>
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
				public bool ShouldSerializeAutoDetectDecimalSymbol()
			{
				return this.DefaultCalculatorEngine.ShouldSerializeAutoDetectDecimalSymbol();
			}

			/// <summary>
			/// Resets the AutoDetectDecimalSymbol property to its default value.
			/// </summary>
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
				public void ResetAutoDetectDecimalSymbol()
			{
				this.DefaultCalculatorEngine.ResetAutoDetectDecimalSymbol();
			}

			#endregion //AutoDetectDecimalSymbol 

			#region DecimalSymbol

			/// <summary>
			/// Returns or sets the DecimalSymbol is a symbol to separate real values and integral values of given numeric value.
			/// <p class="body">This property allows UltraCalculator to extend/override decimal symbol in the number system. Normally decimal symbol is a period - '.' in English number representaion - .</p>
			/// </summary>
			[LocalizedDescription("LDR_UltraCalculator_P_DecimalSymbol")]
			[LocalizedCategory("LC_Appearance")]
			public string DecimalSymbol
			{
				get
				{
					return this.DefaultCalculatorEngine.DecimalSymbol;
				}
				set
				{
					this.DefaultCalculatorEngine.DecimalSymbol = value;
				
					// The display string depends on the symbol, so the text is refreshed
					// immediately.
					this.Text = this.DefaultCalculatorEngine.DisplayString;
				}
			}

			/// <summary>
			/// Returns a boolean value indicating whether the DecimalSymbol property should be serialized.
			/// </summary>
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
				public bool ShouldSerializeDecimalSymbol()
			{
				return this.DefaultCalculatorEngine.ShouldSerializeDecimalSymbol();
			}

			/// <summary>
			/// Resets the DecimalSymbol property to its default value.
			/// </summary>
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
				public void ResetDecimalSymbol()
			{
				this.DefaultCalculatorEngine.ResetDecimalSymbol();
			}

			#endregion //DecimalSymbol 

			#region AutoDetectGroupSymbol

			/// <summary>
			/// Returns or sets the a value indicating whether catch value of the current thread(normally user's control panel) as a group symbol or not.
			/// <p class="body">This Property Determines whether calculator should use group symbol of current thread object.</p>
			/// Default value is <b>true</b>. <b>Category: </b>Behavior.
			/// </summary>
			/// <remarks>
			/// <p class="body">If this property is set to true, calculator uses the value from current thread static object, normally from user's setting that is in control panel.</p>
			/// </remarks>
			[LocalizedDescription("LD_UltraCalculator_P_AutoDetectGroupSymbol")]
			[LocalizedCategory("LC_Behavior")]		
			[DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
			public bool AutoDetectGroupSymbol
			{
				get
				{
					return this.DefaultCalculatorEngine.AutoDetectGroupSymbol;
				}
				set
				{
					this.DefaultCalculatorEngine.AutoDetectGroupSymbol = value;
				}
			}

			/// <summary>
			/// Returns a boolean value indicating whether the AutoDetectGroupSymbol property should be serialized.
			/// </summary>
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
				public bool ShouldSerializeAutoDetectGroupSymbol()
			{
				return this.DefaultCalculatorEngine.ShouldSerializeAutoDetectGroupSymbol();
			}

			/// <summary>
			/// Resets the AutoDetectGroupSymbol property to its default value.
			/// </summary>
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
				public void ResetAutoDetectGroupSymbol()
			{
				this.DefaultCalculatorEngine.ResetAutoDetectGroupSymbol();
			}

			#endregion //AutoDetectGroupSymbol 

			#region GroupSymbol

			/// <summary>
			/// <p class="body">Returns or sets the GroupSymbol is a symbol to group each several numeric characters. Normally group symbol is a comma character.</p>
			/// </summary>
			/// <remarks>
			/// <p class="body">If the UltraCalculator doesn't find the group separator, this property returns <b>string.Empty</b>.</p>
			/// </remarks>
			[LocalizedDescription("LDR_UltraCalculator_P_DecimalSymbol")]
			[LocalizedCategory("LC_Appearance")]
			public string GroupSymbol
			{
				get
				{
					return this.DefaultCalculatorEngine.GroupSymbol;
				}
				set
				{
					this.DefaultCalculatorEngine.GroupSymbol = value;
				}
			}

			/// <summary>
			/// Returns a boolean value indicating whether the GroupSymbol property should be serialized.
			/// </summary>
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
				public bool ShouldSerializeGroupSymbol()
			{
				return this.DefaultCalculatorEngine.ShouldSerializeGroupSymbol();
			}

			/// <summary>
			/// Resets the GroupSymbol property to its default value.
			/// </summary>
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
				public void ResetGroupSymbol()
			{
				this.DefaultCalculatorEngine.ResetGroupSymbol();
			}

			#endregion //GroupSymbol 

			#region DigitGrouping

			/// <summary>
			/// <p class="body">Returns or sets the DigitGrouping is a boolean value whether group symbol should be used or not in display value of calculator.</p>
			/// </summary>
			[LocalizedDescription("LDR_UltraCalculator_P_DigitGrouping")]
			[LocalizedCategory("LC_Appearance")]	
			public bool DigitGrouping
			{
				get
				{
					return this.DefaultCalculatorEngine.DigitGrouping;
				}
				set
				{
					this.DefaultCalculatorEngine.DigitGrouping = value;
				}
			}

			/// <summary>
			/// Returns a boolean value indicating whether the DigitGrouping property should be serialized.
			/// </summary>
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
				public bool ShouldSerializeDigitGrouping()
			{
				return this.DefaultCalculatorEngine.ShouldSerializeDigitGrouping();
			}

			/// <summary>
			/// Resets the DigitGrouping property to its default value.
			/// </summary>
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
				public void ResetDigitGrouping()
			{
				this.DefaultCalculatorEngine.ResetDigitGrouping();
			}

			#endregion //DigitGrouping 

			#region GroupSize

			/// <summary>
			/// Returns or sets the GroupSize.
			/// <p class="body">Returns or sets the GroupSize which is a number of characters that is separated by GroupSymbol in Numeric Value displayed on UltraCalculator.</p>
			/// </summary>
			[LocalizedDescription("LD_UltraCalculator_P_GroupSize")]
			[LocalizedCategory("LC_Behavior")]		
			public int GroupSize
			{
				get
				{
					return this.DefaultCalculatorEngine.GroupSize;
				}
				set
				{
					this.DefaultCalculatorEngine.GroupSize = value;
				
					// Grouping changes the formatted display, so the text is refreshed
					// immediately.
					this.Text = this.DefaultCalculatorEngine.DisplayString;
				}
			}

			/// <summary>
			/// Returns a boolean value indicating whether the GroupSize property should be serialized.
			/// </summary>
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
				public bool ShouldSerializeGroupSize()
			{
				return this.DefaultCalculatorEngine.ShouldSerializeGroupSize();
			}
			
			/// <summary>
			/// Resets the GroupSize property to its default value.
			/// </summary>
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
				public void ResetGroupSize()
			{
				this.DefaultCalculatorEngine.ResetGroupSize();
			}

			#endregion //GroupSize 

			#region DefaultSize

			/// <summary>
			/// Returns default size of the control
			/// </summary>
			protected override System.Drawing.Size DefaultSize
			{
				get
				{
					return new System.Drawing.Size(256, 216);
				}
			}

			#endregion //DefaultSize

			#region Buttons

			/// <summary>
			/// Returns or sets the object that contains all the calculator objects.
			/// </summary>		
			[Editor(typeof(System.Drawing.Design.UITypeEditor), typeof(System.Drawing.Design.UITypeEditor))]
				[LocalizedCategory("LC_Appearance")]
				[LocalizedDescription("LDR_UltraCalculator_P_Buttons")]
				[DesignerSerializationVisibility ( DesignerSerializationVisibility.Content )]
				public CalculatorButtonCollection Buttons
			{
				// The collection is created and filled with the basic buttons the first time it is
				// read. The change handler is attached before filling, so the adds go through
				// OnSubObjectPropChanged, which ignores them until the control is created.
				get
				{
					if (this.buttons == null)
					{
						this.buttons = new CalculatorButtonCollection(this);
						this.buttons.SubObjectPropChanged += SubObjectPropChangeHandler;
						this.InitializeBasicButtonCollection();
					}

					return this.buttons;
				}
			}
 
			#endregion Buttons

			#region CalculatorStyle

			/// <summary>
			/// Returns or sets the Style property
			/// </summary>
			[LocalizedDescription("LD_UltraCalculator_P_CalculatorStyle")]
			[LocalizedCategory("LC_Appearance")]		
			[DesignerSerializationVisibility ( DesignerSerializationVisibility.Hidden )]	
			[EditorBrowsable( EditorBrowsableState.Advanced )]
			[Browsable(false)]
			[DefaultValue(CalculatorStyle.Basic)]
			public CalculatorStyle CalculatorStyle
			{
				get
				{
					return this.calculatorStyle;
				}
				set
				{
					this.calculatorStyle = value;
				}
			}

			#endregion //CalculatorStyle

			#region BorderStyle
	
			/// <summary>
			/// Returns or sets the style of the control's border.
			/// </summary>		
			[LocalizedDescription("LD_UltraCalculator_P_BorderStyle")]
			[LocalizedCategory("LC_Appearance")]		
			[DesignerSerializationVisibility ( DesignerSerializationVisibility.Visible )]	
			public UIElementBorderStyle BorderStyle
			{
				get
				{
					return this.borderStyle;
				}
				set
				{
					this.borderStyle = value;
					this.UltraCalculatorUIElement.DirtyChildElements(true);
					this.NotifyPropChange(PropertyID.BorderStyle);
				}
			}

			#endregion //BorderStyle

			#region ShowMemoryButtons

			/// <summary>
			/// Returns or sets the indication of whether the memory buttons are displayed or not.
			/// </summary>		
			[LocalizedDescription("LD_UltraCalculator_P_ShowMemoryButtons")]
			[LocalizedCategory("LC_Appearance")]		
			[DesignerSerializationVisibility ( DesignerSerializationVisibility.Visible )]
			public bool ShowMemoryButtons
			{
				get
				{
					return this.showMemoryButtons;
				}
				set
				{
					this.showMemoryButtons = value;
					this.UltraCalculatorUIElement.DirtyChildElements(true); 
				}
			}

			#endregion //ShowMemoryButtons

			#region ShowCustomButtons

			/// <summary>
			/// Returns or sets the indication of whether the custom buttons are displayed or not.
			/// </summary>		
			[LocalizedDescription("LD_UltraCalculator_P_ShowCustomButtons")]
			[LocalizedCategory("LC_Appearance")]		
			[DesignerSerializationVisibility ( DesignerSerializationVisibility.Visible )]	
			public bool ShowCustomButtons
			{
				get
				{
					return this.showCustomButtons;
				}
				set
				{
					this.showCustomButtons = value;
					this.UltraCalculatorUIElement.DirtyChildElements(true); 
				}
			}

			#endregion //ShowCustomButtons

			#region ResetAppearance

			/// <summary>
			/// Resets Appearance to default.
			/// </summary>
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
				public void ResetAppearance()
			{
				if (this.HasAppearance)
				{
					this.appearanceHolder.Reset();	

					this.UltraCalculatorUIElement.DirtyChildElements(true);
					this.NotifyPropChange(PropertyID.Appearance);
				}
			}

			#endregion//ResetAppearance

			#region ResetButtonHotTrackingAppearance

			/// <summary>
			/// Resets ButtonHotTrackingAppearance to default.
			/// </summary>
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
				public void ResetButtonHotTrackingAppearance()
			{
				if (this.HasButtonHotTrackingAppearance)
				{
					this.ButtonHotTrackingAppearance.Reset();	

					this.UltraCalculatorUIElement.DirtyChildElements(true);
					this.NotifyPropChange(PropertyID.Appearance);
				}
			}

			#endregion//ResetButtonHotTrackingAppearance

			#region ResetButtonAppearance

			/// <summary>
			/// Resets ButtonAppearance to default.
			/// </summary>
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
				public void ResetButtonAppearance()
			{
				if (this.HasButtonAppearance)
				{
					this.buttonAppearanceHolder.Reset();	

					this.UltraCalculatorUIElement.DirtyChildElements(true);
					this.NotifyPropChange(PropertyID.Appearance );
				}
			}

			#endregion//ResetButtonAppearance

			#region ResetEditAppearance

			/// <summary>
			/// Resets EditAppearance to default.
			/// </summary>
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
				public void ResetEditAppearance()
			{
				if (this.HasEditAppearance)
				{
					this.editAppearanceHolder.Reset();	

					this.UltraCalculatorUIElement.DirtyChildElements(true);
					this.NotifyPropChange(PropertyID.Appearance );
				}
			}

			#endregion//ResetEditAppearance

			#region ShouldSerializeAppearnace

			/// <summary>
			/// Returns true if they are non-default.
			/// </summary>
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
				public bool ShouldSerializeAppearance()
			{
				return this.HasAppearance && this.appearanceHolder.ShouldSerialize();
			}

			#endregion // ShouldSerializeAppearnace

			#region ShouldSerializeButtonHotTrackingAppearance

			/// <summary>
			/// Returns true if they are non-default.
			/// </summary>
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
				public bool ShouldSerializeButtonHotTrackingAppearance()
			{
				return this.HasButtonHotTrackingAppearance && this.buttonHotTrackingAppearanceHolder.ShouldSerialize();
			}


			#endregion // ShouldSerializeButtonHotTrackingAppearance

			#region ShouldSerializeButtonAppearance

			/// <summary>
			/// Returns true if they are non-default.
			/// </summary>
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
				public bool ShouldSerializeButtonAppearance()
			{
				return this.HasButtonAppearance && this.buttonAppearanceHolder.ShouldSerialize();
			}

			#endregion // ShouldSerializeButtonAppearance

			#region ShouldSerializeEditAppearance

			/// <summary>
			/// Returns true if they are non-default.
			/// </summary>
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
				public bool ShouldSerializeEditAppearance()
			{
				return this.HasEditAppearance && this.editAppearanceHolder.ShouldSerialize();
			}	

			#endregion // ShouldSerializeEditAppearance

			#region HasAppearance (Proper)

			/// <summary>
			/// Returns true if Appearance is non-default.
			/// </summary>
			[Browsable (false),
			 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public bool HasAppearance
			{
				get
				{
					// False until an appearance has been assigned or read through Appearance, so
					// checking it does not create the holder.
					return this.appearanceHolder != null && this.appearanceHolder.HasAppearance;
				}
			}

			#endregion //HasAppearance (Proper)
			
			#region HasButtonAppearance (Proper)

			/// <summary>
			/// Returns true if ButtonAppearance is non-default.
			/// </summary>
			[Browsable (false),
				DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public bool HasButtonAppearance
			{
				get
				{
					return this.buttonAppearanceHolder != null && this.buttonAppearanceHolder.HasAppearance;
				}
			}

			#endregion //HasButtonAppearance (Proper)
	
			#region HasEditAppearance (Proper)

			/// <summary>
			/// Returns true if EditAppearance is non-default.
			/// </summary>
			[Browsable (false),
				DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public bool HasEditAppearance
			{
				get
				{
					return this.editAppearanceHolder != null && this.editAppearanceHolder.HasAppearance;
				}
			}

			#endregion //HasEditAppearance (Proper)

			#region HasButtonHotTrackingAppearance (Proper)

			/// <summary>
			/// Returns true if ButtonHotTrackingAppearance is non-default.
			/// </summary>
			[Browsable (false),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public bool HasButtonHotTrackingAppearance
			{
				get
				{
					return this.buttonHotTrackingAppearanceHolder != null && this.buttonHotTrackingAppearanceHolder.HasAppearance;
				}
			}	

			#endregion //HasButtonHotTrackingAppearance (Proper)

			#region Appearance

			/// <summary>
			/// Returns or sets the Appearance.
			/// <p class="body">This Appearance Provides general appearance of the control except for buttons, indication cell and data area.</p>
			/// </summary>
			[LocalizedCategory("LC_Appearance")]
				[LocalizedDescription("LD_UltraCalculator_P_Appearance")]
				[DesignerSerializationVisibility (DesignerSerializationVisibility.Visible)]
				public Infragistics.Win.AppearanceBase Appearance
			{
				get
				{
					if (null == this.appearanceHolder)
					{
						this.appearanceHolder = new Infragistics.Win.AppearanceHolder();

						this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					return this.appearanceHolder.Appearance;
				}
				set
				{
					// A new holder is created on first set. A value equal to the current one is
					// ignored only when the holder already has an appearance. Each appearance
					// setter below follows the same pattern.
					if (null == this.appearanceHolder ||
						!this.appearanceHolder.HasAppearance ||
						value != this.appearanceHolder.Appearance)
					{
						if (null == this.appearanceHolder)
						{
							this.appearanceHolder = new Infragistics.Win.AppearanceHolder();

							this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
						}

						this.appearanceHolder.Appearance = value;
						this.NotifyPropChange(PropertyID.Appearance );
					}
				}
			}

			#endregion //Appearance (Proper)

			#region ButtonHotTrackingAppearance

			/// <summary>
			/// Returns or sets the ButtonHotTrackingAppearance.
			/// <p class="body">This Appearance provides appearance of the buttons when mouse cursor is over each of them.</p>
			/// </summary>
			[LocalizedDescription("LD_UltraCalculator_P_ButtonHotTrackingAppearance")]
			[LocalizedCategory("LC_Appearance")]
			[DesignerSerializationVisibility (DesignerSerializationVisibility.Visible)]
			public Infragistics.Win.AppearanceBase ButtonHotTrackingAppearance
			{
				get
				{
					if (null == this.buttonHotTrackingAppearanceHolder)
					{
						this.buttonHotTrackingAppearanceHolder = new Infragistics.Win.AppearanceHolder();

						this.buttonHotTrackingAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					return this.buttonHotTrackingAppearanceHolder.Appearance;
				}
				set
				{
					if (null == this.buttonHotTrackingAppearanceHolder ||
						!this.buttonHotTrackingAppearanceHolder.HasAppearance ||
						value != this.buttonHotTrackingAppearanceHolder.Appearance)
					{
						if (null == this.buttonHotTrackingAppearanceHolder)
						{
							this.buttonHotTrackingAppearanceHolder = new Infragistics.Win.AppearanceHolder();

							this.buttonHotTrackingAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
						}

						this.buttonHotTrackingAppearanceHolder.Appearance = value;
						this.NotifyPropChange(PropertyID.Appearance );
					}
				}
			}

			#endregion //ButtonHotTrackingAppearance(Semi-Proper)

			#region ButtonAppearance

			/// <summary>
			/// Returns or sets the ButtonAppearance.
			/// <p class="body">This Appearance provides appearance for 'ALL' buttons in the calculator.</p>
			/// </summary>
			[LocalizedDescription("LD_UltraCalculator_P_ButtonAppearance")]
			[LocalizedCategory("LC_Appearance")]
			[DesignerSerializationVisibility (DesignerSerializationVisibility.Visible)]
			public Infragistics.Win.AppearanceBase ButtonAppearance
			{
				get
				{
					if (null == this.buttonAppearanceHolder)
					{
						this.buttonAppearanceHolder = new Infragistics.Win.AppearanceHolder();

						this.buttonAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					return this.buttonAppearanceHolder.Appearance;
				}
				set
				{
					if (null == this.buttonAppearanceHolder ||
						!this.buttonAppearanceHolder.HasAppearance ||
						value != this.buttonAppearanceHolder.Appearance)
					{
						if (null == this.buttonAppearanceHolder)
						{
							this.buttonAppearanceHolder = new Infragistics.Win.AppearanceHolder();

							this.buttonAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
						}

						this.buttonAppearanceHolder.Appearance = value;
						this.NotifyPropChange(PropertyID.Appearance );
					}
				}
			}

			#endregion //ButtonAppearance

			#region EditAppearance

			/// <summary>
			/// Returns or sets the EditAppearance.
			/// <p class="body">This Appearance provides appearance for Edit area in the calculator.	(data are displayed in that area).</p>
			/// </summary>
			[LocalizedDescription("LD_UltraCalculator_P_EditAppearance")]
			[LocalizedCategory("LC_Appearance")]
			[DesignerSerializationVisibility (DesignerSerializationVisibility.Visible)]
			public Infragistics.Win.AppearanceBase EditAppearance
			{
				get
				{
					if (null == this.editAppearanceHolder)
					{
						this.editAppearanceHolder = new Infragistics.Win.AppearanceHolder();

						this.editAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					return this.editAppearanceHolder.Appearance;
				}
				set
				{
					if (null == this.editAppearanceHolder ||
						!this.editAppearanceHolder.HasAppearance ||
						value != this.editAppearanceHolder.Appearance)
					{
						if (null == this.editAppearanceHolder)
						{
							this.editAppearanceHolder = new Infragistics.Win.AppearanceHolder();

							this.editAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
						}

						this.editAppearanceHolder.Appearance = value;
						this.NotifyPropChange(PropertyID.Appearance );
					}
				}
			}

			#endregion //EditAppearance

			#region BeforeButtonClicked

			/// <summary>
			/// If you cancel this event, the button is just marked as clicked in all the calculator status and no event is fired.
			/// </summary>
			[LocalizedCategory("LC_Action")]
				[LocalizedDescription("LD_UltraCalculator_E_BeforeButtonClicked")]
				public event BeforeButtonClickedEventHandler BeforeButtonClicked;

			#endregion //BeforeButtonClicked

			#region AfterCalculationComplete

			/// <summary>
			/// This event is fired when calculation complete.
			/// </summary>
			[LocalizedCategory("LC_Action")]
				[LocalizedDescription("LD_UltraCalculator_E_AfterCalculationComplete")]
				public event EventHandler AfterCalculationComplete;

			#endregion //AfterCalculationComplete

			#region Calculation Events 

			#region BeforeCalculatePending 

			/// <summary>
			/// This event is fired when action button pressed before calculation
			/// <p class="body">Cancelling this event, before calculation pending event will not be fired.</p>
			/// <p class="body">Occurs in all modes.</p>
			/// </summary>
			[LocalizedDescription("LD_UltraCalculator_E_BeforeCalculatePending")]
				[LocalizedCategory("LC_Action")]
				public event BeforeCalculatePendingEventHandler BeforeCalculatePending;
			#endregion //BeforeCalculatePending 

			#region AfterCalculatePending 

			/// <summary>
			/// This event is fired when action button pressed before calculation.
			/// <p class="body">Cancelling this event, before calculation pending event will not be fired.</p>
			/// <p class="body">Occurs in all modes.</p>
			/// </summary>
			[LocalizedDescription("LD_UltraCalculator_E_AfterCalculatePending")]
				[LocalizedCategory("LC_Action")]
				public event EventHandler AfterCalculatePending;
			#endregion //AfterCalculatePending 

			#region BeforeCalculateImmediate 

			/// <summary>
			/// This event is fired when function button pressed before calculation.		
			/// </summary>
			/// <remarks>
			/// <p class="body">Cancelling this event, before calculation immediate event will not be fired.</p>
			/// <p class="body">Occurs in all modes.</p>
			/// </remarks>
			[LocalizedCategory("LC_Action")]
				[LocalizedDescription("LD_UltraCalculator_E_BeforeCalculateImmediate")]
				public event BeforeCalculateImmediateEventHandler BeforeCalculateImmediate;
			#endregion //BeforeCalculateImmediate 

			#region AfterCalculateImmediate 

			/// <summary>
			/// This event is fired when function button pressed before calculation.
			/// <p class="body">Cancelling this event, before calculation immediate event will not be fired.</p>
			/// <p class="body">Occurs in all modes.</p>
			/// </summary>
			[LocalizedCategory("LC_Action")]
				[LocalizedDescription("LD_UltraCalculator_E_AfterCalculateImmediate")]
				public event EventHandler AfterCalculateImmediate;
			#endregion //AfterCalculateImmediate 


			#region DefaultCalculationFail 

			/// <summary>
			/// This event is fired when calculation fails in the default calculation logic of the ultracalculator.
			/// <p class="body">Occurs when error occurs during calculation. This can replace the calculation result.</p>
			/// </summary>
			[LocalizedCategory("LC_Action")]
				[LocalizedDescription("LD_UltraCalculator_E_DefaultCalculationFail")]
				public event BeforeDefaultCalculationFailEventHandler DefaultCalculationFail;
			#endregion //DefaultCalculationFail 


			#region BeforeActionButtonPressed 

			/// <summary>
			/// This event is fired when a memory related button pressed before it has been calculated.
			/// <p class="body">Cancelling this event, before action button pressed event will not be fired.</p>
			/// <p class="body">Occurs in all modes.</p>
			/// </summary>
			[LocalizedDescription("LD_UltraCalculator_E_BeforeActionButtonPressed")]
				[LocalizedCategory("LC_Action")]
				public event BeforeCalculateImmediateEventHandler BeforeActionButtonPressed;
			#endregion //BeforeActionButtonPressed 

			#region AfterActionButtonPressed 

			/// <summary>
			/// This event is fired when a memory related button has been pressed and calculated.
			/// <p class="body">Cancelling this event, before action button pressed event will not be fired.</p>
			/// <p class="body">Occurs in all modes.</p>
			/// </summary>
			[LocalizedDescription("LD_UltraCalculator_E_AfterActionButtonPressed")]
				[LocalizedCategory("LC_Action")]
				public event EventHandler AfterActionButtonPressed;
			#endregion //AfterActionButtonPressed 

			#endregion //Calculation Events 

			#region Others

			#region AfterButtonClicked

			/// <summary>
			/// Event notifies after the calculator button clicked.
			/// </summary>
			[LocalizedDescription("LD_UltraCalculator_E_AfterButtonClicked")]
				[LocalizedCategory("LC_Action")]
				public event CalculatorButtonEventHandler AfterButtonClicked;

			#endregion //AfterButtonClicked

			#region ResetBorderStyle

			/// <summary>
			/// Resets BorderStyle to default.
			/// </summary>
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
				public void ResetBorderStyle()
			{
				// Unlike the BorderStyle setter, the reset repaints but sends no property-change
				// notice.
				this.borderStyle = UIElementBorderStyle.Default;
				this.ControlUIElement.DirtyChildElements(true);
			}

			/// <summary>
			/// Returns true if BorderStyle is not the default value of UiElementBorder.Default.
			/// </summary>		
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
				public bool ShouldSerializeBorderStyle()
			{
				return this.borderStyle != UIElementBorderStyle.Default;
			}

			#endregion //ResetBorderStyle

			#region ShouldSerialize/Reset(ShowMemoryButtons)

			/// <summary>
			///  Returns true if ShowMemoryButtons is not its default value.
			/// </summary>	
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
				public bool ShouldSerializeShowMemoryButtons ()
			{
				// The default is true, matching the field initializer and ResetShowMemoryButtons.
				bool defaultVal = true;

				return this.showMemoryButtons != defaultVal;
			}

			/// <summary>
			/// Resets ShowMemoryButtons to his default value.
			/// </summary>
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
				public void ResetShowMemoryButtons ()
			{
				// Nothing changes and no notice is sent when the value is already the default.
				if ( this.showMemoryButtons == false )
				{
					this.showMemoryButtons = true;

					// If the value is changed, we must notify some change so the value can be serialized
					this.NotifyPropChange( PropertyID.ShowMemoryButtons );

					this.ControlUIElement.DirtyChildElements(true);
				}
			}
			#endregion // ShouldSerialize/Reset(ShowMemoryButtons)

			#region ShouldSerialize/Reset(ShowCustomButtons)

			/// <summary>
			/// Resets ShowCustomButtons to its default value.
			/// </summary>
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
				public void ResetShowCustomButtons ()
			{
				if ( this.showCustomButtons == true )
				{
					this.showCustomButtons = false;

					// If the value is changed, we must notify some change so the value can be serialized
					this.NotifyPropChange( PropertyID.ShowCustomButtons );

					this.ControlUIElement.DirtyChildElements(true);
				}
			}

			#endregion // ShouldSerialize/Reset(ShowCustomButtons)

			#region ShouldSerialize/Reset(MemoryDisplayText)

			/// <summary>
			/// Returns true if MemoryDisplayText is not the default value.
			/// </summary>		
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
			public bool ShouldSerializeMemoryDisplayText()
			{
				// The default is "M", matching the field initializer and ResetMemoryDisplayText.
				return this.memoryText != "M";
			}


			/// <summary>
			/// Resets MemoryDisplayText to its default value of "M".
			/// </summary>
			[EditorBrowsable( EditorBrowsableState.Advanced ) ]
				public void ResetMemoryDisplayText ()
			{
				this.memoryText = "M";
				this.ControlUIElement.DirtyChildElements(true);
			}


			#endregion // ShouldSerialize/Reset(MemoryDisplayText)

			#endregion //Others

			#region MemoryDisplayText

			/// <summary>MemoryStore 
			/// Operates MS key of the UltraCalculator, Memorizes current value on the display area to MemoryValueString property.			
			/// </summary>	
			public void MemoryStore()
			{
				this.DefaultCalculatorEngine.MemoryStore();
				this.ControlUIElement.DirtyChildElements(true);
			}

			/// <summary>
			/// Memorizes the given value into the MemoryValueString property.
			/// </summary>
			/// <param name="number">The numeric value which wants to be memorized.</param>
			public void MemoryStore(decimal number)
			{
				this.DefaultCalculatorEngine.MemoryStore(number);
				this.ControlUIElement.DirtyChildElements(true);
			}

			/// <summary>
			/// Adds current value of the display text to MemoryValueString.
			/// </summary>
			public void MemoryAdd()
			{
				this.DefaultCalculatorEngine.MemoryAdd();
				this.ControlUIElement.DirtyChildElements(true);
			}

			/// <summary>
			/// Adds given value to MemoryValueString.
			/// </summary>
			/// <param name="number">The numeric value which wants to be added.</param>
			public void MemoryAdd(decimal number)
			{
				this.DefaultCalculatorEngine.MemoryAdd(number);
				this.ControlUIElement.DirtyChildElements(true);
			}

			/// <summary>
			/// Recalls the value of memory
			/// </summary>
			public void MemoryRecall()
			{
				this.DefaultCalculatorEngine.MemoryRecall();
				
				// Recall changes the displayed number, so the text is copied from the engine. The
				// memory-only operations above and below just repaint the indicator.
				this.Text = this.DefaultCalculatorEngine.DisplayString;
				this.ControlUIElement.DirtyChildElements(true);
			}

			/// <summary>
			/// clears the value of memory
			/// </summary>
			public void MemoryClear()
			{
				this.DefaultCalculatorEngine.MemoryClear();
				this.ControlUIElement.DirtyChildElements(true);
			}

			/// <summary>
			/// Returns the current value of memory.
			/// </summary>
			[Browsable( false )]
				public string MemoryValue
			{
				get
				{
					// Returns the Key of the engine's stored memory value, not the decimal itself.
					return this.DefaultCalculatorEngine.MemoryValue.Key;
				}
			}

			#endregion //MemoryDisplayText

			#region About

			/// <summary>
			/// Displays the about dialog at design time.
			/// </summary>
			[DesignOnly(true)]
			[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			[LocalizedDescription("LD_UltraCalculator_P_About")]
			[LocalizedCategory("LC_Design")]
			[EditorBrowsable(EditorBrowsableState.Never)]
			[Editor(typeof(AboutDialogEditor), typeof(System.Drawing.Design.UITypeEditor))]
			[ParenthesizePropertyName(true)]
			public object About
			{
				get
				{
					return null;
				}
			}

			#endregion //About

			#region Member Variables

			private UltraCalculatorDropDown ultraCalculatorDropDown = null;
			private UltraLicense license = null;
			private CalculatorEngine defaultCalculatorEngine = null;
			private Infragistics.Shared.SubObjectPropChangeEventHandler subObjectPropChangeHandler = null;

			private Infragistics.Win.AppearanceHolder appearanceHolder = null;
			private Infragistics.Win.AppearanceHolder buttonAppearanceHolder = null;
			private Infragistics.Win.AppearanceHolder editAppearanceHolder = null;
			private Infragistics.Win.AppearanceHolder buttonHotTrackingAppearanceHolder = null;

			private CalculatorButtonCollection buttons = null;
			private bool showFocus = showFocusDefault;
			private string memoryText = "M";
			private System.ComponentModel.Container components = null;
			private bool showMemoryButtons = true;
			private bool showCustomButtons = false;
			private char[] parsingSymbolTable = { '*', '/', '-', '+', ':', '='};
			private UltraCalculatorUIElement mainElement = null;		
			private CalculatorStyle calculatorStyle = CalculatorStyle.Basic;		
			private UIElementBorderStyle borderStyle = UIElementBorderStyle.Default;



			#endregion //Member Variables

			#region Inner Class

			/// <summary>
			/// Represent accessible object for UltraCalculator.
			/// </summary>
			protected class UltraCalculatorAccessibleObject : Control.ControlAccessibleObject
			{
				/// <summary>
				/// Initializes a new instance of the <see cref="UltraCalculatorAccessibleObject"/> class.
				/// </summary>
				/// <param name="calculator">The UltraCalculator</param>
				public UltraCalculatorAccessibleObject(UltraCalculator calculator)
					: base(calculator)
				{
				}
			
				private UltraCalculator Calculator 
				{
					get { return this.Owner as UltraCalculator; }
				}

				/// <summary>
				/// Returns the accessible role.
				/// </summary>
				public override AccessibleRole Role 
				{
					get { return AccessibleRole.Grouping; }
				}	

				/// <summary>
				/// Returns the child accessible object at specific index.
				/// </summary>
				/// <param name="index">Index of the child</param>
				public override AccessibleObject GetChild(int index)
				{
					// The calculator edit area and memory indicator come before all the
					// calculator buttons.
					//
					if ( index == 0 )
						return this.Calculator.EditAreaAccessibilityObject;

					if ( index == 1 )
						return this.Calculator.MemoryIndicatorAccessibilityObject;

					int buttonIndex = index - 2;

					if ( buttonIndex >= 0 && buttonIndex < this.Calculator.Buttons.Count )
						return this.Calculator.Buttons[ buttonIndex ].AccessibilityObject;

					// Out-of-range indices fall back to the base accessible object.
					return base.GetChild( index );
				}

				/// <summary>
				/// Return count of child accessible objects
				/// </summary>
				public override int GetChildCount()
				{
					// There are 2 more child objects - calculator editor area and memory indicator.
					//
					return this.Calculator.Buttons.Count + 2;
				}

			}

			/// <summary>
			/// Provides the accessible object for the edit area.
			/// </summary>
			protected class EditAreaAccessibleObject : Infragistics.Win.AccessibleObjectWrapper
			{
				private UltraCalculator calculator;

				/// <summary>
				/// Initializes a new instance of the <see cref="EditAreaAccessibleObject"/> class.
				/// </summary>
				/// <param name="calculator"></param>
				public EditAreaAccessibleObject(UltraCalculator calculator)
				{
					this.calculator = calculator;
				}

				/// <summary>
				/// The control used for marshalling events
				/// </summary>
				/// <returns>The control to use for marshalling</returns>
				protected override Control GetMarshallingControl()
				{
					return this.calculator;
				}

				/// <summary>
				/// Gets the name of the object. 
				/// </summary>
				public override string Name
				{
					get
					{
						string value = base.Name;

						// A name set explicitly takes precedence; otherwise the current display
						// text is used.
						if (null == value)
							value = this.calculator.Text;

						return value;
					}
					set
					{
						base.Name = value;
					}
				}

				/// <summary>
				/// Gets the object's parent.
				/// </summary>
				public override AccessibleObject Parent
				{
					get
					{
						return this.calculator.AccessibilityObject;
					}
				}

				/// <summary>
				/// Gets this object's role.
				/// </summary>
				public override AccessibleRole Role
				{
					get { return AccessibleRole.StaticText; }
				}

				/// <summary>
				/// Gets the state of this object.
				/// </summary>
				public override AccessibleStates State
				{
					get { return AccessibleStates.ReadOnly; }
				}

				/// <summary>
				/// Gets or sets the accessible object value.
				/// </summary>
				public override string Value
				{
					get { return this.calculator.Text; }
					// Setting the accessible value writes the display text directly, bypassing the
					// engine.
					set { this.calculator.Text = value; }
				}

				/// <summary>
				/// Navigates to another accessible object. 
				/// </summary>
				/// <param name="navdir">One of the AccessibleNavigation values.</param>
				public override AccessibleObject Navigate(AccessibleNavigation navdir)
				{
					return this.calculator.NavigateChildren(navdir, this.AccessibleObject);
				}

				/// <summary>
				/// Gets the location of the accessible object.
				/// </summary>
				public override System.Drawing.Rectangle Bounds
				{
					get
					{
						UIElement root = this.calculator.UIElement;
						if (root != null)
							root = root.GetDescendant(typeof(CalculatorTextUIElement));

						Control control = root == null ? null : root.Control;

						// An empty rectangle is reported when the element is missing or the
						// control is being torn down.
						if (control != null && false == control.IsDisposed && false == control.Disposing)
						{
							return control.RectangleToScreen(root.Rect);
						}
						else
						{
							return Rectangle.Empty;
						}
	
					}
				}
			}

			/// <summary>
			/// Provides the accessible object for the memory indicator.
			/// </summary>
			protected class MemoryIndicatorAccessibleObject : Infragistics.Win.AccessibleObjectWrapper
			{
				private UltraCalculator calculator;

				/// <summary>
				/// Initializes a new instance of the <see cref="MemoryIndicatorAccessibleObject"/> class.
				/// </summary>
				/// <param name="calculator"></param>
				public MemoryIndicatorAccessibleObject(UltraCalculator calculator)
				{
					this.calculator = calculator;
				}

				/// <summary>
				/// The control used for marshalling events
				/// </summary>
				/// <returns>The control to use for marshalling</returns>
				protected override Control GetMarshallingControl()
				{
					return this.calculator;
				}

				/// <summary>
				/// Gets the name of the object. 
				/// </summary>
				public override string Name
				{
					get
					{
						string value = base.Name;

						if (null == value)
							value = this.calculator.MemoryDisplayText;

						return value;
					}
					set
					{
						base.Name = value;
					}
				}

				/// <summary>
				/// Gets the object's parent.
				/// </summary>
				public override AccessibleObject Parent
				{
					get
					{
						return this.calculator.AccessibilityObject;
					}
				}

				/// <summary>
				/// Gets this object's role.
				/// </summary>
				public override AccessibleRole Role
				{
					get { return AccessibleRole.StaticText; }
				}

				/// <summary>
				/// Gets the state of this object.
				/// </summary>
				public override AccessibleStates State
				{
					get { return AccessibleStates.ReadOnly; }
				}

				/// <summary>
				/// Navigates to another accessible object. 
				/// </summary>
				/// <param name="navdir">One of the AccessibleNavigation values.</param>
				public override AccessibleObject Navigate(AccessibleNavigation navdir)
				{
					return this.calculator.NavigateChildren(navdir, this.AccessibleObject);
				}

				/// <summary>
				/// Gets the location of the accessible object.
				/// </summary>
				public override System.Drawing.Rectangle Bounds
				{
					get
					{
						UIElement root = this.calculator.UIElement;
						UIElement memoryIndicatorElement = null;

						if (root != null)
						{
							// get the text element and ensure it isn't the edit area
							foreach (UIElement child in root.ChildElements)
							{
								if (child is TextUIElement &&
									!(child is CalculatorTextUIElement))
									memoryIndicatorElement = child;
							}
						}

						Control control = root == null ? null : root.Control;

						if (control != null && false == control.IsDisposed && false == control.Disposing)
						{
							return control.RectangleToScreen(memoryIndicatorElement.Rect);
						}
						else
						{
							return Rectangle.Empty;
						}
	
					}
				}
			}
			#endregion //Inner Class

			#region Accessibility
		
			#region CreateMemoryIndicatorAccessibilityInstance

			/// <summary>
			/// Returns the memory indicator accessibility object being used.
			/// </summary>
			protected virtual AccessibleObject CreateMemoryIndicatorAccessibilityInstance()
			{
				return new UltraCalculator.MemoryIndicatorAccessibleObject(this).AccessibleObject;
			}
			#endregion //CreateMemoryIndicatorAccessibilityInstance

			#region CreateEditAreaAccessibilityInstance

			/// <summary>
			/// Returns the edit area accessibility object being used.
			/// </summary>
			protected virtual AccessibleObject CreateEditAreaAccessibilityInstance()
			{
				return new UltraCalculator.EditAreaAccessibleObject(this).AccessibleObject;
			}
			#endregion //CreateEditAreaAccessibilityInstance

			#region MemoryIndicatorAccessibilityObject

			// Another object, memory indicator is created.
			//
			private AccessibleObject memIndicatorAccessibleObject;

			/// <summary>
			/// Returns the memory indicator accessibility object being used.
			/// </summary>
			[Browsable(false), 
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public AccessibleObject MemoryIndicatorAccessibilityObject
			{
				get
				{
					// Accessible objects are created once and reused. NavigateChildren compares
					// children by reference against these instances.
					if (null == this.memIndicatorAccessibleObject)
						this.memIndicatorAccessibleObject = this.CreateMemoryIndicatorAccessibilityInstance();

					return this.memIndicatorAccessibleObject;

				}
			}

			/// <summary>
			/// Returns the edit area accessibility object being used.
			/// </summary>
			private AccessibleObject editAreaAccessibleObject;

			/// <summary>
			/// Returns the edit area accessibility object being used.
			/// </summary>
			[Browsable(false), 
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
			public AccessibleObject EditAreaAccessibilityObject
			{
				get
				{
					if (null == this.editAreaAccessibleObject)
						this.editAreaAccessibleObject = this.CreateEditAreaAccessibilityInstance();

					return this.editAreaAccessibleObject;
				}
			}
			#endregion // MemoryIndicatorAccessibilityObject 

			#region NavigateChildren

			// Defines the layout of each row and column in the new
			// calculator
			// rows  - the rows of the calculator
			// cols  - the columns of the calculator
			// item  - the button id
			// value - -1 for EmptySpace, -2 for Memory Indicator, and
			//	       -3 for EditArea, otherwise the index of the calculator
			//         button collection item.
			//
			private static readonly int[,] BasicButtonLayout = 
				new int[,] 
				{	{ EditAreaIndex, EditAreaIndex, EditAreaIndex, EditAreaIndex, EditAreaIndex, EditAreaIndex, EditAreaIndex, EditAreaIndex },
					{ EmptySpaceIndex		, EmptySpaceIndex, MemoryIndicatorIndex, BasicBackspaceButton, BasicBackspaceButton, BasicClearEntryButton, BasicClearEntryButton, BasicClearButton },
					{ 24	, 28, 0,  4,  8,  12, 16, 20 },
					{ 25	, 29, 1,  5,  9,  13, 17, 21 },
					{ 26	, 30, 2,  6, 10,  14, 18, 22 },
					{ 27	, 31, 3,  7, 11,  15, 19, 23 }};
			// Indexes			CLN1 CLN2 CLN3           CLN4			CLN5				CLN6			 CLN7			   CLN8

			/// <summary>
			/// Each time one of the navigation methods of the UltraCalculatorAccessibleObject member is accessed.
			/// </summary>
			/// <param name="direction">The direction of the navigation that has been requested.</param>
			/// <param name="child">The object that navigation was requested from.</param>
			/// <returns>The object that has focus. This should be the passed child button if no navigation occurred.</returns>
			internal AccessibleObject NavigateChildren(AccessibleNavigation direction, object child)
			{
				// Maps the requested direction to a neighbour in BasicButtonLayout. The child may
				// be the memory indicator, the edit area, a CalculatorButton, or a button's
				// accessible object. The result is null when the child is not in the layout, the
				// move leaves the grid, the direction is not one of the six handled, or nothing
				// new is reached.
				int childIndex;
				CalculatorButton childButton;

				if ( child == this.MemoryIndicatorAccessibilityObject )
				{
					childIndex = MemoryIndicatorIndex;
				}
				else if ( child == this.EditAreaAccessibilityObject )
				{
					childIndex = EditAreaIndex;
				}
				else
				{
					childButton = child as CalculatorButton;

					// Navigation requests arrive from button accessible objects, so the owning
					// button is taken from them.
					if ( null == childButton && child is CalculatorButton.CalculatorButtonAccessibleObject )
						childButton= ((CalculatorButton.CalculatorButtonAccessibleObject )child).Button;

					if ( null == childButton )
						return null;

					childIndex = this.Buttons.IndexOf( childButton );

					if ( childIndex < 0 )
						return null;
				}

				// rows is 6 and cols is 8 for the layout above. Here x is always a row index and y
				// a column index, whatever the loop variable names say.
				int rows = BasicButtonLayout.GetUpperBound(0) + 1;
				int cols = BasicButtonLayout.GetUpperBound(1) + 1;

				int x = -1;
				int y = -1;

				// find the location of the item
				for (int column = 0; column < rows; column++)
				{
					for (int row = 0; row < cols; row++)
					{
						if (BasicButtonLayout[column,row] == childIndex)
						{
							x = column;
							y = row;
							break;
						}              
					}

					if (x != -1) // we found it, no need to continue
						break;
				}

				// A button index that appears nowhere in the layout is not navigable. This applies
				// to any button added after index 34.
				if (x == -1) // element isn't supported for navigation, return null
					return null;

				// The start cell is kept so a move that ends where it began is reported as no
				// navigation.
				int id; // will hold the new item id
				int previousX = x;
				int previousY = y;

				// store where we initially started, so we know when something
				// goes awry or doesn't navigate.
				do
				{
					switch(direction)
					{
						case AccessibleNavigation.Up:
							x--;
							break;
						case AccessibleNavigation.Left:
							y--;
							break;
						case AccessibleNavigation.Down:
							x++;
							break;
						case AccessibleNavigation.Right:
							y++;
							break;
						case AccessibleNavigation.Previous: // spec: go one back, from bottom-right right to top-left
						case AccessibleNavigation.Next: // spec: go one forward, from top-left to bottom-right, not being able to equal the initial state
							// Next and Previous treat the grid as one row-major sequence. For
							// example, Next from row 2, column 7 (button 20) gives 2*8+7+1 = 24,
							// which is row 3, column 0 (button 25).
							int increment = 1;
							if (direction == AccessibleNavigation.Previous)
								increment = -1;

							int yInverse = y + x * cols;
							// Previous from row 0, column 0 gives -1. Integer division makes x 0
							// and the remainder makes y -1, so the bounds check returns null.
							yInverse += increment; // add one forward since we start at the element before notification

							x = yInverse / cols;
							y = yInverse % cols;
							break;
						default:
							return null;
					}

					// Any step off the grid ends navigation with null; it does not wrap around.
					if (x < 0 || y < 0 || x >= rows || y >= cols)
						return null;

					if (previousX == x && previousY == y) // no navigation, return null
						return null;

					// Stepping horizontally within the shared backspace or clear-entry cells
					// returns the same id, so the loop continues to the next distinct id.
					id = BasicButtonLayout[x,y];

					// edge cases: an empty space leads down to the memory indicator
					// and up to the edit area
					if (id == EmptySpaceIndex)
					{
						if (direction == AccessibleNavigation.Down)
							return this.MemoryIndicatorAccessibilityObject;
						else if (direction == AccessibleNavigation.Up)
							return this.EditAreaAccessibilityObject;
					}
				}
				while ( id == childIndex || id == EmptySpaceIndex );

				if ( id == MemoryIndicatorIndex )
					return this.MemoryIndicatorAccessibilityObject;

				if ( id == EditAreaIndex )
					return this.EditAreaAccessibilityObject;

				// Layout values above the current button count give null, so a shortened Buttons
				// collection cannot index out of range here.
				if (id > -1 && id < this.Buttons.Count)
					return this.Buttons[id].AccessibilityObject;
				else
					return null;
			}

			#endregion// NavigateChildren 

			/// <summary>
			/// Creates the accessible object for the control.
			/// </summary>
			protected override AccessibleObject CreateAccessibilityInstance ( )
			{
				return new UltraCalculatorAccessibleObject( this );
			}
			#endregion //Accessibility

			#region IProcessKeys Members
		
			#region OnKeyDown ( Override )

			/// <summary>
			/// Gives an opportunity to derived classes to capture key down. Fires KeyDown event
			/// if 'Handled' flag is reset in this method.
			/// </summary>
			/// <param name="e">Event data</param>
			protected override void OnKeyDown(KeyEventArgs e)
			{
				// The base call runs first so that KeyDown subscribers can set Handled and keep
				// the key from pushing a button.
				base.OnKeyDown (e);

				if (e.Handled)
					return;	
		
				e.Handled = this.ProcessKeyDown( e.KeyData );
			}

			#endregion //OnKeyDown ( Override )	
	
			#region ProcessKeyDown

			internal bool ProcessKeyDown( Keys keyData )
			{
				// The first button in collection order whose primary or alternate key matches
				// wins. Binding one key to two buttons only ever reaches the earlier one.
				for (int loop = 0; loop < this.Buttons.Count; loop++)
				{
					if (keyData == this.Buttons[loop].KeyCode)
					{
						this.PushButton(this.Buttons[loop]);	
						return true;
					}
					else if ( keyData == this.Buttons[loop].KeyCodeAlternate )
					{
						this.PushButton(this.Buttons[loop]);	
						return true;
					}
				}

				return false;
			}
			#endregion // ProcessKeyDown	

			#endregion // IProcessKeys Members

			#region Implements of IUltraLicensedComponent

			/// <summary>
			/// Gets the license.
			/// </summary>
			Infragistics.Shared.UltraLicense IUltraLicensedComponent.License
			{
				// This is null when the license file was not found during construction, and always
				// null when the control was built for the drop-down.
				get { return this.license; }
			}

			#endregion // Implements of IUltraLicensedComponent
		}
	}
}
