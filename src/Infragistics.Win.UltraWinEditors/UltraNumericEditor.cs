using System;
using System.ComponentModel.Design;
using System.ComponentModel;
using System.Drawing;
using Infragistics.Win;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Runtime.InteropServices;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinEditors
{
	/// <summary>
	/// the Numeric Editor.
	/// </summary>
	[ LicenseProvider(typeof(Infragistics.Shared.UltraLicenseProvider)) ]
	[ DesignerAttribute(typeof(Infragistics.Win.UltraWinEditors.UltraNumericEditorDesigner), typeof(IDesigner)) ]
	[ DefaultProperty("Value") ]
	[ ToolboxItem(true) ]
	[ ToolboxBitmap(typeof(UltraNumericEditor)) ]
	[DefaultEvent("ValueChanged")]
	[UltraLicense("UltraNumericEditor")]
	public class UltraNumericEditor : Infragistics.Win.UltraWinEditors.UltraNumericEditorBase, IUltraLicensedComponent
	{
		#region Private Variables
		/// <summary>
		/// These defaults are what the Reset methods restore and what the ShouldSerialize methods
		/// compare against.
		/// </summary>
		private const NumericType defaultNumericType = NumericType.Integer;
		private const int defaultMinValue = int.MinValue;
		private const int defaultMaxValue = int.MaxValue;
		private const int defaultValue = 0;
		private const bool defaultNullable = false;

		private UltraLicense license = null;
		private NumericType numericType = NumericType.Integer;

		protected object controlMinValue = defaultMinValue;
		protected object controlMaxValue = defaultMaxValue;

		private bool nullable = defaultNullable;
		private string nullText = string.Empty;
		#endregion //Private Variables

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="UltraNumericEditor"/> class.
		/// </summary>
		public UltraNumericEditor() : base()
		{
			// The following initializes the licensing as a Control.
			//
			try
			{
				// If the license file cannot be found, the exception is swallowed and license
				// stays null. The control is still constructed.
				this.license = System.ComponentModel.LicenseManager.Validate(typeof(UltraNumericEditor), this) as UltraLicense;
			}
			catch ( System.IO.FileNotFoundException )
			{
			}
		}

		#endregion Constructors	

		#region PUBLIC CONTROL PROPERTIES
        #region NumericType
            /// <summary>
            /// This property determines whether the UltraNumericEditor will allow Integers or Double values only.
            /// </summary>
            /// <remarks>
            /// <p class="body">If <b>NumericType</b> is set to UltraNumericEditor.NumericType.Integer, the control will only allow Integer values to be entered.</p> 
            /// <p class="body">If it is set to UltraNumericEditor.NumericType.Double, the control will allow Double values (i.e. values with decimal points), to be entered. 
            /// In this case, the UltraNumericEditor.<see cref= "UltraNumericEditorBase.MaskInput"/> property is used to determine how many decimal points will be 
            /// allowed.</p> 
            /// <p class="body">Note: The UltraNumericEditor.<see cref= "UltraNumericEditorBase.MaskInput"/> property is of higher precedence than this property. i.e. If the <b>MaskInput</b> property applies to Integer values, the 
			/// <b>NumericType</b> property cannot be set to UltraNumericEditor.NumericType.Double. Use of an inappropriate <b>MaskInput</b> property results in an 
			/// exception.</p>
			/// </remarks>
			[ LocalizedDescription("LD_UltraNumericEditor_P_NumericType") ]
			[ LocalizedCategory("LC_Behavior") ]
			public NumericType NumericType
			{
				get
				{
					return this.numericType;
				}
				set
				{
					if ( this.numericType != value )
					{
						// The mask is only checked against the new type after initialization. This
						// way designer code can set NumericType and MaskInput in either order.
						if ( !this.IsInitializing && this.MaskInput != null && this.MaskInput.Length > 0 )
						{
							Type dataType = typeof(int);
							// Only Double maps to double; any other NumericType is checked as int.
							if (value == NumericType.Double)
								dataType = typeof(double);

							if (!Infragistics.Win.EditorWithMask.IsMaskValidForDataType(dataType, this.MaskInput, this.FormatProvider as System.Globalization.CultureInfo))
								throw new ArgumentException( SR.GetString("LER_UltraNumericEditor_NumericType_Exception") );
						}

						// The field is only assigned after the mask check passes. A rejected type
						// leaves the old one in place.
						this.numericType = value;

						// Refresh display
						//
						this.mainElement.DirtyChildElements();

						this.NotifyPropChange( PropertyID.NumericType );
					}
				}
			}

			#endregion NumericType
			#region MaskInput

			/// <summary>
			/// This property determines how the UltraNumericEditor will display numbers, and how many characters will be allowed to form a part
			/// of the number.
			/// </summary>
			/// <remarks>
			/// The mask must be valid for the data type selected by the <see cref= "UltraNumericEditor.NumericType"/> property; otherwise an exception is thrown.
			/// Setting the property to null or an empty string resets it.
			/// </remarks>
			[ LocalizedDescription("LD_UltraNumericEditorBase_P_MaskInput") ]
			[ LocalizedCategory("LC_Behavior") ]
			public override string MaskInput
			{
				get
				{
					return base.MaskInput;
				}
				set
				{
					// Null and empty both mean "no mask" and go through ResetMaskInput rather than
					// being stored.
					if ( value == null || value.Length == 0 )
					{
						this.ResetMaskInput();
						return;
					}

					// As with NumericType, the mask is not validated during initialization, so it
					// may be set before the type it depends on.
					if ( !this.IsInitializing )
					{
						Type dataType = typeof(int);
						if (this.NumericType == NumericType.Double)
							dataType = typeof(double);

						if (!Infragistics.Win.EditorWithMask.IsMaskValidForDataType(dataType, value, this.FormatProvider as System.Globalization.CultureInfo))
						{
							throw new ArgumentException( SR.GetString("LER_UltraNumericEditor_MaskInput_Exception") ); 
						}
					}

					base.MaskInput = value;
				}
			}

			#endregion MaskInput
			#region Value

			/// <summary>
			/// The data that gets checked into and out of the UltraNumericEditor.
			/// </summary>
			[ Bindable(true) ]
			[ LocalizedCategory("LC_Data") ]
			[ LocalizedDescription("LD_UltraNumericEditor_P_Value") ]
			[ TypeConverter(typeof(StringConverter)) ]
			public object Value
			{
				get 
				{ 
					return this.editorValue;
				}
				set
				{
					// If it is in edit mode then just pass the value to the editor
					if ( this.Editor.IsInEditMode )
					{
						// if we're processing a change from the editor - don't update it
						if ( !this.isProcessingEditorValueChanged )
						{
							this.Editor.Value = value;
						}

						this.editorValue = value;

						return;
					}

					// exit if value is same
					if ( value != editorValue )
					{
						// Strings are turned into numbers before the range check, so "12" is
						// compared as 12 and not as text.
						if ( value is string )
						{
							// An empty string becomes null only when Nullable is true. Otherwise
							// it is passed to the numeric conversion like any other string.
							if ( (string)value == string.Empty && this.Nullable )
							{
								value = null;
							}
							else
							{
								object o;

								if ( this.ConvertStringToNumericValue( (string)value, out o ) )
								{
									value = o;
								}
								else
								{
									throw new InvalidCastException( SR.GetString("LER_Exception_1", value.GetType().ToString() ) );
								}
							}
						}

						// Null and DBNull always pass this check (see IsValueWithinMinMaxRange).
						// The value is only stored after the check passes.
						if(!this.IsValueWithinMinMaxRange(value))
							throw new Exception(SR.GetString("LE_V2_Exception_4"));

						this.editorValue = value;

						// ValueChanged is raised only for changes made outside edit mode.
						if ( !this.Editor.IsInEditMode )
							this.FireValueChanged( new EventArgs() );
						else
						{
							if ( !this.isProcessingEditorValueChanged )
								this.Editor.Value = this.editorValue;
						}

                        // Rebuilds and re-verifies the child elements so the new value is drawn.
                        // UIElement may be null before the control has been created.
                        if (this.UIElement != null)
                        {
                            this.UIElement.DirtyChildElements(true);
                            this.UIElement.VerifyChildElements(true);
                        }

						this.NotifyPropChange( PropertyID.Value );
					}
				}
			}

			#endregion Value
			#region MinValue	

			/// <summary>
			/// The smallest acceptable input value for the UltraNumericEditor.
			/// </summary>
			[ LocalizedCategory("LC_Behavior") ]
			[ LocalizedDescription("LD_UltraNumericEditor_P_MinValue") ]
			[ TypeConverter(typeof(StringConverter)) ]
			public object MinValue
			{
				get{ return this.controlMinValue; }
				set
				{
					if ( value != this.controlMinValue )
					{
						// A string limit is converted with the same rules as Value. With
						// NumericType Integer, "10.7" is stored as 11.
						if ( value is string )
						{
							object o;

							if ( this.ConvertStringToNumericValue( (string) value, out o ) )
							{
								value = o;
							}
							else
							{
								throw new InvalidCastException( SR.GetString("LER_Exception_2", value.GetType().ToString() ) );
							}
						}

						// Changing a limit does not re-check the current Value against it.
						this.controlMinValue = value;

						this.NotifyPropChange( PropertyID.MinValue );
					}
				}
			}
			#endregion MinValue
			#region MaxValue

			/// <summary>
			/// The greatest acceptable input value for the UltraNumericEditor.
			/// </summary>
			[ TypeConverter(typeof(StringConverter)) ]
			[ LocalizedCategory("LC_Behavior") ]
			[ LocalizedDescription("LD_UltraNumericEditor_P_MaxValue") ]
			public object MaxValue
			{
				get
				{ 
					return this.controlMaxValue;
				}
				set
				{
					if ( value != this.controlMaxValue )
					{
						// Same conversion rules as MinValue.
						if ( value is string )
						{
							object o;

							if ( this.ConvertStringToNumericValue( (string) value, out o ) )
							{
								value = o;
							}
							else
							{
								throw new InvalidCastException( SR.GetString("LER_Exception_3", value.GetType().ToString() ) );
							}
						}

						// Changing a limit does not re-check the current Value against it.
						this.controlMaxValue = value;

						this.NotifyPropChange( PropertyID.MaxValue );
					}
				}
			}
			#endregion MaxValue
			#region Nullable

			/// <summary>
			/// Determines whether the UltraNumericEditor can display data representing a null.
			/// </summary>
			[ LocalizedDescription("LD_UltraNumericEditor_P_Nullable") ]
			[ LocalizedCategory("LC_Behavior") ]
			[ RefreshProperties( RefreshProperties.Repaint ) ]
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

						// Turning Nullable off replaces a null or DBNull value, because the editor
						// may no longer hold an empty value.
						if ( ! this.nullable )
						{
							if ( this.editorValue == null || this.editorValue == System.DBNull.Value )
							{
								// Zero is used if it lies within the limits; otherwise MinValue is
								// used. For example, with MinValue 5 and MaxValue 10 the value
								// becomes 5.
								if ( this.IsValueWithinMinMaxRange(0) )
									this.Value = 0;
								else
									this.Value = this.MinValue;
							}
						}

						// Refresh display
						//
						this.mainElement.DirtyChildElements( true );

						this.NotifyPropChange( PropertyID.Nullable );
					}
				}
			}

			#endregion Nullable
			#region NullText

			/// <summary>
			/// The text that is displayed for null values. For example, you may want to display the string of (NULL) as a null value.
			/// </summary>
			[ LocalizedDescription("LD_UltraNumericEditor_P_NullText") ]
			[ LocalizedCategory("LC_Appearance") ]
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
						// The new text is stored and announced, but no redraw is requested here.
						this.nullText = value;

						this.NotifyPropChange( PropertyID.NullText );
					}
				}
			}

			#endregion NullText

        #endregion PUBLIC CONTROL PROPERTIES

		#region RESET METHODS

		/// <summary>
		/// Resets NumericType to its default value. 
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Advanced) ]
		public void ResetNumericType()
		{
			// Reset methods write the field directly. They skip the mask check, the range check
			// and NotifyPropChange.
			this.numericType = NumericType.Integer;

			// Refresh display
			//
			this.mainElement.DirtyChildElements();
		}

		/// <summary>
		/// Resets Value to its default value. 
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Advanced) ]
		public void ResetValue()
		{
			// Sets 0 without checking it against MinValue or MaxValue, and raises no ValueChanged.
			this.editorValue = defaultValue;

			// Refresh display
			//
			this.mainElement.DirtyChildElements();
		}


		/// <summary>
		/// Resets MinValue to its default value. 
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Advanced) ]
		public void ResetMinValue()
		{
			this.controlMinValue = defaultMinValue;

			// Refresh display
			//
			this.mainElement.DirtyChildElements();
		}

		/// <summary>
		/// Resets MaxValue to its default value. 
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Advanced) ]
		public void ResetMaxValue()
		{
			this.controlMaxValue = defaultMaxValue;

			// Refresh display
			//
			this.mainElement.DirtyChildElements();
		}

		/// <summary>
		/// Resets Nullable to its default value. 
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Advanced) ]
		public void ResetNullable()
		{
			this.nullable = defaultNullable;

			// Refresh display
			//
			this.mainElement.DirtyChildElements();
		}

		/// <summary>
		/// Resets NullText to its default value. 
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Advanced) ]
		public void ResetNullText()
		{
			this.nullText = string.Empty;

			// Refresh display
			//
			this.mainElement.DirtyChildElements();
		}
		#endregion RESET METHODS

		#region SERIALIZATION
		
		/// <summary>
		/// Returns true if the <see cref="NumericType"/> property should be persisted in code gen.
		/// </summary>
		protected bool ShouldSerializeNumericType()
		{
			return ( this.numericType != NumericType.Integer );
		}

		/// <summary>
		/// Returns true if Value should be persisted in code gen.
		/// </summary>
		/// <returns>bool</returns>
		protected bool ShouldSerializeValue()
		{
			// If editorValue is null, it should be serialized.
			if ( this.editorValue == null || this.editorValue == System.DBNull.Value )
				return true;

			double currentValue;

			// The value is converted to double before it is compared with the default. The
			// FormatProvider is used when the value is a string.
			currentValue = Convert.ToDouble( this.editorValue, this.FormatProvider ); 
		
			if ( this.NumericType == NumericType.Integer )
			{
				return ( currentValue != defaultValue );
			}
			else if ( this.NumericType == NumericType.Double )
			{
				double convertedDefaultValue;

				convertedDefaultValue = Convert.ToDouble( defaultValue, this.FormatProvider ); 

				return ( currentValue != convertedDefaultValue );
			}

			return true;
		}

		/// <summary>
		/// Returns true if the MinValue property should be persisted in code gen.
		/// </summary>
		protected bool ShouldSerializeMinValue()
		{
			double currentValue;

			currentValue = Convert.ToDouble( this.controlMinValue, this.FormatProvider ); 

			if ( this.NumericType == NumericType.Integer )
			{
				return ( currentValue != defaultMinValue );
			}
			else if ( this.NumericType == NumericType.Double )
			{
				double defaultValue;

				defaultValue = Convert.ToDouble( defaultMinValue, this.FormatProvider ); 

				return ( currentValue != defaultValue );
			}

			return true;
		}

		/// <summary>
		/// Returns true if the MaxValue property should be persisted in code gen.
		/// </summary>
		protected bool ShouldSerializeMaxValue()
		{
			double currentValue;

			currentValue = Convert.ToDouble( this.controlMaxValue, this.FormatProvider ); 

			if ( this.NumericType == NumericType.Integer )
			{
				return ( currentValue != defaultMaxValue );
			}
			else if ( this.NumericType == NumericType.Double )
			{
				double defaultValue;

				defaultValue = Convert.ToDouble( defaultMaxValue, this.FormatProvider ); 

				return ( currentValue != defaultValue );
			}

			return true;
		}

		

		/// <summary>
		/// Returns true if the NullText property should be persisted in code gen.
		/// </summary>
		protected bool ShouldSerializeNullText()
		{
			// Only a non-empty NullText is persisted.
			return ( this.nullText != string.Empty );
		}
		#endregion SERIALIZATION

		#region INTERNAL METHODS AND PROPERTIES

		protected internal override bool ConvertStringToNumericValue( string stringVal, out object objectValue )
		{
			// The FormatProvider controls parsing, such as the decimal separator. Without one, the
			// current culture is used.
			if(this.FormatProvider != null)
			{
				// Text is always parsed as a double first. Text that cannot be parsed throws from
				// double.Parse instead of returning false.
				objectValue = double.Parse(stringVal, this.FormatProvider);
			}
			else
			{
				objectValue = double.Parse(stringVal);
			}

			if ( objectValue == null )
				return false;

			// For Integer, the double is converted to int, which rounds to the nearest even
			// number: 2.5 becomes 2 and 3.5 becomes 4. Values outside the int range throw
			// OverflowException.
			if ( this.NumericType == NumericType.Integer )
			{					
				objectValue = Convert.ChangeType( objectValue, typeof(int) ); 
			}

			if ( objectValue == null )
				return false;

			return true;
		}

		protected internal override bool IsValueWithinMinMaxRange(object val)
		{
			//a null value is always acceptable
			if(val == null || val == System.DBNull.Value)
				return true;

			//if a datafilter is specified and the value is not an int or a double,
			//accept the value as it is.
			if (this.DataFilter != null)
				if(val.GetType() != typeof(System.Int32) && val.GetType() != typeof(System.Double))
				return true;


			// The limits and the value are all compared as doubles. This lets int limits apply to
			// double values, for example 2.5 against MinValue 3 fails.
			double min = (double)Convert.ToDouble(this.InternalMinValue, this.FormatProvider);
			double max = (double)Convert.ToDouble(this.InternalMaxValue, this.FormatProvider);
			double ourValue = (double)Convert.ToDouble(val, this.FormatProvider);

			IComparable minIC = min as IComparable;
			IComparable maxIC = max as IComparable;
			IComparable ourIC = ourValue as IComparable;

			// A boxed double is never null, so this branch does not return in practice. Both
			// bounds are always applied.
			if(minIC == null && maxIC == null)
				return true;

			if(ourIC.CompareTo(minIC) >= 0 && ourIC.CompareTo(maxIC) <= 0)
				return true;

			return false; 

		}

		/// <summary>
		/// This method creates a NumericEditorOwner.
		/// </summary>
		protected internal override void CreateEmbeddableEditorOwner()
		{
			this.embeddableOwner = new NumericEditorOwner( this );
		}

		/// <summary>
		/// If either argument is not IComparable, the two are reported as equal (0).
		/// </summary>
		internal int CompareValues(object arg1, object arg2)
		{
			IComparable obj1 = arg1 as IComparable;
			IComparable obj2 = arg2 as IComparable;

			if (obj1 == null || obj2 == null)
				return 0;

			return obj1.CompareTo(obj2);
		}

		#region PROPERTIES
		protected internal override NumericEditorOwnerBase Owner
		{
			get
			{
				// The owner is created lazily, so Owner is usable even before
				// CreateEmbeddableEditorOwner runs.
				if (embeddableOwner == null)
				{
					this.embeddableOwner = new NumericEditorOwner( this );
				}
				return (NumericEditorOwnerBase)this.embeddableOwner;
			}
		}

		/// <summary>
		/// Goes through the public Value setter, so base-class writes get the same conversion and
		/// range check.
		/// </summary>
		protected internal override object InternalValue
		{
			get { return this.Value; }
			set { this.Value = value; } 
		}

		protected internal override object InternalMinValue
		{
			get	{ return this.MinValue;	}
		}

		protected internal override object InternalMaxValue
		{
			get { return this.MaxValue;	 }
		}
		#endregion PROPERTIES
		#endregion PRIVATE METHODS AND PROPERTIES

		#region About

		/// <summary>
		/// Opens the about box if in design mode
		/// </summary>
		[ EditorAttribute(typeof(AboutDialogEditor), typeof(System.Drawing.Design.UITypeEditor)) ]
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) ]
		[ ParenthesizePropertyName(true) ]
		[ LocalizedDescription("LD_UltraNumericEditor_P_About") ]
		[ LocalizedCategory("LC_Design")]
		[ DesignOnly(true) ]
		public object About { get{ return null; } }

		#endregion About

		#region	Licensing

		UltraLicense IUltraLicensedComponent.License 
		{ 
			get { return this.license; } 
		}

		#endregion Licensing

		protected internal override bool GetNullable()
		{
			return this.Nullable;
		}

		protected internal override string GetNullText()
		{
			return this.NullText;
		}

		protected internal override object GetValue()
		{
			return this.Value;
		}
	}

	#region NumericEditorOwner
	
	/// <summary>
	/// Implementation of the owner for our NumericEditor
	/// </summary>
	public class NumericEditorOwner : NumericEditorOwnerBase
	{

		public NumericEditorOwner( UltraNumericEditor control ): base( control )
		{
			// A null control is rejected, so GetDataType and the other owner methods can use
			// control.
			if( control == null )
				throw new ArgumentException(SR.GetString("LE_V2_Exception_3"));

			this.control = control;									
		}

		public override Type GetDataType(object ownerContext)
		{
			UltraNumericEditor editor = this.control as UltraNumericEditor;

			if ( editor.NumericType == NumericType.Integer )
				return typeof( int );
			
			if ( editor.NumericType == NumericType.Double )
				return typeof(double);

			// Any NumericType other than Integer or Double is reported as int.
			return typeof ( int );
		}


			/// <summary>
			/// Provides the editor with an <see cref="System.Windows.Forms.ImageList"/> to be displayed.
			/// </summary>
			/// <param name="ownerContext">Owner context object</param>
			/// <returns>An ImageList to be displayed.</returns>
			public override ImageList GetImageList(object ownerContext)
			{
				return this.control.ImageList;
			}	
		
		
		/// <summary>
		/// Determines if the editor is allowed to be nullable
		/// </summary>
		/// <param name="ownerContext">Owner context object</param>
		/// <returns>true if the numeric editor will allow null input</returns>
		public override bool IsNullable(object ownerContext)
		{
			UltraNumericEditor nullableEditor = this.control as UltraNumericEditor;

			// Controls other than UltraNumericEditor fall back to the base behaviour.
			if (nullableEditor == null)
				return base.IsNullable (ownerContext);

			return nullableEditor.Nullable;
		}

		/// <summary>
		/// Gets the nulltext that should be displayed in the editor
		/// </summary>
		/// <param name="ownerContext">Owner context object</param>
		/// <param name="nullText">The text displayed for null values</param>
		/// <returns>true if nulltext is supported</returns>
		public override bool GetNullText(object ownerContext, out string nullText)
		{
			UltraNumericEditor nullableEditor = this.control as UltraNumericEditor;

			if (nullableEditor == null)
				return base.GetNullText(ownerContext, out nullText);

			nullText = nullableEditor.NullText;

			// Returning true tells the editor that null text is supported. The text may be empty.
			return true;
		}
	}
	#endregion NumericEditorOwner

	#region UltraNumericEditorUIElement
	/// <summary>
	/// Base class for the NumericEditor.
	/// </summary>
	public class UltraNumericEditorUIElement : ControlUIElementBase
	{
		bool mouseOver = false;

		/// <summary>
		/// Initializes a new <see cref="UltraNumericEditorUIElement"/>
		/// </summary>
		/// <param name="ultraNumericEditor">New UltraNumericEditor</param>
		public UltraNumericEditorUIElement( UltraNumericEditorBase ultraNumericEditor ) : base( ultraNumericEditor, ultraNumericEditor )
		{
		}

		/// <summary>
		/// Positions child elements.
		/// </summary>
		protected override void PositionChildElements()
		{
			UltraNumericEditorBase editor = this.Control as UltraNumericEditorBase;

			// The spin button style is reset before layout so that the resolved style is current
			// when the element is built.
			editor.ResetEditorSpinButtonDisplayStyle();

			// The old collection is kept so the existing editor element can be extracted from it
			// and reused, instead of being recreated on every layout.
			UIElementsCollection oldElements = this.childElementsCollection;

			// we need to setting the the childElementsCollection
			// to null before calling GetEmbeddableElement( we might
			// need to re-set the childElementsCollection )
			//
			if ( this.childElementsCollection != null )
				this.childElementsCollection = null;

			// get existing editor element
			EditorWithMaskEmbeddableUIElement editorElement = 
				(EditorWithMaskEmbeddableUIElement)UIElement.ExtractExistingElement( oldElements, 
				typeof(EditorWithMaskEmbeddableUIElement), true );

			// get the editor element
			EditorWithMaskEmbeddableUIElement embeddableUIElement = editor.Editor.GetEmbeddableElement( this, editor.Owner, editor, true, false, true, editorElement ) as EditorWithMaskEmbeddableUIElement;

			// The editor element fills the area inside the borders.
			embeddableUIElement.Rect = this.RectInsideBorders;

			this.ChildElements.Add( embeddableUIElement );	
		}

		/// <summary>
		/// Initialize data for the UIElement's appearance
		/// </summary>
		/// <param name="appearance">The appearance object to set properties on</param>
		/// <param name="requestedProps">The specific appearance properties being requested for initialization</param>
		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			UltraNumericEditorBase editor = (UltraNumericEditorBase)this.Control;

			// set the Context appearance properties
			editor.ResolveAppearance( ref appearance, ref requestedProps );
		}

		/// <summary>
		/// Called before mouse is pressed down on this element
		/// </summary>
		protected override bool OnPreMouseDown(ref MouseMessageInfo msgInfo)
		{
			
			UltraNumericEditorBase editor = this.Control as UltraNumericEditorBase;
			
			EditorWithMaskEmbeddableUIElement embeddableEditorElement = this.GetDescendant( typeof( EditorWithMaskEmbeddableUIElement) )  as EditorWithMaskEmbeddableUIElement;

			// A mouse down outside edit mode enters edit mode first, then notifies the owner, and
			// then focuses the control.
			if ( embeddableEditorElement != null && embeddableEditorElement.Editor.IsInEditMode == false )
			{
				embeddableEditorElement.Editor.EnterEditMode( embeddableEditorElement );
				embeddableEditorElement.Owner.OnEnterEditor( embeddableEditorElement.Editor );
				editor.Focus();
			}
			
			// Returning false lets normal mouse-down processing continue.
			return false;
		}

		/// <summary>
		/// Invoked when the mouse cursor enters the element's hot region. The mouse is currently captured when this method is called.
		/// </summary>
		protected override void OnMouseEnter()
		{
			UltraNumericEditorBase editor = this.Control as UltraNumericEditorBase;
			
			// The hover flag is set before the redraw so that child layout sees the new state.
			this.mouseOver = true;

			// A redraw is only needed when spin button visibility depends on hovering, or when the
			// control is always in edit mode.
			if ( editor.SpinButtonDisplayStyle == ButtonDisplayStyle.OnMouseEnter || editor.AlwaysInEditMode == true )
				this.DirtyChildElements();

			base.OnMouseEnter();
		}

		/// <summary>
		/// Invoked when the mouse cursor leaves the element's hot region. The mouse is currently captured when this method is called.
		/// </summary>
		protected override void OnMouseLeave()
		{
			UltraNumericEditorBase editor = this.Control as UltraNumericEditorBase;

			// The hover flag is cleared before the redraw, for the same reason as in OnMouseEnter.
			this.mouseOver = false;

			if ( editor.SpinButtonDisplayStyle == ButtonDisplayStyle.OnMouseEnter || editor.AlwaysInEditMode == true )
				this.DirtyChildElements();

			base.OnMouseLeave();
		}

		/// <summary>
		/// Returns the border style of the element.
		/// </summary>
		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				// This element draws no border of its own.
				return UIElementBorderStyle.None;
			}
		}

		/// <summary>
		/// Returns the sides around which the border appears.
		/// </summary>
        public override System.Windows.Forms.Border3DSide BorderSides
		{
			get
			{
                return Border3DSide.All;
			}
		}

		internal bool IsMouseOverElement
		{
			get 
			{
				bool isEmbelemHot = false;

				if ( this.EmbeddableElement != null )
					isEmbelemHot = this.EmbeddableElement.IsHotTracking;

				// The element counts as hot when either the mouse is over it or the embedded
				// element is hot tracking.
				if ( this.mouseOver == false )
					return isEmbelemHot;

				return true;
			}
		}

		internal EmbeddableUIElementBase EmbeddableElement
		{
			get { return this.GetDescendant( typeof(EmbeddableUIElementBase) )  as EmbeddableUIElementBase; }
		}
	}
	#endregion UltraNumericEditorUIElement

	#region UltraNumericEditorDesigner
	/// <summary>
	/// UltraNumericEditorDesigner.
	/// </summary>
	public class UltraNumericEditorDesigner : Infragistics.Win.UltraControlDesigner
	{
		/// <summary>
		/// Get the selection rules for this control.
		/// </summary>
		public override SelectionRules SelectionRules
		{
			get
			{
				UltraNumericEditorBase control = this.Control as UltraNumericEditorBase;

				// With AutoSize on, the height is computed, so the designer only allows horizontal
				// resizing.
				if ( control != null && control.AutoSize )
					return base.SelectionRules & ~( SelectionRules.TopSizeable | SelectionRules.BottomSizeable );
				else
					return base.SelectionRules;
			}
		}
	}

	#endregion //UltraNumericEditorDesigner

	#region ValidationErrorEventArgs
	/// <summary>
	/// This class describes the contents of the arguments received by the ValidationError event 
	/// that might occur in the user interface. 
	/// </summary>
	/// <remarks>
	/// Whenever the value the contents of the edit part of the control is validated and 
	/// found to be an error value, the ValidationError event is fired.
	/// </remarks>	
	public class ValidationErrorEventArgs : System.EventArgs
	{
		/// <summary>
		/// A validation error beeps and keeps focus unless a handler clears these flags.
		/// </summary>
		private bool beep = true;
		private bool retainFocus = true;
		private object lastValidValue = null;
		/// <summary>
		/// InvalidText stays empty when the error was raised without the offending text.
		/// </summary>
		private string invalidText = string.Empty;

		/// <summary>
		/// Initializes a new instance of the ValidationErrorEventArgs class.
		/// </summary>
		public ValidationErrorEventArgs() : base()
		{
            this.lastValidValue = null;
		}

		/// <summary>
		/// Initializes a new instance of the ValidationErrorEventArgs class using the 
		/// last valid value in the UltraNumericEditor.
		/// </summary>
		/// <param name="lastValidValue">The last value in the UltraNumericEditor that was valid.</param>
		public ValidationErrorEventArgs(object lastValidValue) : base()
		{
			this.lastValidValue = lastValidValue;
		}

		/// <summary>
		/// Initializes a new instance of the ValidationErrorEventArgs class using the last valid value and 
		/// the text that caused the error.
		/// </summary>
		/// <param name="lastValidValue">The last value in the UltraNumericEditor that was valid.</param>
		/// <param name="invalidText">The invalid text that caused the validation error event to fire.</param>
		public ValidationErrorEventArgs(object lastValidValue, string invalidText) : base()
		{
			this.lastValidValue = lastValidValue;
			this.invalidText = invalidText;
		}

		/// <summary>
		/// Returns or sets whether a beep should be issued or not.
		/// </summary>
		public bool Beep
		{
			get
			{
				return this.beep;
			}
			set
			{
				this.beep = value;
			}
		}

		/// <summary>
		/// Returns or sets whether the editor should retain Focus or not.
		/// </summary>
		public bool RetainFocus
		{
			get
			{
				return this.retainFocus;
			}
			set
			{
				this.retainFocus = value;
			}
		}

		/// <summary>
		/// Returns the last valid value that existed in the UltraNumericEditor.
		/// </summary>
		public object LastValidValue
		{
			get
			{
				return this.lastValidValue;
			}
		}

		/// <summary>
		/// Returns the string that caused the editor to fire the ValidationError event.
		/// </summary>
		public string InvalidText
		{
			get
			{
				return this.invalidText;
			}
		}
	}
	#endregion //ValidationErrorEventArgs
}
