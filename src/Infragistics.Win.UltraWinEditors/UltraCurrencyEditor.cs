namespace Infragistics.Win.UltraWinEditors
{
    using System;
    using System.IO;
    using System.Drawing;
    using System.ComponentModel;
    using System.ComponentModel.Design;
    using System.Drawing.Design;
    using System.Windows.Forms;

    using Infragistics.Shared;
    using Infragistics.Win;

    using Infragistics.Win.UltraWinMaskedEdit;

    [ UltraLicense("UltraCurrencyEditor") ]
    [ DesignerAttribute(typeof(UltraNumericEditorDesigner), typeof(IDesigner))]
    [DefaultEvent("ValueChanged")]
    [LicenseProvider(typeof(Infragistics.Shared.UltraLicenseProvider))]
    [DefaultProperty("Value")]
    [ToolboxItem(true)]
    [ToolboxBitmapAttribute(typeof(UltraCurrencyEditor))]

    /// <summary>
    /// The currency editor on which you can specify a format value.
    /// </summary>
    public class UltraCurrencyEditor : UltraNumericEditorBase, Infragistics.Shared.IUltraLicensedComponent
    {
        
        static decimal defaultMinValue = decimal.MinValue; //-79228162514264337593543950335m;
        static decimal defaultMaxValue = decimal.MaxValue; //79228162514264337593543950335m;
	    static decimal defaultValue = 0;

		private UltraLicense license = null;


		/// <summary>
		/// The minimum value of the editor.
		/// </summary>
		protected decimal controlMinValue;

		/// <summary>
		/// The maximum value of the editor.
		/// </summary>
		protected decimal controlMaxValue;

		/// <summary>
		/// Indicates whether the value is null.
		/// </summary>
		private bool valueIsNull = false;

		/// <summary>
		/// Default Constructor
		/// </summary>
		public UltraCurrencyEditor() : base()
		{
			
			// The license is cleared before validation, so it stays null if the license file
			// cannot be found; other validation failures are passed on to the caller.
			this.license = null;
			this.controlMinValue = defaultMinValue;
			this.controlMaxValue = defaultMaxValue;
			try 
			{
				// Validation runs last, after the limits are set, so the limits are in place even
				// if the license check throws.
				this.license = LicenseManager.Validate( typeof( UltraCurrencyEditor ), this ) as UltraLicense;
			}
			catch( System.IO.FileNotFoundException )
			{
			}

		}


		/// <summary>
		/// Currency to get or set on the control.<para/>
		/// </summary>
		[ LocalizedDescription("LD_UltraCurrencyEditor_P_Value") ]
		[ Bindable(true) ]
		[ LocalizedCategory("LC_Data") ]
		public decimal Value
		{
			get
			{
				// An empty value reads as 0. Callers that need to tell empty from zero must use
				// ValueObject, which returns null.
				return this.valueIsNull ? 0 : Convert.ToDecimal( this.editorValue, this.FormatProvider );				
			}
			set
			{
				// While the embedded editor is in edit mode the value is pushed straight through,
				// with no range check and no ValueChanged event; the editor enforces its own
				// limits through GetMinValue and GetMaxValue.
				if (Editor.IsInEditMode) 
                {
                    // An accepted assignment clears the empty state, so the Value getter then
                    // reads editorValue instead of reporting 0.
                    this.valueIsNull = false;

                    // When this setter runs in response to the editor's own change, writing back
                    // to Editor.Value would start the same change again, so only the local copy is
                    // updated.
                    if ( ! this.isProcessingEditorValueChanged )
                    {
                        this.Editor.Value = value;
                    }

                    this.editorValue = value;
				} 
                else
				{					
                    decimal dValue = Convert.ToDecimal( value, this.FormatProvider );

					// Equal values are ignored, so no event or redraw happens. Because Value reads
					// 0 while empty, setting 0 on an empty control is also skipped and the control
					// stays empty.
					if ( dValue != this.Value )
					{
						// The range check runs before anything is stored, so a rejected value
						// leaves editorValue, the display and listeners unchanged.
						if ( !this.IsValueWithinMinMaxRange( dValue ) )	
							throw new Exception( SR.GetString("LE_V2_Exception_4") );

						this.valueIsNull = false;
						this.editorValue = value;
						
						// This branch sits inside the not-in-edit-mode path, so IsInEditMode is
						// false here unless a ValueChanged handler or other code switched it;
						// normally the event always fires.
						if ( !Editor.IsInEditMode )
							this.FireValueChanged( new EventArgs() );
						else if ( !this.isProcessingEditorValueChanged )
                            this.Editor.Value = this.editorValue;					

						// The element is rebuilt and then verified at once, so the new text shows
						// without waiting for the next layout pass.
						if ( this.UIElement != null )
						{
							this.UIElement.DirtyChildElements( true );
							this.UIElement.VerifyChildElements( true );
						}						

						
                        this.NotifyPropChange( PropertyID.Value );
					}
				}
			}
		}


		/// <summary>
		///	The minimum value for the Currency editor.<para/>

		/// </summary>
		[ LocalizedDescription("LD_UltraCurrencyEditor_P_MinValue") ]
		[ LocalizedCategory("LC_Behavior") ]
		public decimal MinValue
		{
			
			get
			{
				return this.controlMinValue;
			}

			set
			{									
				// Neither limit is checked against the other or against the current Value here; a
				// new MinValue above the stored value does not change that value.
				if ( value != controlMinValue )
				{   
                    this.controlMinValue = value;
					
					this.NotifyPropChange( PropertyID.MinValue );
				}
			}
		}


		/// <summary>
		///	The maximum value for the Currency editor.<para/>
		/// </summary>
		[ LocalizedDescription("LD_UltraCurrencyEditor_P_MaxValue") ]
		[ LocalizedCategory("LC_Behavior") ]
		public decimal MaxValue
		{
			
			get
			{
				return this.controlMaxValue;
			}

			set
			{									
				// As with MinValue, setting a smaller maximum does not clamp the current Value or
				// compare it with MinValue.
				if ( value != this.controlMaxValue )
				{    
					this.controlMaxValue = value;
					
					this.NotifyPropChange( PropertyID.MaxValue );								
				}
			}
		}

		/// <summary>
		/// Value of the Editor control exposed.
		/// </summary>
		[ LocalizedCategory("LC_Data") ]
		[ Bindable(true) ]
        [ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
        [ Browsable( false ) ]
		[ LocalizedDescription("LD_UltraCurrencyEditor_P_ValueObject") ]
		public object ValueObject
		{
			get
			{
                return this.valueIsNull ? null : (object)this.Value;
			}
			set
			{
                // Only a plain null takes this path; DBNull goes through the else branch and is
                // caught by the test inside it.
                if ( null == value )
                {
                    if ( !this.valueIsNull )
                    {
                        this.valueIsNull = true;

                        // UIElement is used without a null check here, unlike in the Value setter,
                        // so the control's element must exist before ValueObject is set to null.
                        this.UIElement.DirtyChildElements( true );

                        this.NotifyPropChange( PropertyID.ValueObject );

                        // In edit mode clearing Editor.Value lets the editor's change notification
                        // do the work; outside edit mode ValueChanged is fired directly.
                        if ( this.Editor.IsInEditMode )
                        {
                            this.Editor.Value = null;
                            return;
                        }
                        else
                        {
                            this.FireValueChanged( new EventArgs() );
                            return;
                        }
                    }
                }
				else 
				{
					try
					{
                        // The null test can only match DBNull here. DBNull marks the control empty
                        // without firing ValueChanged or touching the editor.
                        if ( null == value || (value == System.DBNull.Value) )
                        {
                            this.valueIsNull = true;
                        }
                        else
                        {
                            // Any conversion failure, and also an out-of-range error from the
                            // Value setter, is replaced by one generic exception below, so the
                            // original cause is lost.
                            decimal number = Convert.ToDecimal( value, this.FormatProvider );
                            this.Value = number;
                        }

		                this.NotifyPropChange( PropertyID.ValueObject );
					}
					catch ( Exception ) 
					{
						throw new Exception( SR.GetString("LER_UltraCurrencyEditor_Exception_ValueObject") );
					}
				}
			}
		}
		

		/// <summary>
		/// The owner
		/// </summary>
		protected internal override NumericEditorOwnerBase Owner
		{
			get
			{
				// The owner is created on first use, so it exists even if
				// CreateEmbeddableEditorOwner has not run yet.
				if ( this.embeddableOwner == null )
					this.embeddableOwner = new CurrencyEditorOwner(this);

				return this.embeddableOwner;
			}
		}


		/// <summary>
		/// Gets or sets Value locally and also on the Editor control. 
		/// </summary>
		protected internal override object InternalValue
		{
			set
			{		
                // Null and DBNull only set the empty flag. When the control is already empty
                // nothing happens, and no notification is raised in either case.
                if ( null == value || value == System.DBNull.Value )
                {
                    if ( !this.valueIsNull )
                    {
                        this.valueIsNull = true;
                        return;
                    }
                }
                else
                {
                    decimal dec = Convert.ToDecimal( value, this.FormatProvider );

                    // For an input below MinValue, a current value that is also below MinValue is
                    // first moved up to MinValue. The following assignment still receives the
                    // out-of-range input, and the Value setter will reject it when not in edit
                    // mode.
                    if ( dec < this.controlMinValue )
                    {
                        if ( this.Value < this.controlMinValue )
                            this.Value = this.controlMinValue;
                    }
                    else if ( dec > controlMaxValue )
                    {
                        // This mirrors the minimum branch. For example, with MaxValue 100, a
                        // current value of 150 and an input of 200, the value becomes 100 first
                        // and then the 200 is passed on.
                        if ( this.Value > controlMaxValue )
                            this.Value = controlMaxValue;
                    }

                    // In edit mode the Value setter skips the range check, so an out-of-range
                    // value can be stored here.
                    this.Value = dec;
                }
			}

			get
			{
                return this.ValueObject;
			}
		}


		/// <summary>
		/// Minimum value of the Editor control
		/// </summary>
		protected internal override object InternalMinValue
		{
			get
			{                
				return this.MinValue;
			}
		}

		/// <summary>
		/// Maximum value of the Editor control
		/// </summary>
		protected internal override object InternalMaxValue
		{
			get
			{
				return this.MaxValue;
			}
		}


		/// <summary>
		/// The value of the editor as a decimal.
		/// </summary>
		internal decimal DecimalValue
		{
			get
			{
                // Unlike Value, this property ignores the empty flag and converts editorValue
                // directly, so it reads whatever was last stored there.
                return Convert.ToDecimal( this.editorValue, this.FormatProvider );	
			}
		}


        /// <summary>
        /// Called when the Value of the editor is changed. 
        /// </summary>
        protected override void OnValueChanged( object sender, EventArgs args )
        {
            // Only a valid, non-null editor value ends the empty state. An invalid entry or a
            // cleared editor leaves the flag as it was.
            if ( this.Editor.IsValid && null != this.Editor.Value )
                this.valueIsNull = false;

            base.OnValueChanged( sender, args );
        }


        /// <remarks>
        /// <para class="body">
        /// Call this method to reset the state of the <see cref="UltraCurrencyEditor"/>'s <see cref="Value"/> to the default state.
        /// </para>
        /// </remarks>
        [EditorBrowsable( EditorBrowsableState.Advanced )]
        public void ResetValue()
        {
            // The empty flag is not changed here, so an empty control still reads as empty after
            // the reset.
            this.editorValue = 0;

			mainElement.DirtyChildElements();
        }


        /// <remarks>
        /// <para class="body">
        /// Call this method to reset the state of the <see cref="UltraCurrencyEditor"/>'s  <see cref="MinValue"/> to the default state.
        /// </para>
        /// </remarks>
        [EditorBrowsable( EditorBrowsableState.Advanced )]
        public void ResetMinValue()
        {
            this.controlMinValue = defaultMinValue;

			mainElement.DirtyChildElements();
        }


        /// <remarks>
        /// <para class="body">
        /// Call this method to reset the state of the <see cref="UltraCurrencyEditor"/>'s <see cref="MaxValue"/> to the default state.
        /// </para>
        /// </remarks>
        [EditorBrowsable( EditorBrowsableState.Advanced )]
        public void ResetMaxValue()
        {
            this.controlMaxValue = defaultMaxValue;

			mainElement.DirtyChildElements();
        }


		/// <summary>
		/// Indicates if the the value is initialized
		/// </summary>
        /// <returns>True if value is not equal to to "0".</returns>
        protected bool ShouldSerializeValue()
		{
            // Serialization looks at the stored number and not at the empty flag, so an empty
            // control whose last stored value was non-zero still writes that value.
            return this.DecimalValue != 0;
		}


		/// <summary>
		/// Indicates if the Minimum value is inialized
		/// </summary>
		/// <returns>True if minvalue is not equal to "-79228162514264337593543950335.".</returns>
        protected bool ShouldSerializeMinValue()
		{
            return this.controlMinValue != defaultMinValue ;
		}

		/// <summary>
		/// Indicates if the maximum value is inialized
		/// </summary>
		/// <returns>True if maxvalue is not equal to "79228162514264337593543950335.".</returns>
        protected bool ShouldSerializeMaxValue()
		{
            return this.controlMaxValue != defaultMaxValue;
		}


        /// <summary>
        /// Creates the owner object.
        /// </summary>
        protected internal override void CreateEmbeddableEditorOwner()
        {
            this.embeddableOwner = new CurrencyEditorOwner(this);
        }


		#region Infragistics Internal Use Only - About

		/// <summary>
		/// Returns the Infragistics assembly version.
		/// </summary>
		/// <remarks>
		/// <para class="body">Invoke this property to display a dialog box containing the Infragistics assembly version.</para>
		/// </remarks>
		[ LocalizedDescription("LD_UltraCurrencyEditor_P_About") ]
		[ LocalizedCategory("LC_Design") ]
		[ EditorAttribute( typeof( AboutDialogEditor ), typeof( UITypeEditor ) ) ]
		[ DesignOnly( true ) ] 
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[ ParenthesizePropertyNameAttribute( true ) ]
		
		public object About
		{
			get
			{
				return null;
			}
		}

		#endregion //Infragistics Internal Use Only - About

		Infragistics.Shared.UltraLicense IUltraLicensedComponent.License
		{
			get
			{
				return this.license;
			}
		}

		protected override void OnEditorCreated( EmbeddableEditorBase editor, bool controlEditor )
		{
			base.OnEditorCreated( editor, controlEditor );
		}
	}

	/// <summary>
	/// Owner of a Numeric Editor. This class is returned through the property <see cref="UltraCurrencyEditor.Owner"/>.
	/// </summary>
	/// <seealso cref="NumericEditorOwnerBase"/>
	public class NumericEditorOwnerBase: EditorButtonControlBase.EditorButtonOwnerInfo
	{

		/// <summary>
		/// Control belonging to this owner
		/// </summary>
		protected UltraNumericEditorBase control = null;


		/// <summary>
		/// USed to calculate editor contents size
		/// </summary>
		protected Infragistics.Win.EditorWithMask embeddableEditor = null;


		#region Constructor

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="control"></param>
		public NumericEditorOwnerBase( UltraNumericEditorBase control ): base(control) 
		{
			// The base constructor has already received the control before this check runs, so
			// this guard only protects this constructor's own body.
			if ( control == null )
				throw new System.ArgumentException( SR.GetString("LE_V2_Exception_3"));

			this.control = control;
			// The editor is taken from the control at construction time, so the control must
			// already have created its EditorWithMask.
			this.embeddableEditor = control.EditorWithMask;
		}

		#endregion //Constructor

		#region GetDataType

		/// <summary>
		/// Returns the type of the value from the owner
		/// </summary>
		/// <param name="ownerContext"></param>
		/// <returns></returns>
		public override System.Type GetDataType( object ownerContext )
		{
			// Derived owners override this; CurrencyEditorOwner reports decimal.
			return typeof(int);
		}

		#endregion //GetDataType

		#region GetFormatInfo

		/// <summary>
		/// Called by the Editor to obtain the format string and format provider to use when converting the data value to and from the DisplayText
		/// </summary>
		/// <param name="ownerContext"></param>
		/// <param name="format"></param>
		/// <param name="provider"></param>
		public override void GetFormatInfo(object ownerContext, out string format, out IFormatProvider provider) 
		{
			format = control.FormatString;
			provider = control.FormatProvider;
		}

		#endregion //GetFormatInfo

		#region GetValue

		/// <summary>
		/// Returns the value from the owner.
		/// </summary>
		/// <param name="ownerContext"></param>
		/// <returns></returns>
		public override object GetValue( object ownerContext ) 
		{
            return control.InternalValue;
		}

		#endregion //GetValue

		#region IsNullable

		/// <summary>
		/// Specifies whether the data object can be null
		/// </summary>
		/// <param name="ownerContext"></param>
		/// <returns></returns>
		public override bool IsNullable( object ownerContext ) 
		{
			return true;
		}

		#endregion //IsNullable		

		#region ResolveAppearance

		/// <summary>
		/// Returns resolved appearance for the specified area
		/// </summary>
		/// <param name="ownerContext"></param>
		/// <param name="appearance"></param>
		/// <param name="requestedProps"></param>
		/// <param name="area"></param>
		/// <param name="hotTracking"></param>
		/// <param name="customArea"></param>
		/// <returns></returns>
		public override bool ResolveAppearance( object ownerContext, 
			ref Infragistics.Win.AppearanceData appearance, 
			ref AppearancePropFlags requestedProps, 
			Infragistics.Win.EmbeddableEditorArea area, 
			bool hotTracking, 
			string customArea) 
		{
			bool isAppearanceSupplied = false;

			// Only button, contents and spin-button areas are handled here. For any other area
			// false is returned, and the editor then applies its own defaults.
			if ( area == EmbeddableEditorArea.Button)
			{
				control.ResolveButtonAppearance(ref appearance, ref requestedProps);
				isAppearanceSupplied = true;
			}
			else if ((area == EmbeddableEditorArea.Contents || area == EmbeddableEditorArea.SpinButton))
			{
				control.ResolveAppearance( ref appearance, ref  requestedProps);
				isAppearanceSupplied = true;
			}

			return isAppearanceSupplied;
		}

		#endregion //ResolveAppearance

		#region ShouldDrawFocus

		/// <summary>
		/// Specifies whether the editor should draw an indication that it contains keyboard focus.
		/// </summary>
		/// <param name="ownerContext"></param>
		/// <returns></returns>
		public override bool ShouldDrawFocus( object ownerContext ) 
		{
			// Editor has its own focus indicator
			return false;			
		}

		#endregion //ShouldDrawFocus

		#region GetMaxValue

		/// <summary>
		/// Returns the maximum value from the owner.
		/// </summary>
		/// <param name="ownerContext"></param>
		/// <returns></returns>
		public override object GetMaxValue(object ownerContext) 
		{
			return control.InternalMaxValue;			
		}

		#endregion //GetMaxValue

		#region GetMinValue

		/// <summary>
		/// Returns the minimum value from the owner.
		/// </summary>
		/// <param name="ownerContext"></param>
		/// <returns></returns>
		public override object GetMinValue(object ownerContext) 
		{
			return control.InternalMinValue;			
		}

		#endregion //GetMinValue

		#region IsReadOnly

		/// <summary>
		/// Specifies whether data can be edited
		/// </summary>
		/// <param name="ownerContext"></param>
		/// <returns></returns>
		public override bool IsReadOnly( object ownerContext ) 
		{
			return control.ReadOnly;
		}

		#endregion //IsReadOnly

		#region GetPromptChar

		/// <summary>
		/// Returns the prompt character.
		/// </summary>
		/// <param name="ownerContext"></param>
		/// <param name="promptChar"></param>
		/// <returns></returns>
		public override bool GetPromptChar(object ownerContext, out char promptChar) 
		{
			promptChar = control.PromptChar;
			return true;			
		}

		#endregion //GetPromptChar

		#region GetDisplayStyle

		/// <summary>
		/// Returns the display style.
		/// </summary>
		/// <param name="ownerContext"></param>
		/// <returns></returns>
		public override EmbeddableElementDisplayStyle GetDisplayStyle( object ownerContext ) 
		{
			return control.DisplayStyle;
		}

		#endregion //GetDisplayStyle 

		#region GetButtonStyle

		/// <summary>
		/// Returns the appearance style for the button elements.
		/// </summary>
		/// <param name="ownerContext"></param>
		/// <param name="buttonStyle"></param>
		/// <returns></returns>
		public override bool GetButtonStyle( object ownerContext, out Infragistics.Win.UIElementButtonStyle buttonStyle ) 
		{
			buttonStyle = control.ButtonStyleResolved;
			return true;
		}

		#endregion //GetButtonStyle

		#region GetBorderStyle

		/// <summary>
		/// Returns the border style for the entire editor.
		/// </summary>
		/// <param name="ownerContext"></param>
		/// <param name="borderStyle"></param>
		/// <returns></returns>
		public override bool GetBorderStyle( object ownerContext, out  Infragistics.Win.UIElementBorderStyle borderStyle ) 
		{
			borderStyle = this.control.BorderStyleResolved;
			return true;
		}

		#endregion //GetBorderStyle		

		#region DrawAsActive

		/// <summary>
		/// Returns true if the editor should draw as active(for embedded editor in in-cell editing scenario)
		/// </summary>
		/// <param name="ownerContext"></param>
		/// <returns></returns>
		public override DefaultableBoolean DrawAsActive( object ownerContext ) 
		{
			// When contols is focused or if it's in design mode, draw active
			if ( this.DesignMode || this.control.Focused ) 
			{
				return DefaultableBoolean.True;
			}

			// If AlwaysInEditMode then checking of focused is simple, but if its not in always 
			// in edit mode we must not get into an infinite recursion loop.
			//
			if ( this.control.AlwaysInEditMode && this.control.DisplayStyle != EmbeddableElementDisplayStyle.Standard ) 
			{
				if ( this.control.ContainsFocus )
					return DefaultableBoolean.True;
				else
				{
					UltraNumericEditorUIElement mainElement = this.control.UIElement;
					if ( null != mainElement )
					{
						if ( mainElement.IsMouseOverElement )
							return DefaultableBoolean.True;
						else
							return DefaultableBoolean.False;
					}
				}
			}
			
			// This method checks which form the control belongs to and returns that form.
			//
			TextEditorControlBase.GetParentForm( this.control );

			// If the editor is in display state and the control the editor belongs to is not on an active form,
			// then we should redraw the editor showing the disabled appearance.
			// If the DisplayStyle is EmbeddableElementDisplayStyle.Standard then no point in checking anything
			// as we will be in edit mode all the time.
			//
			if ( this.control.DisplayStyle != EmbeddableElementDisplayStyle.Standard && 
				! Utilities.IsControlOnActiveForm( control ) )
			{
				return DefaultableBoolean.False;
			}
			
			return DefaultableBoolean.Default;
		}

		#endregion //DrawAsActive		

		#region  GetMaskInfo
		/// <summary>
		/// Returns the mask information.
		/// </summary>
		/// <param name="ownerContext"></param>
		/// <param name="mask"></param>
		/// <param name="dataMode"></param>
		/// <param name="displayMode"></param>
		/// <param name="clipMode"></param>
		/// <returns></returns>
		public override bool GetMaskInfo(object ownerContext, 
			out string mask, 
			out Infragistics.Win.UltraWinMaskedEdit.MaskMode  dataMode, 
			out Infragistics.Win.UltraWinMaskedEdit.MaskMode  displayMode, 
			out Infragistics.Win.UltraWinMaskedEdit.MaskMode  clipMode) 
		{
			mask = control.MaskInput;
			dataMode = control.MaskDataMode;
			displayMode = control.MaskDisplayMode;
			clipMode = control.MaskClipMode;			
			return true;
		}

		#endregion //GetMaskInfo		

        #region OnEnterEditor

        /// <summary>
        /// Called when the editor has entered into edit mode
        /// </summary>
        /// <param name="editor"></param>
        public override void OnEnterEditor( Infragistics.Win.EmbeddableEditorBase editor )
        {					
            // This guard stops edit mode from being entered twice. If the editor's element cannot
            // be found, edit mode is not entered, but the element is still marked for redraw.
            if ( !this.control.Editor.IsInEditMode )
            {
                EditorWithMaskEmbeddableUIElement elem =
                    this.control.UIElement.GetDescendant( typeof( EditorWithMaskEmbeddableUIElement ) ) as EditorWithMaskEmbeddableUIElement;

                if ( null != elem )
                    this.control.Editor.EnterEditMode( elem );

                this.control.UIElement.DirtyChildElements(true);
            }
        }
        #endregion //OnEnterEditor

        #region OnLeaveEditor

        /// <summary>
        /// Called when the editor has left edit mode
        /// </summary>
        /// <param name="editor"></param>
        public override void OnLeaveEditor( Infragistics.Win.EmbeddableEditorBase editor )
        {			
            // A control that stays in edit mode never leaves it here, even when focus moves away.
            if( this.control.Editor.IsInEditMode && ! this.control.AlwaysInEditMode)
            {                
                this.control.Editor.ExitEditMode(true, true);
                this.control.UIElement.DirtyChildElements(true);
            }
        }
        #endregion //OnLeaveEditor

        #region IsKeyMapped

        /// <summary>
		/// Determines whether conversion is deaired for the given keystroke.
		/// </summary>
		/// <param name="keyData">Keys Enumeration.</param>		
		/// <param name="element">Element.</param>
		/// <returns>Boolean indicating whether the owner wants to handle the keystroke.</returns>
		public override bool IsKeyMapped(System.Windows.Forms.Keys keyData, Infragistics.Win.EmbeddableUIElementBase element) 
		{
			return false;
		}

		#endregion // IsKeyMapped

		#region GetImageList
		/// <summary>
		/// Gets imagelist from the control
		/// </summary>
		/// <param name="ownerContext">Type of the element</param>		
		public override System.Windows.Forms.ImageList GetImageList( object ownerContext )
		{
			return this.control.ImageList;
		}
		#endregion //GetImageList

		#region GetImageTransparentColor
		/// <summary>
		/// Get TransparentColor from the control
		/// </summary>
		/// <param name="ownerContext">Type of the element</param>		
		public override System.Drawing.Color GetImageTransparentColor( object ownerContext )
		{
			return this.control.ImageTransparentColor;
		}
		#endregion // GetImageTransparentColor

	}


	/// <summary>
	/// Currency document editor owner
	/// </summary>
	/// <seealso cref="NumericEditorOwnerBase"/>
	public class CurrencyEditorOwner: NumericEditorOwnerBase
	{

		#region Constructor

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="control"></param>
		public CurrencyEditorOwner( UltraCurrencyEditor control ): base(control) 
		{
			if ( control == null )
				throw new System.ArgumentException( SR.GetString("LE_V2_Exception_3"));

			// The base constructor already stored the same control, so this assignment changes
			// nothing.
			this.control = control;
		}

		#endregion //Constructor

		#region GetDataType

		/// <summary>
		/// Returns the type of the value from the owner
		/// </summary>
		/// <param name="ownerContext"></param>
		/// <returns></returns>
		public override System.Type GetDataType( object ownerContext )
		{
			return typeof(decimal);
		}

		#endregion //GetDataType

		#region GetImageList
		/// <summary>
		/// Gets imagelist from the control
		/// </summary>
		/// <param name="ownerContext">Type of the element</param>		
		public override System.Windows.Forms.ImageList GetImageList( object ownerContext )
		{
			// The cast requires this.control to be an UltraCurrencyEditor, which the constructor
			// guarantees.
			return ((UltraCurrencyEditor)this.control).ImageList;
		}

		#endregion //GetImageList

		#region IsNullable
		/// <summary>
		/// Specifies whether the data object can be null
		/// </summary>
		/// <param name="ownerContext"></param>
		/// <returns></returns>
		public override bool IsNullable( object ownerContext ) 
		{
			// We support DBNull and null values.
			//
			return true;
		}

		#endregion //IsNullable
    }
}
