using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Windows.Forms;

using Infragistics.Win;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinEditors
{
	/// <summary>
    /// A Windows editor control which displays TimeZones for Windows. The control enables user to select
    /// a TimeZone by typing part of the TimeZone or by selecting a TimeZone from the drop-down list.
	/// </summary>
    [DesignerAttribute(typeof(UltraComboEditorDesigner), typeof(IDesigner))]
    [ToolboxBitmapAttribute(typeof(UltraTimeZoneEditor))]
    [UltraLicense("UltraTimeZoneEditor")]
    [LicenseProvider(typeof(UltraLicenseProvider))]
    [DefaultEvent("ValueChanged")]
    [DefaultProperty("Text")]
    public class UltraTimeZoneEditor : UltraComboEditor, IProvidesEmbeddableEditor, IUltraLicensedComponent
	{
		#region DefaultValues
		private const bool defaultShowFontTypeIndicator  = true;
		private const bool defaultShowTimeZonesInFont    = true;
		#endregion DefaultValues

		#region Private Members

        private UltraLicense license = null;

		#endregion Private Members

		#region Constructor

		/// <summary>
		/// Initializes a new instance of the <see cref="UltraTimeZoneEditor"/> class.
		/// </summary>
        public UltraTimeZoneEditor() : base()
		{
            // A missing license file is swallowed so the control can still be built, for example
            // in the designer; the license then stays null.
            try
            {
                // The cast yields null when the validated license is not an UltraLicense, and the
                // licensed-component interface reports that null as is.
                this.license = LicenseManager.Validate(typeof(UltraTimeZoneEditor), this) as UltraLicense;
            }
            catch (System.IO.FileNotFoundException)
            {
            }
		}

		#endregion Constructor

		#region Base overrides

        /// <summary>
        /// The common timezone editor through which this class functions.
        /// </summary>
        protected internal virtual TimeZoneEditor TimeZoneEditor
		{
			// The editor is created by the factory methods below as a TimeZoneEditor, so this cast
			// depends on those overrides staying in place.
			get { return this.EditorWithCombo as TimeZoneEditor; }
		}

		/// <summary>
		/// Returns the ValueList that is used to display and select items from the drop down list.
		/// </summary>
		protected internal override Infragistics.Win.ValueList ValueList
		{
            get { return this.TimeZoneEditor.InternalValueList; }
		}

		/// <summary>
		/// This is the editor handed to embedding owners through IProvidesEmbeddableEditor, as
		/// opposed to the control's own editor.
		/// </summary>
		internal TimeZoneEditor TimeZoneEditorCopy
		{
			get { return this.ProvidedEditor as TimeZoneEditor; }
		}

		/// <summary>
		/// Returns the default width of the drop down list.
		/// </summary>
		protected internal override int DefaultDropDownListWidth
		{
			// A width of -1 is passed to the base class in place of a fixed pixel width.
			get { return -1; }
		}

		/// <summary>
		/// Returns whether the control has a most recently used list by default.
		/// </summary>
		protected internal override bool DefaultHasMRUList
		{
			get { return false; }
		}

		/// <summary>
		/// Returns the default maximum number of most recently used items.
		/// </summary>
		protected internal override int DefaultMaxMRUItems
		{
			get { return 5; }
		}

		/// <summary>
		/// Returns the default maximum number of items shown in the drop down.
		/// </summary>
		protected internal override int DefaultMaxDropDownItems
		{
			get { return 15; }
		}

		/// <summary>
		/// Returns the default drop down style.
		/// <strong>DropDownList</strong> does not allow the user to type in the edit portion of the control.
		/// </summary>
		protected internal override DropDownStyle DefaultDropDownStyle
		{
			// The zone list is fixed by the system, so free text entry is off by default.
			get { return DropDownStyle.DropDownList; }
		}			
		#endregion Base overrides

		#region Base class overrides

		/// <summary>
		/// Hides (not show) this property.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public override ValueListItemsCollection Items
		{
			// Items are produced by RefreshList, so they are hidden from the designer and not
			// serialized into form code.
			get { return base.Items; }
		}

		/// <summary>
		/// This method is called when keyboard focus is entering the control.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnEnter(EventArgs e)
		{
			base.OnEnter (e);

			// In always-edit mode the hosted text box keeps focus, so its whole text is selected
			// on entry and typing replaces the shown zone.
			if (this.AlwaysInEditMode)
                ((System.Windows.Forms.TextBoxBase)((EditorWithText)this.EditorWithCombo).TextBox).SelectAll();
		}

        /// <summary>
        /// Causes the control to be initialized.
        /// </summary>
        protected override void OnCreateControl()
        {
            base.OnCreateControl();
            // The list is rebuilt before the default is applied, so the standard name lookup
            // searches a filled list.
            this.RefreshList();

            // A cached index other than -1 means a selection was restored or set before the handle
            // existed, and it must not be overwritten by the machine default.
            if (this.cachedSelectedIndex == -1)
            {
                // With no saved selection, the control starts on the machine's current zone,
                // matched by standard name; if no entry matches, the text is cleared rather than
                // left stale.
                TimeZoneInfo tz = this.TimeZoneEditor.FindByStandardName(System.TimeZone.CurrentTimeZone.StandardName);
                string timeZoneDisplayName = (tz != null) ? tz.DisplayName : string.Empty;
                this.Text = timeZoneDisplayName;
            }
        }

        /// <summary>
        /// Called when the control is loaded, between BeginInit/EndInit calls.
        /// </summary>
        protected override void OnBeginInit()
        {
            base.OnBeginInit();
            // The list is filled at BeginInit so that values loaded between BeginInit and EndInit
            // can resolve against existing entries.
            this.RefreshList();
        }

		#endregion Base class overrides

		#region IProvidesEmbeddableEditor.Editor

		EmbeddableEditorBase IProvidesEmbeddableEditor.Editor
		{
			get
			{
				IProvidesEmbeddableEditor provides = this;
				return provides != null ? this.TimeZoneEditorCopy : null;
			}
		}
		#endregion IProvidesEmbeddableEditor.Editor

		#region IUltraLicensedComponent Members

		UltraLicense IUltraLicensedComponent.License
		{
			get
			{
				return this.license;
			}
		}

		#endregion IUltraLicensedComponent Members

		#region Public Methods

		/// <summary>
		/// This method is called to refresh the list of items
		/// in the control. Changes made to the TimeZoneInfo is not reflected
		/// in the drop down list until the list is manually refreshed using this method.
		/// </summary>
        public void RefreshList()
        {
            // The list is not refreshed on its own when zone data changes; callers invoke this to
            // rebuild it.
            this.TimeZoneEditor.RefreshList();
		}

        /// <summary>
        /// Searches for the first value in the ValueList of the item that starts with the specified string.
        /// </summary>
        /// <param name="s">The string to search for.</param>
        /// <returns>
        /// The zero-based index of the first item found; returns -1 if no match is found.
        /// </returns>
        public override int FindString( string s )
        {

			// Searches can run before the control is created, when the list may still be empty, so
			// it is filled on demand first.
			if ( this.TimeZoneEditor.InternalValueList.ValueListItems.Count == 0 )
			{
				this.RefreshList( );
			}

            int index = -1;
            this.TimeZoneEditor.ValueList.GetValue(s, ref index );

			return index;
		}

        /// <summary>
        /// Searches for the first value in the ValueList of the item that starts with the specified string.
        /// </summary>
        /// <param name="s">The string to search for.</param>
        /// <param name="startIndex">The zero-based index of the item before the first item to be searched.</param>
        /// <returns>
        /// The zero-based index of the first item found; returns -1 if no match is found.
        /// </returns>
        public override int FindString( string s, int startIndex )
        {

			if ( this.TimeZoneEditor.InternalValueList.ValueListItems.Count == 0 )
			{
				this.RefreshList( );
			}

            // The start index is passed by reference: GetValue reads it as the item before the
            // first one searched and writes back the found index.
            int index = startIndex;
            this.TimeZoneEditor.ValueList.GetValue(s, ref index);

			return index;
		}

        /// <summary>
        /// Finds the index of the first item in the ValueList that matches the specified string.
        /// </summary>
        /// <param name="s">The string to search for.</param>
        /// <returns>
        /// The zero-based index of the first item found; returns -1 if no match is found.
        /// </returns>
        public override int FindStringExact( string s )
        {
            if (this.TimeZoneEditor.InternalValueList.ValueListItems.Count == 0)
            {
                this.RefreshList();
            }

            int index = -1;
            object dataValue = null;
            dataValue = this.TimeZoneEditor.ValueList.GetValue(s, ref index);

            // GetValue reports a miss either by a null value or by leaving the index at -1, so
            // both are checked before the index is used in the items collection.
            if (dataValue == null ||
                index == -1)
            {
                return -1;
            }

            // If the item found has the same DisplayText then, the exact string has been found.
            // Return the index of the item.
            if (s.Equals(this.TimeZoneEditor.InternalValueList.ValueListItems[index].DisplayText))
                return index;
            else
                return -1;
		}

        /// <summary>
        /// Finds the index of the first item in the ValueList that matches the specified string.
        /// </summary>
        /// <param name="s">The string to search for.</param>
        /// <param name="startIndex">The zero-based index of the item before the first item to be searched.</param>
        /// <returns>
        /// The zero-based index of the first item found; returns -1 if no match is found.
        /// </returns>
        public override int FindStringExact( string s, int startIndex )
        {
            if (this.TimeZoneEditor.InternalValueList.ValueListItems.Count == 0)
            {
                this.RefreshList();
            }

            int index = startIndex;
            object dataValue = null;
            dataValue = this.TimeZoneEditor.ValueList.GetValue(s, ref index);

            if (dataValue == null ||
                index == -1)
            {
                return -1;
            }

            // If the item found has the same DisplayText then, the exact string has been found. 
            // Return the index of the item.
            if (s.Equals(this.TimeZoneEditor.InternalValueList.ValueListItems[index].DisplayText))
                return index;
            else
                return -1;
		}

        /// <summary>
        /// This method searches and returns a specified TimeZoneInfo.
        /// </summary>
        /// <param name="standardName">The name representing the timezone that is to be searched.</param>
        /// <returns>The TimeZoneInfo that was searched for.</returns>
        public TimeZoneInfo FindByStandardName(string standardName)
        {
            return this.TimeZoneEditor.FindByStandardName(standardName);
        }

		#endregion Public Methods

		#region Overridden Methods

		/// <summary>
		/// Invoked when a property of a sub-object associated with the control has been changed.
		/// </summary>
		/// <param name="propChangeInfo"></param>
		protected override void OnSubObjectPropChanged( PropChangeInfo propChangeInfo )
		{        
			if ( propChangeInfo.Source is ValueList )
			{
				if ( propChangeInfo.Trigger != null )
				{
					// The trigger's property id is read as an appearance id; only the font id acts
					// here, and every other change passes straight to the base class.
					AppearancePropIds propId = (AppearancePropIds)propChangeInfo.Trigger.PropId;
					// A font change on the value list rebuilds the entries, which are laid out
					// with the font in use.
					if ( propId == AppearancePropIds.FontData )
						this.TimeZoneEditor.RefreshList();
				}
			}

			base.OnSubObjectPropChanged ( propChangeInfo );
		}

		#endregion Overridden Methods

		#region Factory Methods for designer support

		/// <summary>
		/// Factory method that creates an instance of an EditorWithText control.
		/// </summary>
		/// <returns>An instance of a TimeZoneEditor</returns>
		protected override Infragistics.Win.EditorWithText CreateEditorWithText()
		{
			// Both factory overloads return a TimeZoneEditor, which the TimeZoneEditor and
			// ValueList properties rely on.
			EditorWithText e = new TimeZoneEditor( );
			return e;
		}

		/// <summary>
		/// Facttory method that creates an instance of an EditorWithText control( made to allow derivation of editor).
		/// </summary>
		/// <param name="owner">The owner of the editor.</param>
		/// <returns>An instance of a TimeZoneEditor</returns>
		protected override EditorWithText CreateEditorWithText( EmbeddableEditorOwnerBase owner )
		{
			EditorWithText e = new TimeZoneEditor( owner );
			return e;
		}			

		#endregion
	}
}
