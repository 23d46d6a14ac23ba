#region Using directives

using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Windows.Forms;
using System.Drawing;
using System.IO;
using Infragistics.Shared;
using System.Windows.Forms.Design;

#endregion Using directives

namespace Infragistics.Win.UltraWinEditors
{
    #region UltraOptionSet class
	/// <summary>
	/// A control that provides a set of mutually-exclusive options.
	/// </summary>
	[UltraLicense("UltraOptionSet")]
	[DefaultEvent("ValueChanged")]
    [DefaultProperty("Items")]
    [ToolboxBitmap(typeof(UltraOptionSet))]
	[LicenseProvider(typeof(Infragistics.Shared.UltraLicenseProvider))]
	[Designer(typeof(Infragistics.Win.UltraWinEditors.UltraOptionSetControlDesigner), typeof(IDesigner))]
	public class UltraOptionSet 
		: UltraControlBase
		, IProvidesEmbeddableEditor, 
		Infragistics.Shared.IUltraLicensedComponent, 
		ISupportInitialize
    {
		private Color transparentColor = Color.Transparent;
		private Infragistics.Shared.UltraLicense license = null;
		private Infragistics.Win.ValueList internalValueList = null;
        private Infragistics.Win.UIElementBorderStyle borderStyle = Infragistics.Win.UIElementBorderStyle.Default;

		private const int defaultCheckedIndex = -1;

		private System.ComponentModel.Container components = null;
		private UltraOptionSetUIElement mainElement = null;

		// Handler hooked up to the property change notifications of the sub objects
		//
		private Infragistics.Shared.SubObjectPropChangeEventHandler subObjectPropChangeHandler = null;
		private Infragistics.Win.OptionSetEditor optionSetEditor = null;
		private Infragistics.Win.OptionSetEditor providedEditor = null;
        private Infragistics.Win.AppearanceHolder appearanceHolder = null;
		private UltraOptionSetControlOwnerInfo ownerInfo = null;

		// Checked index returned while the control is being initialized.
		private int storedCheckedIndex = defaultCheckedIndex;

		private static readonly bool defaultUseMnemonics = false;
		private bool useMnemonics = defaultUseMnemonics;

		// Tracks whether the control is being initialized.
		private bool inInit = false;

        #region Events

		/// <summary>
		/// Occurs when the value of the control changes.
		/// </summary>
		[LocalizedDescription("LD_UltraOptionEditor_E_ValueChanged")]
		public event System.EventHandler ValueChanged;

        #endregion Events

        #region Constructor & Initialization

        /// <summary>
        /// Initializes a new instance of the <see cref="UltraOptionSet"/> class.
        /// </summary>
		public UltraOptionSet()
            : base()
		{
			// initialize license object
			//
			try
			{
				// A missing license file is swallowed so the control can still be constructed;
				// license then stays null and IUltraLicensedComponent.License returns null.
				license = LicenseManager.Validate( typeof(UltraOptionSet), this ) as Infragistics.Shared.UltraLicense;
			}
			catch ( FileNotFoundException )
			{
			}
            
			this.SetStyle(ControlStyles.SupportsTransparentBackColor, true);
			
			// initialize member variables
			//
			this.InitializeComponent();
		}

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
		}
        #endregion Constructor & Initialization

        #region Overrides

        #region OnKeyDown

        /// <summary>
        /// Raises the KeyDown notification through the owner of the editor.
        /// </summary>
        /// <param name="e">A <see cref="KeyEventArgs"/> that contains the event data.</param>
        protected override void OnKeyDown(KeyEventArgs e)
        {
            this.OwnerInfo.RaiseKeyDown(e);
        }

        #endregion
        
        #region OnGotFocus

        /// <summary>
        /// Gives the focus to the editor and notifies accessibility clients.
        /// </summary>
        /// <param name="e">Provides data for events such as GotFocus, LostFocus etc</param>
		protected override void OnGotFocus( System.EventArgs e )
		{
            this.OptionSetEditor.Focus();
            this.OnEditorAccessibleEventOccurred (AccessibleEvents.Focus);
            // Focus is passed to the editor and reported to accessibility clients before the base
            // raises GotFocus.
            base.OnGotFocus( e );
		}

        #endregion

