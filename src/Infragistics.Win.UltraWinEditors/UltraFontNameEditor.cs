#region Using directives

using System;
using System.ComponentModel;
using System.Security.Permissions;
using System.Windows.Forms;
using System.Drawing;
using System.Runtime.InteropServices;

using Infragistics.Shared;
using Infragistics.Win;
using EmbeddableFontNameEditor = Infragistics.Win.FontNameEditor;
using System.Drawing.Design;


#endregion Using directives

namespace Infragistics.Win.UltraWinEditors
{
    /// <summary>
    /// A control which allows the user to select a string containing a font name.
    /// </summary>
    [LicenseProvider( typeof( Infragistics.Shared.UltraLicenseProvider ) )]
    [ToolboxBitmap( typeof( UltraFontNameEditor ) ) ]	
    [UltraLicense("UltraFontNameEditor")]
    [DefaultProperty("Text")]
    [DesignerAttribute(typeof(UltraComboEditorDesigner), typeof(System.ComponentModel.Design.IDesigner))]
    [DefaultEvent("ValueChanged")]
    public class UltraFontNameEditor : UltraComboEditor, IProvidesEmbeddableEditor,
        IUltraLicensedComponent
    {
        #region Private Vars

        /// <summary>
        /// Default designer time show font type indicator.
        /// </summary>
        private const bool defaultShowFontTypeIndicator = true;

        /// <summary>
        /// Default designer time show fonts in font.
        /// </summary>
        private const bool defaultShowFontNamesInFont = true;

        /// <summary>
        /// License stays null if validation throws FileNotFoundException, and the License property
        /// then returns null.
        /// </summary>
        private Infragistics.Shared.UltraLicense license      = null;
        private bool showFontTypeIndicator = UltraFontNameEditor.defaultShowFontTypeIndicator;
        private bool showFontNamesInFont = UltraFontNameEditor.defaultShowFontNamesInFont;

        #endregion Private Vars

        #region Constructor
        
        /// <summary>
		/// UltraFontNameEditor constructor.
		/// </summary>
        public UltraFontNameEditor( )
        {
			// Only FileNotFoundException is swallowed; any other validation failure still
			// propagates out of the constructor.
			try
			{
				// This causes the license to validate.
				this.license = LicenseManager.Validate( typeof( UltraFontNameEditor ), this ) as Infragistics.Shared.UltraLicense;
			}
			catch ( System.IO.FileNotFoundException )
			{
				// Don't throw any exceptions even if we are not in design mode.
				//
			}
		
        }

        #endregion Constructor


        #region EmbeddableFontNameEditor

        /// <summary>
        /// The editor component of the font name editor.
        /// </summary>
        protected internal virtual FontNameEditor FontNameEditor
        {
            // Null if EditorWithCombo is not a FontNameEditor; the members below dereference it
            // without checking.
            get { return this.EditorWithCombo  as FontNameEditor; }
        }

        #endregion //./EmbeddableFontNameEditor

        #region ValueList
        /// <summary>
        /// Provides access to the editor's Infragistics.Win.ValueList structure.
        /// </summary>   
        protected internal override Infragistics.Win.ValueList ValueList
        {
            get
            {
                // Use the embeddable editor's list, since that one maintains the list. 
                //
                return this.FontNameEditor.InternalValueList;
            }
        }
        #endregion //ValueList

        #region InternalFontNameEditor
        /// <summary>
        /// The provided editor handed out through IProvidesEmbeddableEditor, kept separate from the
        /// control's own editor.
        /// </summary>
        internal FontNameEditor FontNameEditorCopy
		{
			get
			{
				return this.ProvidedEditor as EmbeddableFontNameEditor;
			}
		}
		#endregion //InternalFontNameEditor
        
        #region Items

        /// <summary>
		/// Gets the collection of items in the editor.
		/// </summary>
        // This overridden property is hidden from the property grid
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)]
        [Browsable(false)]
        public override ValueListItemsCollection Items
		{
			get
			{
				return base.Items;
			}
		}
        #endregion

        #region ShowFontTypeIndicator

        /// <summary>
        /// Determines whether or not to show the truetype or opentype font indicator in the dropdown
        /// </summary>
        [LocalizedCategory("LC_Appearance")]
        [LocalizedDescription("LD_UltraFontNameEditor_P_ShowFontTypeIndicator")]
        public bool ShowFontTypeIndicator
        {
            get 
            {                
                return this.showFontTypeIndicator;
            }
            set 
            {
                if ( value != this.showFontTypeIndicator )
                {
                    this.showFontTypeIndicator = value;
                    
                    // set the property on both the real and temp editor
                    this.FontNameEditor.ShowFontTypeIndicator = this.showFontTypeIndicator;
                    // Both editors are updated so that embedded copies render the same way as the
                    // control itself.
                    this.FontNameEditorCopy.ShowFontTypeIndicator = this.showFontTypeIndicator;
                   
                    // notify the editor's owner control that a property
                    // has been changed by calling NotifyPropChange
                    //
                    this.NotifyPropChange( PropertyID.ShowFontTypeIndicator );
                }
            }
        }

        /// <summary>
        /// Resets the ShowFontTypeIndicator property to its default value.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public void ResetShowFontTypeIndicator()
        {
             // The reset goes through the setter, which pushes the value to the editors and raises
             // NotifyPropChange.
             this.ShowFontTypeIndicator = UltraFontNameEditor.defaultShowFontTypeIndicator;
        }

        /// <summary>
        /// Returns true if the ShowFontTypeIndicator property is not set to its default value. Called by the designer's code serializer to determine if the property needs to be serialized.
        /// </summary>
        /// <returns>True if the ShowFontTypeIndicator property needs to be serialized.</returns>
        protected bool ShouldSerializeShowFontTypeIndicator()
        {
            return ( this.showFontTypeIndicator != 
                    UltraFontNameEditor.defaultShowFontTypeIndicator );
        }

        #endregion //ShowFontTypeIndicator

        #region ShowFontNamesInFont

        /// <summary>
        /// Determines whether to get the names from the popupfonts table, or render the names in the font
        /// </summary>
        [LocalizedDescription("LD_UltraFontNameEditor_P_ShowFontNamesInFont")]
        [LocalizedCategory("LC_Appearance")]
        public bool ShowFontNamesInFont
        {
            get 
            {                
                return this.showFontNamesInFont;
            }
            set 
            {
                if ( value != this.showFontNamesInFont )
                {
                    this.showFontNamesInFont = value;

                    // set the property on both the real and temp editor
                    this.FontNameEditor.ShowFontNamesInFont = this.showFontNamesInFont;
                    this.FontNameEditorCopy.ShowFontNamesInFont = this.showFontNamesInFont;
                   
                    // notify the editor's owner control that a property
                    // has been changed by calling NotifyPropChange
                    //
                    this.NotifyPropChange( PropertyID.ShowFontNamesInFont );
                }
            }
        }

		/// <summary>
		/// Called when the control is gets focus.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnEnter( EventArgs e )
		{
			// Select all when we are virtual
			//
			base.OnEnter( e );
			// In AlwaysInEditMode all text is selected on entry, after the base handling has run.
			if ( true == this.AlwaysInEditMode )
				this.EditorWithCombo.TextBox.SelectAll( );
		}

        /// <summary>
        /// Default setting for DropDownListWidth.
        /// </summary>
        protected internal override int DefaultDropDownListWidth
        {
            get
            {
                // -1 is the default drop-down list width.
                return -1;

            }
        }

        /// <summary>
        /// Default setting for HasMRUList.
        /// </summary>
        protected internal override bool DefaultHasMRUList
        {
            get
            {
                return true;
            }
        }

        /// <summary>
        /// Default setting for MaxMRUItems.
        /// </summary>
        protected internal override int DefaultMaxMRUItems
        {
            get
            {
                // At most 10 recently used fonts are kept.
                return 10;
            }
        }

        /// <summary>
        /// Default setting for MaxDropDownItems.
        /// </summary>
        protected internal override int DefaultMaxDropDownItems
        {
            get
            {
                // The drop-down shows at most 12 items at a time.
                return 12;
            }
        }
        #endregion //ShowFontNamesInFont

        #region ResetShowFontNamesInFont
        /// <summary>
        /// Resets the ShowFontNamesInFont property to its default value.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public void ResetShowFontNamesInFont()
        {
            // Like the other reset, this goes through the setter so the editors are updated.
            this.ShowFontNamesInFont = UltraFontNameEditor.defaultShowFontNamesInFont;
        }
        #endregion //ResetShowFontNamesInFont		
    
        #region ResetItems
		/// <summary>
		/// Resets the Items property to its default value.
		/// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
		public override void ResetItems()
		{
			// ResetItems rebuilds the installed font list instead of clearing the items.
			EmbeddableFontNameEditor fontNameEditor = this.ControlEditor as EmbeddableFontNameEditor;

			if ( null != fontNameEditor )
				fontNameEditor.RefreshList();
		}
		#endregion //ResetItems

		#region ShouldSerializeShowFontNamesInFont
		/// <summary>
        /// Returns true if the ShowFontNamesInFont property is not set to its default value. Called by the designer's code serializer to determine if the property needs to be serialized.
        /// </summary>
        /// <returns>True if the ShowFontNamesInFont property needs to be serialized.</returns>
        protected bool ShouldSerializeShowFontNamesInFont()
        {
            return ( this.showFontNamesInFont != 
                  UltraFontNameEditor.defaultShowFontNamesInFont );
        }
		#endregion //ShouldSerializeShowFontNamesInFont

		#region ShouldSerializeItems
		/// <summary>
		/// Returns true if the Items property is not set to its default value. Called by the designer's code serializer to determine if the property needs to be serialized.
		/// </summary>
		/// <returns>True if the Items property needs to be serialized.</returns>
		protected override bool ShouldSerializeItems()
		{
			// Items are never serialized because the list is filled from installed fonts at run
			// time.
			return false;
		}
		#endregion // ShouldSerializeItems

        #region IProvidesEmbeddableEditor.Editor

        Infragistics.Win.EmbeddableEditorBase Infragistics.Win.IProvidesEmbeddableEditor.Editor
        {
            get
            {
                // this is never null, so the provided copy is always returned.
                IProvidesEmbeddableEditor provider = this;

                if (provider != null)
                {
                    return this.FontNameEditorCopy; 
                }

                return null;
            }
        }

        #endregion IProvidesEmbeddableEditor.Editor

        #region IUltraLicensedComponent.License

        Infragistics.Shared.UltraLicense IUltraLicensedComponent.License
        {
            get
            {
                return this.license;
            }
        }

        #endregion IUltraLicensedComponent.License

        #region IsSymbolFont
        /// <summary>
        /// Determines if the specified font name is a symbol font
        /// </summary>
        /// <param name="fontName">Name of the font in question</param>
        /// <returns>True if this font is a symbol font</returns>
        public bool IsSymbolFont(string fontName)
        {
            return this.FontNameEditor.IsSymbolFont(fontName);
        }

        /// <summary>
        /// Determines if the specified font is a symbol font
        /// </summary>
        /// <param name="font">The font in question</param>
        /// <returns>True if the font is a symbol font</returns>
        public bool IsSymbolFont(Font font)
        {
            if ( font == null )
                return false;

            return this.FontNameEditor.IsSymbolFont(font.Name);
        }
        #endregion //IsSymbolFont
        
        #region RefreshList
        /// <summary>
        /// Clears out the contents of the combo, and re-adds all the installed fonts.
        /// </summary>
		public void RefreshList()
		{
			this.FontNameEditor.RefreshList();
		}
		#endregion //RefreshList

		#region FindString
		/// <summary>
		/// Finds the first item in the UltraFontNameEditor that begins with the specified string.
		/// </summary>
		/// <param name="s">String to search for.</param>
		/// <returns></returns>
		public override int FindString(string s)
		{
			// An empty list is filled first so searches work before the list has been loaded.
			if ( this.FontNameEditor.InternalValueList.ValueListItems.Count == 0 )
				this.RefreshList( );

			int index = -1;
			// GetValue moves index to the matching item; -1 is returned when nothing matches.
			this.FontNameEditor.ValueList.GetValue( s, ref index );

			return index;
		}

		/// <summary>
		/// Finds the first item after the given index which begins with the given string. 
		/// </summary>
		/// <param name="s">String to search for.</param>
		/// <param name="startIndex">The zero-based index of the item before the first item to be searched. Set to -1 to search from the beginning of the control.</param>
		/// <returns></returns>
		public override int FindString(string s, int startIndex)
		{
			if ( this.FontNameEditor.InternalValueList.ValueListItems.Count == 0 )
				this.RefreshList( );

			// Searching starts after startIndex, so -1 searches from the start.
			int index = startIndex;
			this.FontNameEditor.ValueList.GetValue( s, ref index );

			return index;
		}

		/// <summary>
		/// Finds the first item in the UltraFontNameEditor that exactly matches the specified string.
		/// </summary>
		/// <param name="s">String to search for</param>
		/// <returns></returns>
		public override int FindStringExact(string s)
		{
			if ( this.FontNameEditor.InternalValueList.ValueListItems.Count == 0 )
				this.RefreshList( );

			int index = -1;
			object retVal = null;
			retVal = this.FontNameEditor.ValueList.GetValue( s, ref index ); 

			if ( null == retVal || -1 == index )
				return -1;

			// The match found is a prefix match, so the display text is compared exactly and
			// case-sensitively; e.g. "Arial" matches only an item whose text is exactly "Arial",
			// not "Arial Black".
			return s.Equals( this.FontNameEditor.InternalValueList.ValueListItems[ index ].DisplayText )
				? index : -1;
		}

        /// <summary>
        /// Finds the first item after the specified index that exactly matches the specified string. 
        /// </summary>
        /// <param name="s">String to search for</param>
        /// <param name="startIndex">The zero-based index of the item before the first item to be searched. Set to -1 to search from the beginning of the control.</param>
		/// <returns></returns>
		public override int FindStringExact(string s, int startIndex)
		{
			if ( this.FontNameEditor.InternalValueList.ValueListItems.Count == 0 )
				this.RefreshList( );

			int index = startIndex;
			object retVal = null;
			retVal = this.FontNameEditor.ValueList.GetValue( s, ref index ); 

			if ( null == retVal || -1 == index )
				return -1;

			return s.Equals( this.FontNameEditor.InternalValueList.ValueListItems[ index ].DisplayText )
				? index : -1;
		}
		#endregion //FindString

        #region OnSubObjectPropChanged

        /// <summary>
		/// Allows you to intercept changes to the objects that are contained within thos control.
		/// </summary>
		/// <param name="propChangeInfo"></param>
		protected override void OnSubObjectPropChanged(PropChangeInfo propChangeInfo)
		{
			// Refresh the list when the sort style of the value list changes
			//
			if ( propChangeInfo.Source is Infragistics.Win.ValueList &&  null != propChangeInfo.Trigger )
			{
				// Only a change of sort style on a value list rebuilds the font list; all other
				// changes go straight to the base class.
				if ( (Infragistics.Win.AppearancePropIds)propChangeInfo.Trigger.PropId == AppearancePropIds.SortStyle )
					this.FontNameEditor.RefreshList( );
			}
			
			base.OnSubObjectPropChanged( propChangeInfo );
		}
		#endregion OnSubObjectPropChanged

        #region SynchronizeEditorProperties
        /// <summary>
        /// This method synchronizes the properties on the standard and embeddable editors
        /// It is called when the provider editor is set and ensures that the properties of both 
        /// the standard and provider editor are the same.
        /// </summary>
        ///
        protected internal override void SynchronizeEditorProperties()
        {
            FontNameEditor thisFontNameEditor = this.EditorWithCombo as FontNameEditor;
            FontNameEditor providedFontNameEditor = this.EditorWithComboCopy as FontNameEditor;
            
            // The provided copy takes its settings from the control's editor, so the control's
            // values win.
            providedFontNameEditor.ShowFontNamesInFont = thisFontNameEditor.ShowFontNamesInFont;
            providedFontNameEditor.ShowFontTypeIndicator = thisFontNameEditor.ShowFontTypeIndicator;

            // call the base class implementation
            //
            base.SynchronizeEditorProperties();

        }
        #endregion //SynchronizeEditorProperties

		#region CreateEditorWithText

		protected override EditorWithText CreateEditorWithText( )
		{
			// Both overloads create a FontNameEditor so that the FontNameEditor casts elsewhere in
			// this class succeed.
			return new FontNameEditor( );
		}
		#endregion //CreateEditorWithText
		#region CreateEditorWithText

		/// <summary>
		/// This overload creates an editor bound to the given owner, used in design mode.
		/// </summary>
		protected override EditorWithText CreateEditorWithText( EmbeddableEditorOwnerBase owner )
		{
			// Create an editor with the specified owner, which is used
			// in design mode
			return new FontNameEditor(owner);
		}
		#endregion //CreateEditorWithText
    }
}

