using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel; 
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Security;
using Microsoft.Win32;
using System.Security.Permissions;
using Infragistics.Shared;
using Infragistics.Win;
using System.Reflection.Emit;

namespace Infragistics.Win.UltraWinEditors	
{
	/// <summary>
	/// A base class for <see cref="UltraControlBase"/> controls that support drop down lists.
	/// </summary>
	public abstract class EditorWithTextDropDownControlBase : 
		TextEditorControlBase, 
		Infragistics.Win.IProvidesEmbeddableEditor

	{
		#region Constants

		// Default values.
		//
		private const Infragistics.Win.UIElementBorderStyle defaultBorderStyle	= Infragistics.Win.UIElementBorderStyle.Default;
 
		private const int defaultMaxLength				= 32767;

		private const Infragistics.Win.ButtonAlignment defaultDropDownButtonAlignment			= Infragistics.Win.ButtonAlignment.Right;

		private const Infragistics.Win.DropDownListAlignment defaultDropDownListAlignment	    = Infragistics.Win.DropDownListAlignment.Left;

		private const Infragistics.Win.ButtonDisplayStyle	defaultDropDownButtonDisplayStyle	= Infragistics.Win.ButtonDisplayStyle.Always;

		private const Infragistics.Win.DropDownStyle defaultDropDownStyle                       = Infragistics.Win.DropDownStyle.DropDown;

		// SSP 8/30/04 - UltraWinEditors - Windows XP Style - From 4.3 QFE
		// Applied setting of the WindowsXPCommandButtonFeature to the combo and editors with drop downs.
		// 
		private const Infragistics.Win.UIElementButtonStyle defaultButtonStyle					= Infragistics.Win.UIElementButtonStyle.Default;

		private const Infragistics.Win.EmbeddableElementDisplayStyle defaultDisplayStyle		= Infragistics.Win.EmbeddableElementDisplayStyle.Standard;

		// SSP 7/18/03 
		// Fixed an inconsistancy with the AlwaysInEditMode and Nullable properties.
		// Changed the default value of Nullable property to false so the 'Don't allow null 
		// value' is checked by default in the designer in the 'Behavior' category. This way
		// the Nullable = false and Nullable = true states are same (visually same that is)
		//
		private const bool defaultAlwaysInEditMode              = false;
		
		private const bool defaultNullable						= false;

		internal static readonly int defaultDropDownBasedControlWidth = 144;

		internal static readonly int defaultDropDownBasedControlHeight = 21;

		#endregion // Constants

		
		#region Member Variables
		
		private Infragistics.Win.AppearanceHolder buttonAppearance = null;
		private Infragistics.Win.ButtonAlignment dropdownButtonAlignment = defaultDropDownButtonAlignment;
		private Infragistics.Win.ButtonDisplayStyle dropdownButtonDisplayStyle = defaultDropDownButtonDisplayStyle;
		private Infragistics.Win.DropDownStyle dropdownStyle = defaultDropDownStyle;
		private Infragistics.Win.UIElementButtonStyle buttonStyle = defaultButtonStyle;

		private System.EventHandler selectionChangeCommittedEventHandler = null;
		private System.EventHandler selectionChangedEventHandler = null;
		private System.ComponentModel.CancelEventHandler beforeDropDownEventHandler = null;
		private System.EventHandler afterDropDownEventHandler = null;
		private System.EventHandler afterCloseUpEventHandler = null;

		#endregion // Member Variables

		#region Events
		
		// SSP 5/7/02
		// Added the ability to abort the dropping down of the combo by canceling the
		// events.
		//
		/// <summary>
		/// Occurs whenever the current selection in a UltraComboEditor has changed as a result of the user changing their mouse or keyboard selection.
		/// </summary>
		/// <remarks>
		/// <p class="body"> This event is raised whenever the user has either changed their keyboard selection or mouse selection in any way.</p>
		/// <p class="body">If the <see cref="SelectionChangeCommitted"/> event is not handled then the text in ultraTextEditor object is automatically updated.  To override the automatic update of the text in the ultraTextEditor control in the SelectionChangeCommitted event handler, you need to set the <see cref="BoundEditorControlBase.Value"/> property to the desired value.</p>
		/// </remarks>
		/// <seealso cref="SelectionChangeCommittedEventArgs"/>
		/// <seealso cref="SelectionChangeCommittedEventHandler"/>
		[ LocalizedDescription("LD_UltraComboEditor_E_SelectionChangeCommitted") ]
		public virtual event System.EventHandler SelectionChangeCommitted;

		/// <summary>
		/// Occurs whenever the selected value in the UltraComboEditor has changed.
		/// </summary>
		/// <seealso cref="SelectionChangedEventArgs"/>
		/// <seealso cref="SelectionChangedEventHandler"/>
		[ LocalizedDescription("LD_UltraComboEditor_E_SelectionChanged") ]
		public virtual event System.EventHandler SelectionChanged;

		// SSP 5/7/02
		// Added the ability to abort the dropping down of the combo by canceling the
		// events.
		//
		/// <summary>
		/// Occurs right before the drop down window for the control is about to be   
		/// displayed.
		/// </summary>
		/// <remarks>
		/// <p class="body">Use the BeforeDropDown event to alter the items in the DropDownLis list just prior to it being displayed.</p>
		/// </remarks>
		[ LocalizedDescription("LD_UltraComboEditor_E_BeforeDropDown") ]
		public event System.ComponentModel.CancelEventHandler BeforeDropDown;

		/// <summary>
		/// Occurs when the drop down list for the control is actually   dropped down and displayed on the screen.
		/// </summary>
		/// <remarks>
		/// <p class="body">The AfterDropDown event is useful for updating the   <a href="Infragistics.Win.UltraWinEditors.UltraDropDownEditor.Items.html">UltraComboEditor.Items</a> 
		/// during operation by querying a database for specified values.</p>
		/// <p class="body">This event is fired once per drop down. </p>
		/// </remarks>
		[ LocalizedDescription("LD_UltraComboEditor_E_AfterDropDown") ]
		public event System.EventHandler AfterDropDown;

		// SSP 6/4/02
		//
		/// <summary>
		/// Occurs after the drop down list collapses to its original size.
		/// </summary>
		/// <remarks>
		/// <p class="body">Use the AfterCloseUp event to perform actions after the   
		/// drop down collapses.</p>
		/// </remarks>
		[ LocalizedDescription("LD_UltraComboEditor_E_AfterCloseUp") ]
		public event System.EventHandler AfterCloseUp;

		#endregion

		#region Constructors
		/// <summary>
		/// Constructor. Creates new instance of the UltraComboEditor
		/// </summary>
		protected EditorWithTextDropDownControlBase()
		{
			// Make the control selectable.
			//
			SetStyle (ControlStyles.Selectable, true);

			// SSP 5/3/02
			// We want the combo to get the selection changed notifications immediately as the items are
			// navigated using the keyboard or the mouse. Prior in v2, only when the user would release the
			// keyboard or mouse button would it fire the notification thereby making it not possible to
			// ever be able to listen to the selection change notifications while the user was navigating
			// through the items using the keyboard or mouse.
			//
			this.ControlEditor.SelectionChanged			+= this.SelectionChangedEventHandler;
			this.ControlEditor.BeforeDropDown			+= this.BeforeDropDownEventHandler;
			this.ControlEditor.AfterCloseUp				+= this.AfterCloseUpEventHandler;
			this.ControlEditor.AfterDropDown			+= this.AfterDropDownEventHandler;
		}
		#endregion Constructors

		#region Base Class Overrides
		/// <summary>
		/// Returns the correct UIElement types for the UltraComboEditor
		/// </summary>
		protected override Infragistics.Win.ControlUIElementBase ControlUIElement
		{
			get
			{
				if (null == this.mainElement)
				{
					this.mainElement = new EditorWithTextDropDownControlUIElementBase(this);
				}

				return this.mainElement as Infragistics.Win.ControlUIElementBase;
			}
		}

		#endregion //Base Class Overrides

		#region Properties

		#region Public Properties	

		/// <summary>
		/// Specifies when the drop down button is displayed.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraComboEditor_P_ButtonDisplayStyle")]
		public Infragistics.Win.ButtonDisplayStyle DropDownButtonDisplayStyle
		{
			get
			{
				return this.dropdownButtonDisplayStyle;
			}

			set
			{
				if ( this.dropdownButtonDisplayStyle != value )
				{
					this.dropdownButtonDisplayStyle = value;

					if ( this.HasInternalEditor )
						((EditorWithTextAndDropDownBase)this.InternalEditor).IncludeDropDownButton = Infragistics.Win.ButtonDisplayStyle.Never != value;

					if ( this.HasExternalEditor )
						((EditorWithTextAndDropDownBase)this.ExternalEditor).IncludeDropDownButton = Infragistics.Win.ButtonDisplayStyle.Never != value;

					this.ControlUIElement.DirtyChildElements(true);

					this.NotifyPropChange( PropertyID.DropDownButtonDisplayStyle );
				}
			}
		}

		/// <summary>
		/// Specifies the style of the drop down button.
		/// </summary>
		[LocalizedDescription("LD_UltraComboEditor_P_ButtonStyle")]
		[LocalizedCategory("LC_Appearance")]
		public Infragistics.Win.UIElementButtonStyle ButtonStyle
		{
			get
			{
				return this.buttonStyle;
			}

			set
			{
				if ( this.buttonStyle != value )
				{
					this.buttonStyle = value;

					this.ControlUIElement.DirtyChildElements(true);

					this.NotifyPropChange( PropertyID.ButtonStyle );
				}
			}
		}

		/// <summary>
		/// Specifies the alignment of the drop down button.
		/// </summary>
		[LocalizedDescription("LD_UltraComboEditor_P_ButtonAlignment")]
		[LocalizedCategory("LC_Appearance")]
		public Infragistics.Win.ButtonAlignment DropDownButtonAlignment
		{
			get
			{
				return this.dropdownButtonAlignment;
			}

			set
			{
				if ( this.dropdownButtonAlignment != value )
				{
					this.dropdownButtonAlignment = value;

					((EditorWithTextAndDropDownBase)this.ControlEditor).ButtonAlignment = value;
					((EditorWithTextAndDropDownBase)this.ProvidedEditor).ButtonAlignment = value;

					this.ControlUIElement.DirtyChildElements(true);

					this.NotifyPropChange( PropertyID.DropDownButtonAlignment );
				}
			}
		}

		/// <summary>
		/// Specifies whether a drop down list is displayed in a UltraComboEditor, and if 
		/// it  is, whether it is always displayed or whether the user has to click on the  
		/// drop down button after entering edit mode before displaying the drop down.
		/// </summary>
		/// <remarks>
		/// <para class="body">If this property is set to <b>Never</b>, the user cannot
		/// make selections from the drop down and the text portion of the
		/// control is always enabled so the user can type in values. When set to other
		/// values, the text portion of the control is enabled only after the user begins an
		/// edit operation in the control. For example, when in edit mode, the Text
		/// portion of the control is enabled when the user double clicks on the control,
		/// or enters edit mode by other means such as pressing F2, etc...</para>
		/// <para class="body">If the DropDownStyle property is set to <b>DropDownList</b>, the user 
		/// cannot enter text in the text portion of the control even when in edit mode.
		/// The user can however choose items from the drop down list (a list of valid
		/// values) if it is enabled.</para>
		/// <para class="body">If the value is set to <b>DropDown</b> then users can both  
		/// enter values directly into the input field as well as select them from the drop
		/// down list.</para>
		/// <para class="body">If the value is set to <b>DropDownList</b> then users can only
		/// select values from the drop down list and can not enter values directly into the
		/// input field.</para>
		/// <p class="body">If the ReadOnly property is set to true then the drop down will not be
		/// displayed even if the DropDownStyle property is set to DropDown or DropDownList.</p>
		/// </remarks>
		/// <seealso cref="UltraComboEditor"/>
		/// <seealso cref="DropDownStyle"/>
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LD_UltraComboEditor_P_DropDownStyle")]
		public virtual DropDownStyle DropDownStyle
		{
			get
			{
				return this.dropdownStyle;
			}

			set
			{
				if ( this.dropdownStyle != value )
				{
					this.dropdownStyle = value;

					// SSP 7/3/02
					// Can't just dirty the content area because column widths may change
					// after the texts change.
					((UIElement)this.ControlUIElement).DirtyChildElements(true);

					// Notify the grid layout manager of the property change so that the 
					// width and height of the grid cells get set based on the element's 
					// preferred widths and heights.
					//
					this.NotifyPropChange( PropertyID.DropDownStyle );
				}
			}
		}

        #endregion //Public Properties
        
		#endregion // Properties

		#region Methods

		#region Public Methods

		/// <summary>
		/// Gives the control focus and drops down the drop down.
		/// </summary>
		/// <returns>False if the control is not in edit mode, otherwise the result of dropping down.</returns>
		public bool DropDown()
		{
			this.Focus( );

			if ( ! this.ControlEditor.IsInEditMode )
				return false;

			return this.ControlEditor.DropDown( );
		}

		/// <summary>
		/// Closes up the drop down if it's currently dropped down.
		/// </summary>
		public void CloseUp()
		{
			if ( ! this.ControlEditor.IsInEditMode )
				return;

			this.ControlEditor.CloseUp( );
		}

		#endregion // Public Methods

		#region Base Class Overrides

		/// <summary>
		/// Disposes the <see cref="LightWeightUltraControlBase"/>.
		/// </summary>
		/// <param name="disposing">True if the UltraComboEditor is being disposed as
		/// opposed to being finalized.</param>
		protected override void Dispose(bool disposing)
		{
			if (!disposing)
				return;
			
			// SSP 7/24/04
			// Dispose the ControlUIElement unless it has already been disposed.
			//
			if ( !this.ControlUIElement.Disposed )
				this.ControlUIElement.Dispose();

			base.Dispose( disposing );
		}

		/// <summary>
		/// Determines whether the specified key is a regular input key or a 
		/// special key that requires preprocessing.
		/// </summary>
		/// <param name="keyData">One of the <see cref="Keys"/> values.</param>
		/// <returns><b>trueOnly</b> when the specified key is a regular input key;
		/// otherwise, <b>false</b>. </returns>
		protected override  bool IsInputKey(Keys keyData)
		{
			if ( keyData == Keys.F4 || keyData == Keys.Escape || 
				keyData == Keys.Tab || keyData == ( Keys.Shift | Keys.Tab ) )
				return true;

			return this.ControlEditor.IsInputKey( keyData );
		}

		// JJD 8/15/01
		// Overrode IsInputChar to allow wildcard characters like asterisks to
		// be processed by the control
		/// <summary>
		/// Determines whether the character is an input character that the control recognizes.
		/// </summary>
		/// <param name="charCode">Character to test.</param>
		/// <returns><b>true</b> when the specified character is a normal input character that the control should receive.</returns>
		protected override bool IsInputChar(char charCode)
		{
			// SSP 5/3/04
			// For some reason when ctrl keys are pressed the OnKeyPress is getting fired with char 536, 
			// whereas the OnKeyDown is being fired with char 162 which makes it similiar to e.g. 'a' 
			// when ctrl+a is pressed where as the OnKeyPress receives char 1 signifying ctrl+a. 
			// Fixed it so when the ctrl key is being pressed return false.
			// 
			if ( ( Control.ModifierKeys & Keys.Control ) == Keys.Control )
				return false;

			return true;
		}
		
		/// <summary>
		/// Handles the <see cref="Control.GotFocus"/> event
		/// </summary>
		/// <param name="e">Event arguments</param>
		protected override void OnGotFocus(EventArgs e)
		{
			base.OnGotFocus( e );

			if ( dontEnterEditModeOnFocus )
				return;

			if ( !this.ControlEditor.IsInEditMode )
			{													
				// Entering the edit mode with an element containing TextBoxEditorElement is mostly 
				// a noop. However sometimes the mouse is lifted at the position of the editor in the
				// cell and GotFocus is fired but the OnEnter is not, meaning that we need to enter
				// the edit mode otherwise the text box would not be editable.
				//
				EditorWithTextAndDropDownUIElementBase elem = 
					this.GetControlUIElement( )
					.GetDescendant( typeof( EditorWithTextAndDropDownUIElementBase ) ) 
					as EditorWithTextAndDropDownUIElementBase;
				if ( null != elem )
					this.ControlEditor.EnterEditMode( elem );
			}

			// JJD 8/2/02 - UWC96
			// Give focus to the embedded editor.
			//
			if ( this.ControlEditor.IsInEditMode && this.ControlEditor.CanFocus && 
				! this.ControlEditor.Focus( ) )
			{
                // SSP 8/6/03 - Cell Embedded Editors
                // Call ExitEditMode with forceExit as true in order to force the exit
                // since we entered the edit mode in this method.
                // 
				this.ControlEditor.ExitEditMode( true, true );
			}
		}

		/// <summary>
		/// Handles the <see cref="Control.Enter"/> event
		/// </summary>
		/// <param name="e">Event arguments</param>
		protected override void OnEnter(EventArgs e)
		{
			base.OnEnter( e );

			if ( dontEnterEditModeOnFocus )
				return;

			// SSP 6/24/04 - ScreenReader Port
			// Finally fixed the problem of focus sometimes not being entered into a control but not
			// going into editor's control's edit mode.
			//
			this.ControlUIElement.DirtyChildElements( true );
			this.ControlUIElement.VerifyChildElements( true );
			if ( 0 == this.ControlUIElement.ChildElements.Count )
				this.Update( );
							
			EditorWithTextAndDropDownUIElementBase elem = 
				this.ControlUIElement
				.GetDescendant( typeof( EditorWithTextAndDropDownUIElementBase ) ) 
				as EditorWithTextAndDropDownUIElementBase;
			if ( null != elem && ! this.ControlEditor.IsInEditMode )
				this.ControlEditor.EnterEditMode( elem );
		}
		
		
		/// <summary>
		/// Handles the <see cref="Control.Leave"/> event
		/// </summary>
		/// <param name="e">Event arguments</param>
		protected override void OnLeave(EventArgs e)
		{
			if (this.ControlEditor.IsInEditMode)
			{
				if (!this.AlwaysInEditMode)
				{
					// forceExit nees to be true so it closes down always 
					// also no need to force a redraw
					//
					// SSP 8/5/02 UWC123
					// We definitely need to commit the value here.
					//
					this.ControlEditor.ExitEditMode( true, true );					
				}

			}
			
			// SSP 4/15/04 - Infrastructure changes made for performance reasons
			this.ControlUIElement.DirtyChildElements( true );

			base.OnLeave( e );
		}
		
		/// <summary>
		/// Handles the <see cref="Control.KeyDown"/> event
		/// </summary>
		/// <param name="e">Event arguments</param>
		protected override void OnKeyDown(System.Windows.Forms.KeyEventArgs e)
		{
			// SSP 7/17/03 UWE354 UWE485
			// The key handling is done in OnEditorKeyDown so that the editor's OnKeyDown
			// only fires the event.
			// 

			// JJD 10/4/01
			// Call the base class's Event first
			base.OnKeyDown(e);

			// if the keydown has been handled by the base class don't contine
			if ( e.Handled )
				return;
		}
		
		/// <summary>
		/// Handles the <see cref="Control.KeyPress"/> event
		/// </summary>
		/// <param name="e">Event arguments</param>
		protected override void OnKeyPress(System.Windows.Forms.KeyPressEventArgs e)
		{
			// JJD 10/4/01
			// Call the base class's Event first
			base.OnKeyPress(e);

			// if the keydown has been handled by the base class don't contine
			if ( e.Handled )
				return;
		}

		#endregion //Base Class Overrides

		#region Properties

		/// <summary>
		/// Hides the <see cref="Control.Size"/> AmbientProperty.
		/// </summary>
		[Browsable( false )]
		protected override System.Drawing.Size DefaultSize
		{
			get
			{
				return new Size(defaultDropDownBasedControlWidth, 
					defaultDropDownBasedControlHeight);
			}
		}

		// SSP 3/8/03 UWE642 UWE622
		// Added the Value property back to the editors with text and drop down to
		// be consistent with the behavior of the ultra numeric editor.
		// 
		// ------------------------------------------------------------------------
		/// <summary>
		/// Allows you to get/set the current valud of the editor control.
		/// </summary>
		[Browsable( false )]
		[Bindable( true )]
		[LocalizedDescription("LD_EditorWithTextDropDownControlBase_P_Value")]
		[LocalizedCategory("LC_Data")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public new object Value
		{
			get
			{
				// SSP 2/6/05 BR02036
				// 
				object val;
				bool tmp = this.InternalGetValue( out val );
				return tmp ? val : this.Text;
			}

			set
			{
				// SSP 2/6/05 BR02036
				// 
				bool hasDataValue = this.InternalSetValue( value );

				if ( ! hasDataValue )
					this.Text = this.ControlEditor.DataValueToText( value, this.Owner, null );

				if ( null != this.ControlUIElement )
					this.ControlUIElement.DirtyChildElements( );

				this.NotifyPropChange( PropertyID.Value );
			}
		}

		/// <summary>
		/// Enables/disables the TextChanged event of the <b>UltraTextEditor</b> control
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable( false )]
		public new event EventHandler TextChanged
		{
			add
			{
				base.TextChanged += value;
			}
			remove
			{
				base.TextChanged -= value;
			}
		}

		#endregion //Properties

		#region Private/Internal Properties/Methods
		
		#region  Properties
		

		// SSP 8/30/04 - UltraWinEditors - Windows XP Style - From 4.3 QFE
		// Applied setting of the WindowsXPCommandButtonFeature to the combo and editors with drop downs.
		// 
		internal UIElementButtonStyle ButtonStyleResolved
		{
			get
			{
				return UIElementButtonStyle.Default == this.buttonStyle ? 
					UIElementButtonStyle.WindowsXPCommandButton : this.buttonStyle; 
			}
		}

		#endregion // Properties

		#region Resets/Shoulds
		/// <summary>
		/// Resets the DropDownButtonAlignment property of the UltraComboEditor to its
		/// default value.
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Advanced) ]		
		public void ResetDropDownButtonAlignment()
		{
			this.DropDownButtonAlignment = Infragistics.Win.ButtonAlignment.Right;
		}

		/// <summary>
		/// Resets the DropDownButtonDisplayStyle property of the UltraComboEditor
		/// to its default value.
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Advanced) ]		
		public void ResetDropDownButtonDisplayStyle()
		{
			this.DropDownButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always;

			this.ControlUIElement.DirtyChildElements(true);
		}
				
		/// <summary>
		/// Resets the DropDownStyle property to its default value.
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Advanced) ]		
		public void ResetDropDownStyle()
		{
			this.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown;
			this.mainElement.DirtyChildElements(true);
		}


		/// <summary>
		/// Resets the ButtonStyle property to its default value.
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Advanced) ]		
		public void ResetButtonStyle()
		{
			this.buttonStyle = Infragistics.Win.UIElementButtonStyle.Default;

			this.ControlUIElement.DirtyChildElements(true);
		}
	
		/// <summary>
		/// Determines whether the DropDownButtonAlignment property should be persisted.
		/// </summary>
		/// <returns>true if the value of the DropDownButtonAlignment property differs
		/// from the control's default.</returns>
		protected bool ShouldSerializeDropDownButtonAlignment()
		{
			return this.DropDownButtonAlignment != ButtonAlignment.Right;
		}

		/// <summary>
		/// Determines whether the DropDownButtonDisplayStyle property should be persisted.
		/// </summary>
		/// <returns>true if the value of the DropDownButtonDisplayStyle property differs
		/// from the control's default.</returns>
        protected bool ShouldSerializeDropDownButtonDisplayStyle()
		{
			return this.dropdownButtonDisplayStyle != ButtonDisplayStyle.Always;
		}

		/// <summary>
		/// Determines whether the ButtonStyle property should be persisted.
		/// </summary>
		/// <returns>true if the value of the ButtonStyle property differs
		/// from the control's default.</returns>
		protected bool ShouldSerializeButtonStyle()
		{
			return this.buttonStyle != Infragistics.Win.UIElementButtonStyle.Default;
		}

		/// <summary>
		/// Determines whether the DropDownStyle property should be persisted.
		/// </summary>
		/// <returns>true if the value of the DropDownStyle property differs
		/// from the control's default.</returns>
		protected bool ShouldSerializeDropDownStyle()
		{
			return this.dropdownStyle != Infragistics.Win.DropDownStyle.DropDown;
		}
        #endregion //Resets/Shoulds
        
        #endregion // Private/Internal Properties/Methods

		#endregion // Methods

		#region InternalOnLeave

		// SSP 5/28/03 UWE455
		// Added to make it easier to call the OnLeave without the e.
		//
		internal void InternalOnLeave( )
		{
			this.OnLeave( new EventArgs( ) );
		}

		#endregion // InternalOnLeave


		#region Combo Appearance related

		#region ResolveButtonAppearance

		/// <summary>
		/// Resolves the specified <see cref="AppearanceData"/> for the drop down button including (initializing) its child down button's appearance.
		/// </summary>
		/// <param name="appearance">Specifies the AppearanceData initialized by ResolveAppearance method</param>
		/// <param name="requestedProps">Specifies the AppearancePropFlags specified by the ResolveAppearance method.</param>
		public void ResolveButtonAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			// Merge in the button appearance.
			//
			if ( this.HasButtonAppearance )
				this.ButtonAppearance.MergeData( ref appearance, ref requestedProps );

			// if both backcolor and forecolor aren't set, use defaults
			if ( AppearancePropFlags.BackColor == ( requestedProps & AppearancePropFlags.BackColor ) &&
				! appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
			{
				appearance.BackColor = SystemColors.Control;
				requestedProps &= ~AppearancePropFlags.BackColor;
			}

			if ( AppearancePropFlags.BackColorDisabled == ( requestedProps & AppearancePropFlags.BackColorDisabled ) &&
				! appearance.HasPropertyBeenSet( AppearancePropFlags.BackColorDisabled ) )
			{
				appearance.BackColorDisabled = SystemColors.Control;
				requestedProps &= ~AppearancePropFlags.BackColorDisabled;
			}

			if ( AppearancePropFlags.ForeColor == ( requestedProps & AppearancePropFlags.ForeColor ) &&
				! appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) )
			{
				appearance.ForeColor = SystemColors.ControlText;
				requestedProps &= ~AppearancePropFlags.ForeColor;
			}

			if ( AppearancePropFlags.ForeColorDisabled == ( requestedProps & AppearancePropFlags.ForeColorDisabled ) &&
				! appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColorDisabled ) )
			{
				appearance.ForeColorDisabled = SystemColors.ControlDark;
				requestedProps &= ~AppearancePropFlags.ForeColorDisabled;
			}

			if ( AppearancePropFlags.BorderColor == ( requestedProps & AppearancePropFlags.BorderColor ) &&
				! appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor ) )
			{
				appearance.BorderColor = SystemColors.ControlDark;
				requestedProps &= ~AppearancePropFlags.BorderColor;
			}

			// SSP 9/1/04 - UWCore Fixed Formatting of UltraMaskedEdit
			// 
			if ( AppearancePropFlags.BorderColor3DBase == ( requestedProps & AppearancePropFlags.BorderColor3DBase )
				&& ! appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor3DBase ) )
			{
				appearance.BorderColor3DBase = SystemColors.Control;
				requestedProps &= ~AppearancePropFlags.BorderColor3DBase;
			}

			// Center the text and the image by default.
			//
			if ( AppearancePropFlags.TextHAlign == ( requestedProps & AppearancePropFlags.TextHAlign ) && ! appearance.HasPropertyBeenSet( AppearancePropFlags.TextHAlign ) )
			{
				appearance.TextHAlign = HAlign.Center;
				requestedProps &= ~AppearancePropFlags.TextHAlign;
			}

			if ( AppearancePropFlags.TextVAlign == ( requestedProps & AppearancePropFlags.TextVAlign ) && ! appearance.HasPropertyBeenSet( AppearancePropFlags.TextVAlign ) )
			{
				appearance.TextVAlign = VAlign.Middle;
				requestedProps &= ~AppearancePropFlags.TextVAlign;
			}

			if ( AppearancePropFlags.ImageHAlign == ( requestedProps & AppearancePropFlags.ImageHAlign ) && ! appearance.HasPropertyBeenSet( AppearancePropFlags.ImageHAlign ) )
			{
				appearance.ImageHAlign = HAlign.Center;
				requestedProps &= ~AppearancePropFlags.ImageHAlign;
			}

			if ( AppearancePropFlags.ImageVAlign == ( requestedProps & AppearancePropFlags.ImageVAlign ) && ! appearance.HasPropertyBeenSet( AppearancePropFlags.ImageVAlign ) )
			{
				appearance.ImageVAlign = VAlign.Middle;
				requestedProps &= ~AppearancePropFlags.ImageVAlign;
			}

			this.ResolveRemainingFontSettings( ref appearance, ref requestedProps );
		}

		#endregion // ResolveButtonAppearance

		#region ButtonAppearance Property

		/// <summary>		
		/// Returns an <see cref="AppearanceBase"/> instance containing the appearance attributes for the button portion of the editor. Changes made
		/// to the appearance are visible in the editor.
		/// </summary>
		/// <returns>An <see cref="AppearanceBase"/> object that contains the visual appearance attributes for the button portion of the editor.</returns>
		/// <remarks>
		/// <p class="body">The Appearance object contains all the visible attributes of the editor. Setting these properties establishes the editors 
		/// look. Appearance is a base object that holds all the appearance attributes as properties. TextBoxUIElement includes an Appearance 
		/// property that establishes the formatting for the editor elements. If the Appearance object is not explicitly set, the element displays with 
		/// the default property settings. Some of these default properties are inheritted from the control itself (i.e. Font, ForeColor, BackColor, 
		/// etc.). The default value of the Appearance properties will have the IsDefault member of the property set to true.</p>
		/// <p class="body">The UltraComboEditor exposes a ButtonAppearance property, which is used to set the the appearance attribute for the
		/// drop down button of the editor. Changes made to the appearance of the drop down button are visible in the UltraComboEditor</p>
		/// <p class="note"><b>Note:</b>  Throughout the control model, when 2 colors are available, the BackColor and ForeColor properties are overridden by the appearance properties for BackColor and ForeColor.  If an Appearance object is not assigned to the Appearance property of an object that uses them, then the object will use the BackColor and ForeColor properties of the control.</p>
		/// </remarks>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraComboEditor_P_ButtonAppearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Visible )]
		public Infragistics.Win.AppearanceBase ButtonAppearance
		{
			get
			{
				// if we don't currently have an apperance object create one
				//
				if (null == this.buttonAppearance)
				{
					this.buttonAppearance = new AppearanceHolder( );

					// Hook up the event
					//
					this.buttonAppearance.SubObjectPropChanged += new PropChangeEventHandler(this.SubObjectPropChangeHandler);
				}

				// return the appearance object
				//
				return this.buttonAppearance.Appearance;
			}

			set
			{
				if ( null == this.buttonAppearance || ! this.buttonAppearance.HasAppearance || value != this.buttonAppearance.Appearance )
				{
					// if we don't currently have an apperance holder object create one
					//
					if (null == this.buttonAppearance)
					{
						this.buttonAppearance = new AppearanceHolder( );

						// Hook up the event
						//
						this.buttonAppearance.SubObjectPropChanged += new PropChangeEventHandler(this.SubObjectPropChangeHandler);
					}

					// set the appearance, which should cause the PropChange event to fire
					//
					this.buttonAppearance.Appearance = value;

					// refresh the control
					//
					this.ControlUIElement.Invalidate( );
				}
			}
		}

		
		/// <summary>
		/// Indicates whether the <see cref="ButtonAppearance"/> property is set to its default value
		/// </summary>
		/// <seealso cref="ResetButtonAppearance"/>
		/// <seealso cref="ButtonAppearance"/>
		/// <seealso cref="Appearance"/>
		[Browsable( false ), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool HasButtonAppearance
		{
			get 
			{ 
				// if we don't have an appearance holder then we obviously don't have
				// an appearance
				//
				return null != this.buttonAppearance; 
			}
		}

		
		/// <summary>
		/// Returns a boolean indicating if the appearance property should be serialized, this is used by the 
		/// ComponentsPropertyPage.
		/// </summary>
		/// <returns>True if AppearanceHolder.Appearace should be serialized</returns>
		protected bool ShouldSerializeButtonAppearance()
		{		
			// if we don't have an apperance holder object then return false, or
			// if the appearance isn't set to be serialized
			//
			return this.HasButtonAppearance && this.buttonAppearance.ShouldSerialize(); 
		}

		
		/// <summary>
		/// Resets the <see cref="ButtonAppearance"/> object. The instance remains but its settings are returned to their defaults.
		/// </summary>
		/// <remarks>
		/// <p class="body">The Reset method of AppearanceHolder will reset the Appearance property to its
		/// default value by calling the Reset method on the Appearance object.
		/// This means that the base object will be allocated and its properties
		/// will be reset to their default values.</p>
		/// </remarks>
		/// <seealso cref="ButtonAppearance"/>
		/// <seealso cref="HasButtonAppearance"/>
		/// <seealso cref="Appearance"/>
		/// <seealso cref="AppearanceHolder"/>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetButtonAppearance( )
		{
			// if there is an appearance object, reset it
			//
			if ( this.HasButtonAppearance )
			{ 
				this.buttonAppearance.Reset( ); 
				this.ControlUIElement.DirtyChildElements( );
			}
		}

		
		#endregion // ButtonAppearance Property

		#endregion // Combo Appearance related

		#region Event handling

		#region SelectionChangeCommittedEventHandler
		/// <summary>
		/// Reference to the selection change committed event handler
		/// </summary>
		protected System.EventHandler SelectionChangeCommittedEventHandler
		{
			get
			{
				if (this.selectionChangeCommittedEventHandler == null)
					this.selectionChangeCommittedEventHandler = new System.EventHandler(this.OnSelectionChangeCommitted);

				return this.selectionChangeCommittedEventHandler;
			}
		}
		#endregion // SelectionChangeCommittedEventHandler

		#region OnSelectionChangeCommitted
		/// <summary>
		/// Called to process SelectionChangeCommitted events.
		/// </summary>
		/// <param name="sender">The object that initiated the event</param>
		/// <param name="args">The event arguments</param>
		/// <remarks>
		/// <p class="body">Overrides the OnSelectionChangeCommitted in EditorWithTextDropDownControlBase and 
		/// OnSelectionChangeCommitted method in EditorWithText that we added for our editor.</p>
		/// </remarks>
		protected virtual void OnSelectionChangeCommitted(object sender, System.EventArgs args) 
		{ 
			// This will just call the new internal function
			this.FireSelectionChangeCommitted( args );
		}

		
		/// <summary>
		/// Fires the SelectionChangeCommited event. Internal use only.
		/// </summary>
		/// <param name="e"></param>
		internal protected virtual void FireSelectionChangeCommitted ( EventArgs e) 
		{
			if ( null != this.SelectionChangeCommitted )
				this.SelectionChangeCommitted( this, e );
		}
		#endregion // OnSelectionChangeCommitted	

		#region SelectionChangedEventHandler
		/// <summary>
		/// Reference to the selection changeed event handler
		/// </summary>
		protected System.EventHandler SelectionChangedEventHandler
		{
			get
			{
				if (this.selectionChangedEventHandler == null)
					this.selectionChangedEventHandler = new System.EventHandler(this.OnSelectionChanged);

				return this.selectionChangedEventHandler;
			}
		}
		#endregion // SelectionChangedEventHandler

		#region OnSelectionChanged
		/// <summary>
		/// Called to process SelectionChanged events.
		/// </summary>
		/// <param name="sender">The object that initiated the event</param>
		/// <param name="args">The event arguments</param>
		protected virtual void OnSelectionChanged(object sender, System.EventArgs args) 
		{ 			
			// This will simply fire the SelectionChanged event
			// Virtual functions have a chance to intervene
			//
			this.FireSelectionChanged( args );
		}


		/// <summary>
		/// Fires the SelectionChanged event. Internal use only.
		/// </summary>
		/// <param name="e"></param>
		internal protected virtual void FireSelectionChanged ( EventArgs e) 
		{
			if ( null != this.SelectionChanged )
				this.SelectionChanged( this, e );
		}
		#endregion // OnSelectionChanged	

		#region OnValueChanged
		/// <summary>
		/// Called to processed embedded control ValueChanged notifications.
		/// </summary>
		/// <param name="sender">The object that initiated the event</param>
		/// <param name="args">The event arguments</param>
		/// <remarks>
		/// <p class="body">Overrides the OnValueChanged in TextEditorControlBase and 
		/// OnValueChanged method in EditorWithText that we added for our editor.</p>
		/// </remarks>
		protected override void OnValueChanged (object sender, System.EventArgs args)
		{
			if ( this.ControlEditor.IsValid && this.ControlEditor.Value != null )
			{
				SetText( this.ControlEditor.DataValueToText( this.ControlEditor.Value, this.Owner, null ) );

				// SSP 5/8/02 UWC119
				// If the edit text is empty and the edit is nullable then make the text be null, so
				// the text will show up as the NullText.
				//
				if ( string.Empty == this.ControlEditor.CurrentEditText && this.Nullable )
					this.SetText( null );

				// first we need to fire the text changed notification from our textChanged event
				base.OnTextChanged( new EventArgs() );
			}
			else if ( null == this.DataFilter || 
				DefaultableBoolean.True != this.ControlEditor.CanHandleConversionInternal( ConversionDirection.AfterDataConversionEvent ) )
				this.Text = string.Empty;
			else
			{
				// set the temp text
				this.textValue = string.Empty;
			}
			
			// set the Modified flag to indicate there are unsaved changes
			//
			this.Modified = true;

			// then fire the valueChanged on our base editcontrol
			this.FireValueChanged( args );


		}
		
		#endregion // OnValueChanged

		#region DropDown/AfterDropDown/AfterCloseUp

		#region Event Handlers

		/// <summary>
		/// Reference to the before drop down event handler
		/// </summary>
		protected System.ComponentModel.CancelEventHandler BeforeDropDownEventHandler
		{
			get
			{
				if (this.beforeDropDownEventHandler == null)
					this.beforeDropDownEventHandler = new System.ComponentModel.CancelEventHandler(this.OnBeforeDropDown);

				return this.beforeDropDownEventHandler;
			}
		}
		
		/// <summary>
		/// Reference to the drop down list event handler
		/// </summary>
		protected System.EventHandler AfterDropDownEventHandler
		{
			get
			{
				if (this.afterDropDownEventHandler == null)
					this.afterDropDownEventHandler = new System.EventHandler(this.OnAfterDropDown);

				return this.afterDropDownEventHandler;
			}
		}

		/// <summary>
		/// Reference to the drop down list clsed event handler
		/// </summary>
		protected System.EventHandler AfterCloseUpEventHandler
		{
			get
			{
				if (this.afterCloseUpEventHandler == null)
					this.afterCloseUpEventHandler = new System.EventHandler(this.OnAfterCloseUp);

				return this.afterCloseUpEventHandler;
			}
		}

		#endregion // Event Handlers

		#region OnBeforeDropDown

		/// <summary>
		/// Called to process BeforeDropDown events.
		/// </summary>
		/// <param name="sender">The object that initiated the event</param>
		/// <param name="args">The event arguments</param>
		protected virtual void OnBeforeDropDown(object sender, System.ComponentModel.CancelEventArgs args)
		{ 
			// This will simply fire the BeforeDropDown event, but will
			// allow overriding classes to hook in first
			//
			this.FireBeforeDropDown( args );
		}
		#endregion // OnBeforeDropDown
		
		#region OnAfterDropDown

		/// <summary>
		/// Called to process AfterDropDown events.
		/// </summary>
		/// <param name="sender">The object that initiated the event</param>
		/// <param name="args">The event arguments</param>
		protected virtual void OnAfterDropDown(object sender, System.EventArgs args) 
		{ 
			this.FireAfterDropDown( args );
		}
		#endregion // OnAfterDropDownList		

		#region OnAfterCloseUp
		/// <summary>
		/// Called to process AfterCloseUp events.
		/// </summary>
		/// <param name="sender">The object that initiated the event</param>
		/// <param name="args">The event arguments</param>
		protected virtual void OnAfterCloseUp(object sender, System.EventArgs args) 
		{ 
			this.FireAfterCloseUp( args );
		}
		#endregion // OnAfterCloseUp	

		#region FireEvents

		/// <summary>
		/// Fires the BeforeDropDown event. Internal use only.
		/// </summary>
		/// <param name="e"></param>
		internal protected virtual void FireBeforeDropDown ( System.ComponentModel.CancelEventArgs e) 
		{
			// SSP 5/7/02
			// Added the ability to abort the dropping down of the combo by canceling the
			// events.
			//
			if ( null != this.BeforeDropDown )
				this.BeforeDropDown( this, e );
		}

		/// <summary>
		/// Fires the AfterDropDown event. Internal use only.
		/// </summary>
		/// <param name="e"></param>
		internal protected virtual void FireAfterDropDown ( EventArgs e) 
		{
			if ( null != this.AfterDropDown )
				this.AfterDropDown( this, e );
		}

		/// <summary>
		/// Fires the AfterCloseUp event. Internal use only.
		/// </summary>
		/// <param name="e"></param>
		internal protected virtual void FireAfterCloseUp ( EventArgs e) 
		{
			if ( null != this.AfterCloseUp )
				this.AfterCloseUp( this, e );
		}

		#endregion // FireEvents

		#endregion // DropDown/AfterDropDown/AfterCloseUp
	
		#region EditControl Owner interface calls

		/// <summary>
		/// Called when the owner's implementation of the embeddable editor owner's <see cref="Infragistics.Win.IEmbeddableEditorOwner.OnKeyDown"/> method is called.
		/// </summary>
		/// <param name="sender">The Editor that initiated the event</param>
		/// <param name="args">The event arguments</param>
		protected override void OnEditorKeyDown(object sender, System.Windows.Forms.KeyEventArgs args)
		{
			//Fire the Base KeyDown
			this.OnKeyDown( args );

			if ( args.Handled )
				return;


			if (args.KeyData == Keys.F4)
			{
				if ( this.ControlEditor.IsDroppedDown )
					this.ControlEditor.CloseUp( );
				else
					this.ControlEditor.DropDown( );

				return;
			}

			if ( args.KeyData == Keys.Escape  && this.ControlEditor.IsDroppedDown )
				this.ControlEditor.CloseUp();

			// SSP 12/26/07 - BR29023
			// Tab key handling.
			//
			if ( args.KeyData == Keys.Tab || args.KeyData == ( Keys.Tab | Keys.Shift ) )
			{
				if ( this.ControlEditor.IsInEditMode && ! this.AlwaysInEditMode )
					this.ControlEditor.ExitEditMode( true, true );

				bool forward = true;

				if ( ( Keys.Shift & Control.ModifierKeys ) == Keys.Shift )
					forward = false;

				try
				{
					if ( TextEditorControlBase.IsOnUserControl( this ) )
					{
						dontEnterEditModeOnFocus = true;
						if ( this.Focus( ) )
							args.Handled = this.ProcessDialogKey( args.KeyData );

						return;
					}
				}
				finally 
				{
					dontEnterEditModeOnFocus = false;										
				}

				this.SetFocusToNextControl( forward );
				return;
			}

			IEmbeddableTextBoxListener listenerWithText = this.ControlEditor;
			listenerWithText.OnKeyDown( args );
		} // OnEditorKeyDown

		/// <summary>
		/// Handles the OnMouseDown event of the ControlEditor.
		/// </summary>
		/// <param name="sender">The Editor that initiated the event</param>
		/// <param name="e">The event arguments</param>
		private void OnEditorMouseDown( object sender, 
			Infragistics.Win.EmbeddableMouseDownEventArgs e )
		{
			// SSP 1/19/04 UWM2865
			// Set mouse handling to bypass while we are in the portion of mouse handling code  that
			// actually calls us.
			//
			try
			{
				this.bypassMouseHandlingValue = true;
			}
			finally
			{
				this.bypassMouseHandlingValue = false;
			}
		}
		/// <summary>
		/// Handles the OnMouseUp event of the ControlEditor.
		/// </summary>
		/// <param name="sender">The Editor that initiated the event</param>
		/// <param name="e">The event arguments</param>
		private void OnEditorMouseUp( object sender, 
			Infragistics.Win.EmbeddableMouseEventArgs e )
		{
			// SSP 1/19/04 UWM2865
			// Set mouse handling to bypass while we are in the portion of mouse handling code  that
			// actually calls us.
			//
			try
			{
				this.bypassMouseHandlingValue = true;
			}
			finally
			{
				this.bypassMouseHandlingValue = false;
			}
		}

		#endregion EditControl Owner interface calls

		#region Overidden Control Properties
						
		/// <summary>
		/// Retrieves the background color of the UltraComboEditor
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable( false )]
		public override System.Drawing.Color BackColor
		{
			get
			{
				return base.BackColor;
			}
			set
			{
				base.BackColor = value;
				this.Appearance.BackColor = value;
			}
		}



		/// <summary>
		/// Hides the <see cref="Control.BackgroundImage"/> AmbientProperty.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable( false )]
		public override System.Drawing.Image BackgroundImage
		{
			// SSP 4/25/02
			// Fixed the get and the set.
			//
			get 
			{ 
				return base.BackgroundImage; 
			}

			set
			{
				base.BackgroundImage = value;
				this.Appearance.ImageBackground = value;
			}
		}

		/// <summary>
		/// Hides the <see cref="Control.Font"/> AmbientProperty.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable( false )]
		public override System.Drawing.Font Font
		{
			get
			{
				return base.Font;
			}

			set
			{
				base.Font = value;

				// SSP 3/13/03 UWG2099
				// Fixed an exception causing bug with the Font property setter.
				//
				if ( null != base.Font )
				{
					this.Appearance.FontData.Name = base.Font.Name;
					this.Appearance.FontData.SizeInPoints = base.Font.SizeInPoints;
					this.Appearance.FontData.Bold = base.Font.Bold ? DefaultableBoolean.True : DefaultableBoolean.False;
					this.Appearance.FontData.Italic = base.Font.Italic ? DefaultableBoolean.True : DefaultableBoolean.False;
					this.Appearance.FontData.Strikeout = base.Font.Strikeout ? DefaultableBoolean.True : DefaultableBoolean.False;
					this.Appearance.FontData.Underline = base.Font.Underline ? DefaultableBoolean.True : DefaultableBoolean.False;
				}
			}
		}
		
		/// <summary>
		/// Retrieves the foreground color of the UltraComboEditor
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable( false )]
		public override System.Drawing.Color ForeColor
		{
			get
			{
				return base.ForeColor;
			}
			set
			{
				base.ForeColor = value;

				this.Appearance.ForeColor = value;
			}
		}

		/// <summary>
		/// Retrieves the cursor to use when the mouse pointer is over the UltraComboEditor
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable( false )]
		public override Cursor Cursor
		{
			// SSP 4/24/02
			// Fixed the get and the set.
			// 
			get
			{
				return base.Cursor;
			}

			set
			{
				base.Cursor = value;
				this.Appearance.Cursor = value;
			}
		}

		#endregion // Overidden Control Properties

		#region CreateOwner

		/// <summary>
		/// Called by the constructor of EmbeddableEditorBase-derived controls to instantiate a new 
		/// object that implments the <b>IEmbeddableEditorOwner</b> interface.
		/// </summary>
		/// <returns>An object that derives from EmbeddableEditorOwnerBase.</returns>
		/// <remarks>
		/// <p class="body">This method provides an opportunity for derived controls, e.g. UltraComboEditor, 
		/// to provide their own version of an embeddable editor owner control, e.g. EditorWithTextDropDownControlOwnerBase.</p>
		/// </remarks>
		protected override Infragistics.Win.EmbeddableEditorOwnerBase CreateOwner( )
		{
			return new EditorWithTextDropDownControlOwnerBase( this );
		}

		#endregion // CreateOwner

		// SSP 2/6/05 BR02036
		// 
		internal virtual bool InternalSetValue( object newVal )
		{
			return false;
		}

		// SSP 2/6/05 BR02036
		// 
		internal virtual bool InternalGetValue( out object val )
		{
			val = null;
			return false;
		}
		#endregion Event handling

	}
}