        #region Dispose

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if ( this.components != null )
				{
					this.components.Dispose();
				}
			}

			if( this.optionSetEditor != null )
			{
                // The handler is detached before disposal so the disposed editor holds no
                // reference back to this control.
                this.optionSetEditor.ValueChanged -= new System.EventHandler( this.OptionEditor_ValueChanged );
                this.optionSetEditor.Dispose();
				this.optionSetEditor = null;
			}

			if ( this.providedEditor != null )
			{
				this.providedEditor.Dispose();
				this.providedEditor = null;
			}

			if ( this.mainElement != null )
			{
				this.mainElement.Dispose();
				this.mainElement = null;
			}

			base.Dispose( disposing );
		}

        #endregion

        #region OnCreateControl

        /// <summary>
        /// Called when the control is created
        /// </summary>
		protected override void OnCreateControl()
		{
			base.OnCreateControl();
			
			// Initialize the FocusedIndex property to the first item if 
			// no item is focused.
			//
			if (this.Items.Count > 0 && this.FocusedIndex == -1)
				this.FocusedIndex = 0;
		}

        #endregion

        #region ControlUIElement

		/// <summary>
		/// Called when the UIElement is required
		/// </summary>
		protected override ControlUIElementBase ControlUIElement
		{
			get
			{
				if ( this.mainElement == null )
				{
					this.mainElement = new UltraOptionSetUIElement( this );
				}

				return this.mainElement;
			}
		}

        #endregion

        #region ProcessMnemonic

        /// <summary>
        /// Responds to a call to ProcessMnemonic
        /// </summary>
        /// <param name="ch">mnemonic char </param>
        /// <returns>If true, indicates that the char has been processed</returns>
		protected override bool ProcessMnemonic( char ch )
		{
			if ( this.UseMnemonics )
			{
				// If focus cannot be taken, the mnemonic is reported as not handled and the base
				// is not asked.
				if ( this.Focus() )
				{
					for ( int i = 0; i < this.ValueList.ValueListItems.Count; i++ )
					{
						string text = this.ValueList.ValueListItems[ i ].DisplayText;

						if ( Control.IsMnemonic( ch, text ) )
						{
							// The first item whose display text matches the mnemonic is both
							// checked and focused; later matches are ignored.
							this.CheckedIndex = i;
							this.FocusedIndex = i;
							return true;
						}
					}
				}
				else
				{
					return false;
				}
			}

			return base.ProcessMnemonic( ch );
		}

        #endregion

        #region IsInputChar

        /// <summary>
        /// Determines if the given character is an input character that the control recognizes.
        /// </summary>
		protected override bool IsInputChar( char charCode )
		{
			// Alt-modified characters are left for mnemonic processing; every other character is
			// treated as input for the control.
			if ( ( Control.ModifierKeys & Keys.Alt ) == Keys.Alt )
				return false;

			return true;
		}

        #endregion

		#region CreateAccessibilityInstance

		/// <summary>
		/// Returns an instance of the <see cref="AccessibleObject"/> for this control.
		/// </summary>
		/// <returns>The AccessibleObject to use as the Control's AccessibleObject </returns>
		protected override AccessibleObject CreateAccessibilityInstance()
		{
			return new UltraOptionSetControlAccessibleObject( this );
		}

		#endregion // CreateAccessibilityInstance

        #endregion // Overrides
        
        #region Class UltraOptionSetControlAccessibleObject

        /// <summary>
        /// AccessibleObject class for the UltraOptionSet control.
        /// </summary>
        protected class UltraOptionSetControlAccessibleObject
            : Control.ControlAccessibleObject
        {
            /// <summary>
            /// Constructor. Creates a new instance of UltraOptionSetControlAccessibleObject.
            /// </summary>
            /// <param name="ownerControl">The control being proxied.</param>
            public UltraOptionSetControlAccessibleObject(UltraOptionSet ownerControl)
                : base(ownerControl)
            {
            }

            /// <summary>
            /// Gets the accessible role.
            /// </summary>
            public override AccessibleRole Role
            {
                get
                {
                    // An explicitly set AccessibleRole wins; otherwise the control is exposed as a
                    // list.
                    if (AccessibleRole.Default != this.Owner.AccessibleRole)
                        return this.Owner.AccessibleRole;

                    return AccessibleRole.List;
                }
            }

            /// <summary>
            /// Gets the option set that owns this accessible object.
            /// </summary>
            private UltraOptionSet OptionSet
            {
                get { return (UltraOptionSet)this.Owner; }
            }

            /// <summary>
            /// Returns the accessible child at the specified index.
            /// </summary>
            /// <param name="index">The index position of the child to return.</param>
            /// <returns>The accessible child object.</returns>
            public override AccessibleObject GetChild(int index)
            {
                // Child 0 is always the editor's accessible object, created once and cached.
                // Children 1 and 2 are the focused and selected objects, each present only while
                // the control is focused or has a checked item; higher indexes fall through to the
                // base after subtracting those three slots.
                if (0 == index)
                {
                    if (null == this.editor)
                        this.editor = this.OptionSet.OptionSetEditor.CreateAccessibilityInstance(this, this.OptionSet.OwnerInfo, this.OptionSet);

                    return this.editor;
                }

                index--;

                // If the control is not focused this slot is skipped, but index is still
                // decremented, so the numbering of later children does not shift with focus.
                if (0 == index && this.OptionSet.Focused)
                    return this.GetFocused();

                index--;

                if (0 == index && this.OptionSet.CheckedItem != null)
                    return this.GetSelected();

                index--;

                return base.GetChild(index);
            }

            /// <summary>
            /// Returns the number of direct children within this object.
            /// </summary>
            /// <returns>Number of children.</returns>
            public override int GetChildCount()
            {
                // Starts at 1 for the editor child, which is always present.
                int childCount = 1;

                if (this.OptionSet.Focused)
                    childCount++;

                if (this.OptionSet.CheckedItem != null)
                    childCount++;

                return childCount;
            }

            /// <summary>
            /// Gets or sets the value of an accessible object.
            /// </summary>
            public override string Value
            {
                get
                {
                    // GetChildCount is always at least 1, so the value always comes from the
                    // editor child.
                    if (0 < this.GetChildCount())
                        return this.GetChild(0).Value;

                    return base.Value;
                }
                set
                {
                    if (0 < this.GetChildCount())
                        this.GetChild(0).Value = value;
                    
                    // The base value is set as well as the editor child's, so both hold the new
                    // value.
                    base.Value = value;
                }
            }

            /// <summary>
            /// Returns the focused accessible object of the editor.
            /// </summary>
            public override AccessibleObject GetFocused()
            {
                return this.GetChild(0).GetFocused();
            }

            /// <summary>
            /// Returns the selected accessible object of the editor.
            /// </summary>
            public override AccessibleObject GetSelected()
            {
                return this.GetChild(0).GetSelected();
            }

            // private/internal fields
            private AccessibleObject editor = null;
        }
        #endregion // UltraOptionSetControlAccessibleObject

        #region UltraOptionSet Specific Public Methods

        #region ResetValueList

        /// <summary>
        /// Resets the <see cref="ValueList"/> property to its default value
        /// </summary>
        [EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetValueList()
		{
			this.ValueList.Reset();
		}

        #endregion

        #region ResetBorderStyle

        /// <summary>
        /// Resets the <see cref="BorderStyle"/> property to its default value
        /// </summary>
        [EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetBorderStyle()
		{
			this.borderStyle = Infragistics.Win.UIElementBorderStyle.Default;
			this.ControlUIElement.DirtyChildElements();
		}

        #endregion

        #region ShouldSerializeBorderStyle

        /// <summary>
        /// Returns true if the <see cref="BorderStyle"/> property has changed from its default value
        /// </summary>
		protected bool ShouldSerializeBorderStyle()
		{
			return this.borderStyle != Infragistics.Win.UIElementBorderStyle.Default;
		}

        #endregion

        #endregion

        #region UltraOptionSet Specific Internal Methods

        #region OptionSetEditor

        internal Infragistics.Win.OptionSetEditor OptionSetEditor
		{
			get
			{
				if ( this.optionSetEditor == null )
				{
					this.optionSetEditor = new Infragistics.Win.OptionSetEditor( this.OwnerInfo );
					this.optionSetEditor.ValueChanged += new System.EventHandler( this.OptionEditor_ValueChanged );
				}
				return this.optionSetEditor;
			}
		}

		private void OptionEditor_ValueChanged( System.Object sender, System.EventArgs e )
		{
			Infragistics.Win.IValueList valueList = this.ValueList;
			// SelectedIndex may be -1 when nothing is checked; the text passed on is whatever
			// GetText returns for that index.
			string newText = valueList.GetText( this.ValueList.SelectedIndex );

			if ( this.Text != newText )
			{
				// Set the base text directly so the value is not pushed back to the editor.
				//
				base.Text = newText;
			}

			if ( this.ValueChanged != null )
				this.ValueChanged( this, e );
		}
        #endregion

		#region IsDesignMode
		internal bool IsDesignMode
		{
			get
			{
				return this.DesignMode;
			}
		}
		#endregion

		#region BorderStyleResolved

		internal Infragistics.Win.UIElementBorderStyle BorderStyleResolved
		{
			get
			{
				// Default is shown as an inset border; the stored value stays Default so it is not
				// serialized.
				if ( this.borderStyle == Infragistics.Win.UIElementBorderStyle.Default )
					return Infragistics.Win.UIElementBorderStyle.Inset;

				return this.borderStyle;
			}
		}
		#endregion

        #endregion

        #region Properties

        #region Public Properties

        #region ImageTransparentColor

        /// <summary>
        /// Gets or sets the transparent color of the options.
        /// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraTextEditor_P_ImageTransparentColor")]
		public Color ImageTransparentColor 
		{
			get
			{
				return this.transparentColor;
			}
			set
			{
				if ( value != this.transparentColor )
				{
					this.transparentColor = value;

					this.ControlUIElement.DirtyChildElements( true );

					this.NotifyPropChange( PropertyID.ImageTransparentColor );
				}
			}
		}
        #endregion

        #region Value

        /// <summary>
        /// Gets or sets the value of the control.
        /// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public object Value
		{
			get
			{
				if ( this.CheckedItem == null )
					return null;

				return this.OptionSetEditor.GetDataFilteredDestinationValue( this.CheckedItem.DataValue, 
					ConversionDirection.EditorToDisplay,
					this.OwnerInfo, this );
			}
			set
			{
				this.VerifyEditorIsInEditMode( );

				this.OptionSetEditor.Value = value;
                
				if ( this.UIElement != null )
					this.UIElement.DirtyChildElements(true);
			}
		}

		/// <summary>
		/// Gets sets the CheckedItem object. Null value indicates that there is no checked item.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Infragistics.Win.ValueListItem CheckedItem
		{
			get 
			{
				this.VerifyCheckedIndex();
				
				if ( this.ValueList.SelectedIndex == -1 )
					return null;

				return this.ValueList.ValueListItems[ this.ValueList.SelectedIndex ];
			}
			set
			{
				this.VerifyEditorIsInEditMode( );

                // A null value with nothing checked falls into the loop, where no item equals
                // null, so the selection is left as it is.
                if ( value == null && this.CheckedIndex != -1 )
                    this.ValueList.SelectedIndex = -1;
                else
                {
                    for ( int i = 0; i < this.ValueList.ValueListItems.Count; i++ )
					{
						// An item not found in the list leaves the current selection unchanged.
						if ( this.ValueList.ValueListItems[ i ].Equals( value ) )
						{
							this.ValueList.SelectedIndex = i;
							break;
						}
					}
				}

				// Initialize the FocusedIndex property to the checked index if no 
				// item is currently focused.
				//
				if ( this.FocusedIndex == -1 && this.CheckedIndex > -1 )
					this.FocusedIndex = this.CheckedIndex;
			}
		}

		/// <summary>
		/// Gets or sets the index of the selected item of the option set.
		/// </summary>
		[LocalizedCategory("LC_Data")]
		[LocalizedDescription("LD_UltraOptionSet_P_CheckedIndex")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public int CheckedIndex
		{
			get
			{
				// While initializing, return the stored checked index.
				//
				if ( this.inInit )
					return this.storedCheckedIndex;

				this.VerifyCheckedIndex();

				return this.ValueList.SelectedIndex;
			}
			set
			{
				// While initializing, store the index so EndInit can apply it.
				//
				if ( this.inInit )
				{
					this.storedCheckedIndex = value;
					return;
				}

				this.VerifyEditorIsInEditMode( );

				// Any index of -1 or past the last item maps to a null value, which unchecks every
				// item. Other negative values are not caught here and index the items collection
				// directly.
				object switchValue = 
					( value == -1 || value > this.Items.Count - 1 ) ? 
					null : this.ValueList.ValueListItems[ value ].DataValue;

				this.OptionSetEditor.Value = switchValue;

				// Initialize the FocusedIndex property to the checked index if no 
				// item is currently focused.
				//
				if ( this.FocusedIndex == -1 && this.CheckedIndex > -1 )
					this.FocusedIndex = this.CheckedIndex;
			}
		}

		/// <summary>
		/// Gets or sets the index of the focused item of the option set.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int FocusedIndex
		{
			get
			{
				return this.OptionSetEditor.FocusedIndex;
			}
			set
			{
				this.OptionSetEditor.FocusedIndex = value;

				this.NotifyPropChange( PropertyID.FocusedIndex );
			}
		}

		/// <summary>
		/// Returns the collection of the items to be displayed mutually-exclusive way.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraOptionSet_P_Items")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public Infragistics.Win.ValueListItemsCollection Items
        {
            get
            {
                return this.ValueList.ValueListItems;
            }
        }

		/// <summary>
		/// Gets or sets the value list object associated with this option set.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public Infragistics.Win.ValueList ValueList
		{
			get
			{
				if ( this.internalValueList == null )
				{
					this.internalValueList = new Infragistics.Win.ValueList( );
                    ((Infragistics.Win.IValueList)this.internalValueList).Activate(this.OptionSetEditor);
					this.internalValueList.ListChanged += new Infragistics.Win.ValueListChangedEventHandler( this.ValueList_ListChanged );
					this.internalValueList.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
				return this.internalValueList;
			}
			set
			{
				// Handlers are detached from the old list first so it no longer raises repaints or
				// property notifications on this control.
				if ( this.internalValueList != null )
				{
					this.internalValueList.ListChanged -= new Infragistics.Win.ValueListChangedEventHandler( this.ValueList_ListChanged );
					this.internalValueList.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				}

				if ( value != null )
				{
					this.internalValueList = value;
					((Infragistics.Win.IValueList)this.internalValueList).Activate(this.OptionSetEditor);
					this.internalValueList.ListChanged += new Infragistics.Win.ValueListChangedEventHandler( this.ValueList_ListChanged );
					this.internalValueList.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
				else
				{
					// A null assignment clears the field; the next read of ValueList then creates
					// a fresh internal list and attaches handlers to it.
					this.internalValueList = value;
				}

				// Any previous check refers to the old list, so the checked item is cleared after
				// swapping lists.
				this.CheckedItem = null;

				this.ControlUIElement.DirtyChildElements(true);
			}
		}

		/// <summary>
		/// Returns the appearance object for the option set items.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraOptionSet_P_ItemAppearance")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public AppearanceBase ItemAppearance
		{
			get
			{
				return this.ValueList.Appearance;
			}
			set
			{
				if ( value != this.ValueList.Appearance )
				{
					this.ValueList.Appearance = value;
				}
			}
		}
        #endregion

        #region Appearance

        /// <summary>
        /// Returns the appearance object for the option set (for the border)
        /// </summary>
        [LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraOptionSet_P_Appearance")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public AppearanceBase Appearance
        {
            get
            {
				if ( this.appearanceHolder == null )
				{
					this.appearanceHolder = new AppearanceHolder( );
					this.appearanceHolder.SubObjectPropChanged += 
						this.SubObjectPropChangeHandler;
				}

                return this.appearanceHolder.Appearance;
            }
            set 
            {
                // An assignment also goes through when no appearance exists yet, so a first
                // assignment equal to the current one is still stored and notified.
                if ( null == this.appearanceHolder || 
					!this.appearanceHolder.HasAppearance ||
					value != this.appearanceHolder.Appearance	)
                {
					if ( null == this.appearanceHolder )
					{
						this.appearanceHolder = new AppearanceHolder( );
						this.appearanceHolder.SubObjectPropChanged += 
							this.SubObjectPropChangeHandler;
					}
                    
					this.appearanceHolder.Appearance = value;

                    this.NotifyPropChange( Infragistics.Win.ColorPickerEditorPropertyIds.Appearance );
                }
            }
        }

		/// <summary>
		/// Gets a value indicating whether an Appearance object has been created and assigned to the UltraOptionSet object.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
        [DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable( false )]
		public bool HasAppearance
		{
			get
			{
				return this.appearanceHolder != null && this.appearanceHolder.HasAppearance;
			}
		}

        #endregion // Appearance

		#region BorderStyle
		/// <summary>
		/// Returns or sets the border style for the control.
		/// </summary>
		[LocalizedDescription("LD_UltraOptionSet_P_BorderStyle")]
		[LocalizedCategory("LC_Appearance")]
		public Infragistics.Win.UIElementBorderStyle BorderStyle
		{
			get { return this.borderStyle; }
			set 
			{ 
				if ( value != this.borderStyle )
				{
					this.borderStyle = value;

					this.ControlUIElement.DirtyChildElements();

					this.NotifyPropChange( PropertyID.BorderStyle );
				}
			}
		}
		#endregion
        
        #region IsInputKey

        /// <summary>
        /// Determines whether the specified key is a regular input key or a special key that requires preprocessing.
        /// </summary>
        /// <param name="keyData">One of the <see cref="Keys"/> values.</param>
        /// <returns>true if the specified key is a regular input key; otherwise, false.</returns>
		protected override bool IsInputKey( Keys keyData )
		{				
			return this.OptionSetEditor.IsInputKey( keyData );
		}

        #endregion

		#region UseMnemonics

		/// <summary>
		/// Gets or sets whether mnemonics in the item texts check and focus the corresponding item.
		/// </summary>
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LD_UltraOptionSet_P_UseMnemonics")]
		public bool UseMnemonics
		{
			get { return this.useMnemonics; }
			set
			{
				if ( value != this.useMnemonics )
				{
					this.useMnemonics = value;

					this.NotifyPropChange( PropertyID.UseMnemonics );

					if ( this.UIElement != null )
						this.UIElement.DirtyChildElements(true);
				}
			}
		}

        /// <summary>
        /// Determines whether the <see cref="UseMnemonics"/> property should be persisted.
        /// </summary>
        [EditorBrowsable( EditorBrowsableState.Advanced )]
		public bool ShouldSerializeUseMnemonics()
		{
			return this.UseMnemonics != UltraOptionSet.defaultUseMnemonics;
		}

        /// <summary>
        /// Resets the <see cref="UseMnemonics"/> property to its default value
        /// </summary>
        [EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetUseMnemonics()
		{
			this.UseMnemonics = UltraOptionSet.defaultUseMnemonics;
		}
		#endregion

		#region OnLeaveEditor

		/// <summary>
		/// Called when an editor leaves an edit mode. There is no need to ever call this method. When an 
		/// editor leaves an edit mode, it will call this method on its owner.
		/// </summary>
		/// <param name="editor">Editor that is leaving the edit mode.</param>
		public void OnLeaveEditor( EmbeddableEditorBase editor )
		{
			// The check reads OptionSetEditor, but the exit is requested on the cloned Editor.
			if ( this.OptionSetEditor.IsInEditMode )
			{
				// force exit edit mode
				//
				this.Editor.ExitEditMode( true, true );
				this.ControlUIElement.DirtyChildElements();
			}
		}
		#endregion	// OnLeaveEditor
        #region OwnerInfo

        /// <summary>
		/// Returns data filter info of this option set.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		internal EmbeddableEditorOwnerBase OwnerInfo
		{
			get
			{
				if ( this.ownerInfo == null )
				{
					this.ownerInfo = new UltraOptionSetControlOwnerInfo( this );
				}

				return this.ownerInfo; 
			}
		}
		#endregion	// OwnerInfo

        #region Editor

        /// <summary>
		/// Returns the editor associated with this control.
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public EmbeddableEditorBase Editor
		{
			get
			{
				if ( this.providedEditor == null )
				{
					// The provided editor is a clone, so it is a separate object from the one that
					// draws the control and raises ValueChanged.
					this.providedEditor = this.OptionSetEditor.Clone( this.OwnerInfo ) as Infragistics.Win.OptionSetEditor;
				}
				return this.providedEditor;
			}
		}
		#endregion	// Editor
				#region ResolveItemAppearance

		/// <summary>
		/// Resolves the appearance of the option set items.
		/// </summary>
		/// <param name="appearance">Resolved appearance settings</param>
		/// <param name="requestedProps">Properties to be resolved</param>
		public void ResolveItemAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			if ( this.ValueList.HasAppearance )
				this.ValueList.Appearance.MergeData( ref appearance, ref requestedProps );

			// Each default applies only to a property requested and still unset after merging the
			// item appearance, and clears its request flag so later resolvers skip it.
			if ( 0 != ( requestedProps & AppearancePropFlags.BackColor ) )
			{
				if ( !appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
				{
					// Items default to a transparent back color so the control background shows
					// through.
					appearance.BackColor = Color.Transparent;
					requestedProps &= ~AppearancePropFlags.BackColor;
				}
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.BackColorDisabled ) )
			{
				if ( !appearance.HasPropertyBeenSet( AppearancePropFlags.BackColorDisabled ) )
				{
					appearance.BackColorDisabled = SystemColors.Control;
					requestedProps &= ~AppearancePropFlags.BackColorDisabled;
				}
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.ForeColor ) )
			{
				if ( !appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) )
				{
					appearance.ForeColor = SystemColors.ControlText;
					requestedProps &= ~AppearancePropFlags.ForeColor;
				}
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.ForeColorDisabled ) )
			{
				if ( !appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColorDisabled ) )
				{
					appearance.ForeColorDisabled = SystemColors.ControlDark;
					requestedProps &= ~AppearancePropFlags.ForeColorDisabled;
				}
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.BorderColor ) )
			{
				if ( !appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor ) )
				{
					appearance.BorderColor = SystemColors.WindowText;
					requestedProps &= ~AppearancePropFlags.BorderColor;
				}
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.TextHAlign ) )
			{
				if ( !appearance.HasPropertyBeenSet( AppearancePropFlags.TextHAlign ) )
				{
					appearance.TextHAlign = HAlign.Left;
					requestedProps &= ~AppearancePropFlags.TextHAlign;
				}
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.TextVAlign ) )
			{
				if ( !appearance.HasPropertyBeenSet( AppearancePropFlags.TextVAlign ) )
				{
					appearance.TextVAlign = VAlign.Middle;
					requestedProps &= ~AppearancePropFlags.TextVAlign;
				}
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.ImageHAlign ) )
			{
				if ( !appearance.HasPropertyBeenSet( AppearancePropFlags.ImageHAlign ) )
				{
					appearance.ImageHAlign = HAlign.Left;
					requestedProps &= ~AppearancePropFlags.ImageHAlign;
				}
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.ImageVAlign ) )
			{
				if ( !appearance.HasPropertyBeenSet( AppearancePropFlags.ImageVAlign ) )
				{
					appearance.ImageVAlign = VAlign.Middle;
					requestedProps &= ~AppearancePropFlags.ImageVAlign;
				}
			}
		}

		#endregion		// ResolveItemAppearance
		
		#region ResolveAppearance

		/// <summary>
		/// Resolves the appearance of the option set.
		/// </summary>
		/// <param name="appearance">Resolved appearance settings</param>
		/// <param name="requestedProps">Properties to be resolved</param>
		public void ResolveAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			// Only the disabled colors get defaults here; other requested properties are left for
			// further resolution.
			if ( this.HasAppearance )
				this.Appearance.MergeData( ref appearance, ref requestedProps );

			if ( 0 != ( requestedProps & AppearancePropFlags.BackColorDisabled ) )
			{
				if ( !appearance.HasPropertyBeenSet( AppearancePropFlags.BackColorDisabled ) )
				{
					appearance.BackColorDisabled = SystemColors.Control;
					requestedProps &= ~AppearancePropFlags.BackColorDisabled;
				}
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.ForeColorDisabled ) )
			{
				if ( !appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColorDisabled ) )
				{
					appearance.ForeColorDisabled = SystemColors.ControlDark;
					requestedProps &= ~AppearancePropFlags.ForeColorDisabled;
				}
			}
		}

		#endregion		// ResolveAppearance
        #region SubObjectPropChangeHandler

        /// <summary>
        /// Returns the handler for the property change notifications of the sub objects.
        /// </summary>
        protected Infragistics.Shared.SubObjectPropChangeEventHandler SubObjectPropChangeHandler
		{
			get
			{
				if ( this.subObjectPropChangeHandler == null )
				{
					this.subObjectPropChangeHandler = new Infragistics.Shared.SubObjectPropChangeEventHandler( this.OnSubObjectPropChanged );
				}
				return this.subObjectPropChangeHandler; 
			}
		}

        /// <summary>
        /// Called when a property of a sub object changes.
        /// </summary>
        /// <param name="propChangeInfo">Information about the property change.</param>
		protected void OnSubObjectPropChanged( Infragistics.Shared.PropChangeInfo propChangeInfo )
		{
			// Changes before the control is created cause no repaint and no notification.
			if ( this.Created )
			{
				// Every sub-object change is reported under the Appearance id, whether it came
				// from the control appearance or the item value list.
				PropertyID id = PropertyID.Appearance;

				if ( this.HasAppearance &&
					propChangeInfo.Source == this.appearanceHolder.RootAppearance )
				{
					this.ControlUIElement.DirtyChildElements();
				}
				else if ( this.ValueList.HasAppearance &&
					propChangeInfo.Source == this.ValueList )
				{
					this.ControlUIElement.DirtyChildElements();
				}

				this.NotifyPropChange( id, propChangeInfo );
			}
		}
        #endregion

        #region ShouldSerializeAppearance

        /// <summary>
        /// Determines if the Appearance property should be serialized by the code generator in InitializeComponent.
        /// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public bool ShouldSerializeAppearance()
		{
            return this.HasAppearance && this.appearanceHolder.ShouldSerialize();
		}
        #endregion

        #region ResetAppearance

        /// <summary>
        /// Removes the custom appearance associated with the object and resulting in the use of the default appearance properties.
        /// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetAppearance()
		{
			if ( this.HasAppearance )
			{
				this.appearanceHolder.Reset();

				this.NotifyPropChange( Infragistics.Win.ColorPickerEditorPropertyIds.Appearance );

				this.Invalidate();
			}
		}
        #endregion

		#region ResetItemAppearance

		/// <summary>
		/// Removes the custom appearance associated with the items and resulting in the use of the default appearance properties.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetItemAppearance()
		{
			if ( this.ValueList.HasAppearance )
			{
				this.ValueList.ResetAppearance();

				this.NotifyPropChange( Infragistics.Win.ColorPickerEditorPropertyIds.Appearance );

				this.Invalidate();
			}
		}
		#endregion
        #region GetItemText

        /// <summary>
		/// Returns display text for the item associated with the given data value.
		/// </summary>
		/// <param name="item">Data value</param>
		/// <returns>The display text of the item.</returns>
		public string GetItemText( object item )
		{
			return this.ValueList.GetItemText( item );
		}
		#endregion GetItemText

		#region VerifyCheckedIndex

		private void VerifyCheckedIndex()
		{
			// The items collection can shrink after an item was selected; an index past the end is
			// reset to -1 so CheckedItem never indexes out of range.
			if ( this.ValueList.SelectedIndex >= this.ValueList.ValueListItems.Count )
			{
				this.ValueList.SelectedIndex = -1;
			}
		}
		#endregion VerifyCheckedIndex
        #region ResyncValueListContents

        private void ResyncValueListContents()
		{
			if ( this.internalValueList == null )
				return;

			// The checked item is captured before the resync so it can be found again by equality
			// afterwards; if it is no longer in the list the selected index is left as the resync
			// set it.
			Infragistics.Win.ValueListItem checkedValue = this.ValueList.SelectedItem as Infragistics.Win.ValueListItem;

			this.internalValueList.ReSyncContents();

			for ( int i = 0; i < this.ValueList.ValueListItems.Count; i++ )
			{
				if ( this.ValueList.ValueListItems[i].Equals( checkedValue ) )
				{
					this.ValueList.SelectedIndex = i;
					break;
				}
			}
		}
        #endregion

        #region VerifyEditorIsInEditMode

		/// <summary>
		/// Makes sure the UI elements are verified when the editor is not in edit mode.
		/// </summary>
		private void VerifyEditorIsInEditMode( )
		{
			// While editing, the editor owns the elements; outside edit mode the elements are
			// dirtied and re-verified so the editor state matches the control before a value is
			// changed.
			if ( this.OptionSetEditor.IsInEditMode )
				return;

			if ( this.UIElement != null )
			{
				this.UIElement.DirtyChildElements( false );
				this.UIElement.VerifyChildElements( true );
			}
		}

		#endregion // VerifyEditorIsInEditMode

		#region ValueList_ListChanged

		private void ValueList_ListChanged( object sender, ValueListChangedEventArgs e )
		{
			// List changes before the UI element exists, or while no value list is set, need no
			// resync or repaint.
			if ( ! ( this.mainElement == null || this.internalValueList == null ) )
			{
				this.ResyncValueListContents( );

				this.mainElement.DirtyChildElements( true  );
			}
		}

		#endregion // ValueList_ListChanged

		#endregion // Public Properties

        #region Protected

		#region About

		/// <summary>
		/// Displays the About dialog at design time.
		/// </summary>
		[Editor(typeof(Infragistics.Shared.AboutDialogEditor), typeof(System.Drawing.Design.UITypeEditor))]
		[DesignOnly(true)]
		[LocalizedDescription("LD_UltraOptionSet_P_About")]
		[LocalizedCategory("LC_Design")]
		[EditorBrowsable( EditorBrowsableState.Never )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[ParenthesizePropertyName(true)]
		public object About
		{
			get
			{
				return null;
			}
		}
		#endregion About

		#endregion // Protected

		#endregion Properties

        #region IUltraLicensedComponent API

        /// <summary>
        /// Returns the license associated with this component.
        /// </summary>
		Infragistics.Shared.UltraLicense IUltraLicensedComponent.License
		{
			get { return license; }
		}

        #endregion IUltraLicensedComponent API

		#region Hide Base Properties

		#region BackgroundImage
		/// <summary>
		///  Returns or sets the background image.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		[Browsable( false )]
		public override Image BackgroundImage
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
		#endregion BackgroundImage
		#region Text
		/// <summary>
		/// Returns or sets the text associated with the control.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		[Browsable( false )]
		public override string Text
		{
			get
			{
				return base.Text;
			}
            set
            {
				this.VerifyEditorIsInEditMode( );

				// Get a handle on the ValueList
                //
                Infragistics.Win.IValueList valueList = this.ValueList;

                // If the ValueList is available, look up the value matching
                // the text and update the checked item accordingly.
				//
                if ( valueList != null )
                {
					// Get the checkedIndex associated with the string
					//
					int newCheckedIndex = this.CheckedIndex;
					// GetValue updates newCheckedIndex by reference; a result of -1 means the text
					// matched no item, so the base text is cleared instead of keeping text that
					// has no matching item.
					object newCheckedItem = valueList.GetValue( value, ref newCheckedIndex );

					// The value is valid if the checkedIndex returned is greater than -1
					//
					if ( newCheckedIndex > -1 )
						base.Text = value;
					else
						base.Text = string.Empty;

					// The looked-up value is pushed to the editor even when no item matched, so an
					// unmatched text also unchecks the current item.
					this.OptionSetEditor.Value = newCheckedItem;
                }
            }
		}
		#endregion Text
		#region ForeColor
		/// <summary>
		/// Returns or sets the foreground color of the control.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		[Browsable( false )]
		public override Color ForeColor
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
		#endregion ForeColor

		#region Font
		/// <summary>
		/// Returns or sets a value that determines the default font of the control.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		[Browsable( false )]
		public override Font Font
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
		#endregion Font

        #region ItemSpacingHorizontal

        /// <summary>
		/// Returns or sets the horizontal spacing between options.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraOptionSet_P_ItemSpaceHorizontal")]
		public int ItemSpacingHorizontal
		{
			get
			{
				return this.OptionSetEditor.HorizontalItemSpacing;
			}
			set
			{
				this.OptionSetEditor.HorizontalItemSpacing = value;
				this.ControlUIElement.DirtyChildElements(true);
			}
		}

        #endregion

        #region ItemSpacingVertical

        /// <summary>
		/// Returns or sets the vertical spacing between options.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraOptionSet_P_ItemSpacingVertical")]
		public int ItemSpacingVertical
		{
			get
			{
				return this.OptionSetEditor.VerticalItemSpacing;
			}
			set
			{
				this.OptionSetEditor.VerticalItemSpacing = value;
				this.ControlUIElement.DirtyChildElements(true);
			}
		}

        #endregion

        #region TextIndentation

        /// <summary>
		/// Returns or sets the indentation of the option text from the option image.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraOptionSet_P_TextIndentation")]
		public int TextIndentation
		{
			get
			{
				return this.OptionSetEditor.TextIndentation;
			}
			set
			{
				this.OptionSetEditor.TextIndentation = value;
				this.ControlUIElement.DirtyChildElements(true);
			}
		}

        #endregion

        #region ItemOrigin

        /// <summary>
		/// Returns or sets the item origin for all individual options.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraOptionSet_P_ItemOrigin")]
		public System.Drawing.Point ItemOrigin
		{
			get { return this.OptionSetEditor.ItemOrigin; }
			set 
			{  
				this.OptionSetEditor.ItemOrigin = value;
				this.ControlUIElement.DirtyChildElements(true);
			}
		}
        #endregion

        #endregion

		#region Shouldserialize and Reset functions
		/// <summary>
		/// Returns true if the <see cref="ImageTransparentColor"/> property has changed from its default value
		/// </summary>
		protected bool ShouldSerializeImageTransparentColor()
		{
			return this.transparentColor != Color.Transparent;
		}

		/// <summary>
		/// Resets the <see cref="ImageTransparentColor"/> property to its default value
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetImageTransparentColor()
		{
			this.transparentColor = Color.Transparent;
			this.ControlUIElement.DirtyChildElements();
		}

		/// <summary>
		/// Determines whether the control should serialize its ItemSpacingHorizontal property.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public bool ShouldSerializeItemSpacingHorizontal( )
		{
			return this.OptionSetEditor.ShouldSerializeHorizontalItemSpacing( );
		}

		/// <summary>
		/// Resets the spacing between the items (columnar) back to the default setting.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetItemSpacingHorizontal()
		{
			this.OptionSetEditor.ResetHorizontalItemSpacing();
		}

		/// <summary>
		/// Determines whether the control should serialize its ItemSpacingVertical property.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public bool ShouldSerializeItemSpacingVertical( )
		{
			return this.OptionSetEditor.ShouldSerializeVerticalItemSpacing( );
		}

		/// <summary>
		/// Resets the spacing between the items (rows) back to the default setting.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetItemSpacingVertical()
		{
			this.OptionSetEditor.ResetVerticalItemSpacing();
		}

		/// <summary>
		/// Determines whether the control should serialize its ItemOrigin property.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public bool ShouldSerializeItemOrigin( )
		{
			return this.OptionSetEditor.ShouldSerializeItemOrigin( );
		}

		/// <summary>
		/// Resets the default spacing between each individual ultraoptionset item and the left border back to it default setting.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetItemOrigin()
		{
			this.OptionSetEditor.ResetItemOrigin();
		}
        
		/// <summary>
		/// Determines whether the control should serialize its TextIndentation property.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public bool ShouldSerializeTextIndentation( )
		{
			return this.OptionSetEditor.ShouldSerializeTextIndentation( );
		}

		/// <summary>
		/// Resets the default spacing between the text of the item and the item back to it default setting.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetTextIndentation()
		{
			this.OptionSetEditor.ResetTextIndentation();
		}

		/// <summary>
		/// Returns true if the <see cref="CheckedIndex"/> property has changed from its default value
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public bool ShouldSerializeCheckedIndex()
		{
			// Reads CheckedIndex, so during initialization this reflects the stored pending index.
			return this.CheckedIndex != defaultCheckedIndex;
		}

		/// <summary>
		/// Resets the currently checked index to -1.
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void ResetCheckedIndex()
		{
			this.CheckedIndex = defaultCheckedIndex;
		}

		#endregion // Shouldserialize and Reset functions

        #region Overrides

        #region DefaultSize
		/// <summary>
		/// Returns the default size of the control
		/// </summary>
		protected override Size DefaultSize
		{
			get
			{
				return new Size(96, 32);
			}
		}
		#endregion DefaultSize

		#region UIElement
		/// <summary>
		/// Returns the UIElement associated with the control.
		/// </summary>
		[Browsable( false )]
		public Infragistics.Win.UIElement UIElement
		{
			get
			{
				return this.ControlUIElement;
			}
		}
		#endregion UIElement
        #endregion

		#region ISupportInitialize support functions

		#region BeginInit

		/// <summary>
		/// Called before data is initialized for the control.
		/// </summary>
		public void BeginInit( )
		{
			// Flag that we are in the initialization mode.
			this.inInit = true;
		}

		#endregion //BeginInit

		#region EndInit

		/// <summary>
		/// Called after data is initialized for the control.
		/// </summary>
		public void EndInit( )
		{
			// Flag that we are out of the initialization mode.
			this.inInit = false;

			// Apply the checked index stored during initialization.
			if ( this.storedCheckedIndex != defaultCheckedIndex )
				this.CheckedIndex = this.storedCheckedIndex;
		}
		#endregion //EndInit

		#endregion //ISupportInitialize support functions

		#region DataFilter

		/// <summary>
		/// Returns or sets the data filter that is applied to the values during the edit operation. Returns an object that implements <see cref="IEditorDataFilter"/>.
		/// </summary>
		[DefaultValue( null )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public IEditorDataFilter DataFilter
		{
			get
			{
				// Editor and OptionSetEditor are separate instances that each hold a filter; the
				// setter keeps both assigned to the same object and this getter throws if they
				// ever differ.
				IEditorDataFilter df = this.Editor.DataFilter;
				if ( df != this.OptionSetEditor.DataFilter )
					throw new Exception( "Internal error: internal and external editors don't have same data filter. " );
				return df;
			}
			set
			{
				this.Editor.DataFilter = value;
				this.OptionSetEditor.DataFilter = value;
			}
		}

		#endregion // DataFilter

		#region Notification of accessibility events

		/// <summary>
		/// Notification of accessibility events.
		/// </summary>
		/// <param name="eventId">Accessibility event identifier.</param>
		protected internal virtual void OnEditorAccessibleEventOccurred(AccessibleEvents eventId)
		{
			// Bail out if the O/S handle hasn't been created yet.
			if (!this.IsHandleCreated)
				return;

			// Notify the accessibility clients of the change.
			switch (eventId)
			{
                case AccessibleEvents.Selection:
					this.AccessibilityNotifyClients(eventId, this.AccessibleIndexCheckedItem);
					break;
				case AccessibleEvents.Reorder:
					this.AccessibilityNotifyClients(eventId, 0);
					break;
				case AccessibleEvents.ValueChange:
					this.AccessibilityNotifyClients(eventId, this.AccessibleIndexCheckedItem);
					break;
				case AccessibleEvents.Focus:
					this.AccessibilityNotifyClients(eventId, this.AccessibleIndexFocusedItem);
					break;
			}
		}

		/// <summary>
		/// Returns the underlying index of the accessible child object that is selected.
		/// </summary>
		private int AccessibleIndexCheckedItem
		{
			get
			{
				// These indexes match the child order in GetChild: 0 is the editor, 1 the focused
				// item, 2 the selected item.
				if (null == this.CheckedItem)
					return 0;		// no items checked

				if (!this.Focused)
					return 1;		// checked item, but the control is not focused

				return 2;			// active checked item
			}
		}

		/// <summary>
		/// Returns the underlying index of the accessible child object that is focused.
		/// </summary>
		private int AccessibleIndexFocusedItem
		{
			get
			{
				// Index 1 is the focused-item slot in the accessible object's child order.
				return 1;
			}
		}
		
		#endregion // Notification of accessibility events
    }
	#endregion // UltraOptionSet class
}