#region UltraLicense attribute class

namespace Infragistics.Win.UltraWinEditors
{
    using System;
    /// <summary>
    /// License Attribute class is used to mark an object for licensing
    /// </summary>
    [AttributeUsage(AttributeTargets.Class)]
    internal sealed class UltraLicenseAttribute : Infragistics.Shared.UltraLicenseBaseAttribute
    {
        #region Private Vars

        private static Infragistics.Shared.UltraProductInfoBase[] products;

        #endregion Private Vars

        #region Constructor

        internal UltraLicenseAttribute( string componentName )
            : base( componentName )
        {
        }

        #endregion Constructor

        #region GetLicensedWithProducts

        public override Infragistics.Shared.UltraProductInfoBase[] GetLicensedWithProducts()
        {
            return UltraLicenseAttribute.products;
        }

        #endregion GetLicensedWithProducts

        #region Static constructor

        static UltraLicenseAttribute()
        {
            // The product list is built once when the type is first used and shared by every
            // instance of the attribute.
            UltraLicenseAttribute.products =

                new Infragistics.Shared.UltraProductInfoBase[]
                    {
                        new Infragistics.Shared.UltraProductInfo( "NetAdvantage 2004 Vol. 1", "Infragistics.NET.Advantage", "8409", new System.Guid("{2353EDA0-6995-4113-807F-9EB2D7E31649}"), true, 4, 1 )
                    };
        }

        #endregion Static constructor
    }
}

#endregion UltraLicense attribute class
