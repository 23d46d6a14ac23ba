namespace Infragistics.Win.UltraWinListBar {
    using System;
    using System.ComponentModel;
    using System.Reflection;
    using System.Windows.Forms;
    using System.Security.Permissions;
    using Microsoft.Win32;
    using System.Globalization;
    using System.Drawing; 	
    using System.Drawing.Design;
    using Infragistics.Shared;
    using Infragistics.Shared.Serialization;
    using System.Runtime.Serialization;
	
    /// <summary>
    /// A passive object that represents a group in the control.  Groups 
    /// are added to the <see cref="UltraListBar.Groups"/> collection.  Each
    /// group has a <see cref="ItemsCollection"/> (accessable through the
    /// <see cref="Items"/> property) that contains all the items in the
    /// group.  You specify the 
    /// <see cref="UltraWinListBar.Style">display style</see> of items
    /// in the group using the <see cref="Style"/> property.
    /// </summary>
	[TypeConverter(typeof(GroupTypeConverter))]
	[Serializable()]
    public class Group : KeyedSubObjectBase, ISerializable, IDeserializationCallback
    {
		#region GroupTypeConverter
		/// <summary>
		/// GroupTypeConverter class.
		/// </summary>
		public sealed class GroupTypeConverter : TypeConverter
		{

			/// <summary>
			/// Claims InstanceDescriptor conversion so the designer writes groups as constructor
			/// calls.
			/// </summary>
			public override bool CanConvertTo( ITypeDescriptorContext context, Type destinationType )
			{
				if( destinationType == typeof( System.ComponentModel.Design.Serialization.InstanceDescriptor ) )
					return true;

				return base.CanConvertTo( context, destinationType );
			}

			// Added Group type converter so we can serialize Groups property into the IDE
			// strongly typed.
			// 
			public override object ConvertTo( ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType )
			{
				if ( null == destinationType )
					throw new ArgumentNullException( SR.GetString("LE_ArgumentNullException_0") );

				if ( destinationType == typeof( System.ComponentModel.Design.Serialization.InstanceDescriptor ) &&
					value is Group )
				{
					Group group = (Group)value;

					ConstructorInfo ctor;

					// A selected group is emitted through the Group(bool) constructor so its
					// selection survives designer code; others use the parameterless one.
					if ( group.Selected )
						ctor = value.GetType( ).GetConstructor( new Type[] { typeof( bool ) } );
					else
						ctor = value.GetType( ).GetConstructor( new Type[] { } );

					// If the matching constructor is missing, falls through to the base converter
					// instead of returning a broken descriptor.
					if ( null != ctor )
					{
						if ( group.Selected )
							return new System.ComponentModel.Design.Serialization.InstanceDescriptor( ctor, new object[] { true }, false );
						else
							return new System.ComponentModel.Design.Serialization.InstanceDescriptor( ctor, new object[] { }, false );
					}
				}

				return base.ConvertTo( context, culture, value, destinationType );
			}
		}
		#endregion // GroupTypeConverter

		/// <summary>
		/// Loaded once from resources, so the default text follows the UI culture at type load;
		/// ShouldSerializeText compares against this value.
		/// </summary>
		private static readonly string defaultGroupText = SR.GetString("LDR_Group_defaultGroupText");

		// the collection of items directly added by the user and not collapsed into a column,
		// if autocollapse is true.
		//
		private ItemsCollection			items = null;
		
		// the UI Element.
		//
		private GroupUIElement			uiElement = null;

		// the owning control
		//
		private UltraListBar			owningControl = null;

		// the text of the group
		//
		private string					text = Group.defaultGroupText;

		// the style of items in this group
		//
		private Style					style = Style.LargeIcons;

		// appearance objects
		private AppearanceHolder		appearanceHolder = null;
		private AppearanceHolder		headerAppearanceHolder = null;
		// Renamed appearanceHolder to itemAppearanceHolder and appAppearanceHolder to
		// appearanceHolder for clarity purposes.
		// 
		private AppearanceHolder		itemAppearanceHolder = null;

		// whether the group was selected when it was serialized
		//
		private bool					selectedWhenSerialized = false;

		/// <summary>
		/// The group takes the control's DefaultStyle at creation; later changes to DefaultStyle do
		/// not reach existing groups.
		/// </summary>
		internal Group( UltraListBar owningControl )
		{			
			// Set the default style from the owning control.
			//
			if (null != owningControl)
				this.style = owningControl.DefaultStyle;

			// Must run after the style is set, and with a null control leaves PrimaryCollection
			// unset.
			this.InternalSetOwningControl( owningControl );
		}

		internal Group( UltraListBar owningControl, string key )
			: base( key )
		{
			// Set the default style from the owning control.
			//
			if (null != owningControl)
				this.style = owningControl.DefaultStyle;

			this.InternalSetOwningControl( owningControl );
		}

		// this overload is only used to serialize / deserialize by CodeDOM
		// help. We need public constructor for that.
		//
		public Group()
		{
		}

		/// <summary>
		/// Hidden from editors; used by designer code to restore a group that was selected when
		/// saved.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		public Group( bool selected )
		{
			this.selectedWhenSerialized = selected;
		}

		/// <summary>
		/// Places the group in edit mode.
		/// </summary>
		public void Rename( )
		{
			// Throws if the group has no owning control, since UIElement dereferences it.
			Control.EnterEditModeHelper( this, null, this.UIElement.RectInsideBorders, HorizontalAlignment.Center );
		}

		// helper method to handle or not handle owning control. Made separate
		// cause it is needed in multiple places
		//
		private void InternalSetOwningControl( UltraListBar owningControl )
		{			
			this.owningControl = owningControl;

			// Since all PrimaryCollection are stored as references and must be valid by the
			// time we make any calls into collection, supplying null as a collection
			// will result in a crash.
			//
			if ( null != this.owningControl )
				this.PrimaryCollection = this.owningControl.Groups;
		}

		#region Deserialization constructor

		// object deserialization constructor
		//
		/// <summary>
		/// Object deserialization constructor
		/// </summary>
		/// <param name="info">SerializationInfo</param>
		/// <param name="context">StreamingContext</param>
		protected Group ( SerializationInfo info, StreamingContext context )
		{
			//
			// iterate over the serialized data
			//
            foreach( SerializationEntry entry in info )
            {
				switch( entry.Name )
				{
					// Note: KeyedSubObjectBase is not ISerializable thats why we need
					// to do serialization of it ourselves here
					//
					case "Key":
					{
						Key = (string)entry.Value;
						break;
					}
					//
					// Get the appearance holder
					//
                    case "Appearance":
                    {
                        this.appearanceHolder = entry.Value as AppearanceHolder;
                        break;
                    }

                    case "HeaderAppearance":
                    {
                        this.headerAppearanceHolder = entry.Value as AppearanceHolder;
                        break;
                    }

                    case "ItemAppearance":
                    {
                        this.itemAppearanceHolder = entry.Value as AppearanceHolder;
                        break;
                    }
                    case "Text":
                    {
						this.text = (string)entry.Value;
                        break;
                    }
                    case "Selected":
                    {
                        // Only the presence of the entry matters; its value is never read, because
                        // only true is ever written.
                        selectedWhenSerialized = true;
                        break;
                    }
                    case "Style":
                    {
                        // Style is stored as int, so it is cast back through int; an undefined
                        // number is not checked here.
                        this.style = (Style)(int)entry.Value;
                        break;
                    }
                    case "Items":
                    {
						this.items = (ItemsCollection)entry.Value;
                        break;
                    }
				}
			}
		}
		#endregion Deserialization constructor

		#region ISerializable.GetObjectData & ShouldSerialize

		/// <summary>
		/// Each value is written only when it differs from its default, so the reading constructor
		/// must treat every entry as optional.
		/// </summary>
		void System.Runtime.Serialization.ISerializable.GetObjectData ( SerializationInfo info, StreamingContext context )
		{
			if ( this.ShouldSerializeKey() )
				info.AddValue( "Key", this.Key );

            if ( this.ShouldSerializeText() )
                info.AddValue ( "Text", this.Text );

            if ( this.Selected )
                info.AddValue( "Selected", true );

            if ( this.ShouldSerializeStyle() )
                info.AddValue ( "Style", (int)this.style );

            if ( this.ShouldSerializeAppearance() )
                info.AddValue ( "Appearance", this.appearanceHolder );

            if ( this.ShouldSerializeItemAppearance() )
                info.AddValue ( "ItemAppearance", this.itemAppearanceHolder );

            if ( this.ShouldSerializeHeaderAppearance() )
                info.AddValue ( "HeaderAppearance", this.headerAppearanceHolder );
        
            if ( this.ShouldSerializeItems() )
                info.AddValue ( "Items", this.items );

			// Calls the virtual hook last so derived classes can add entries after the base ones.
			this.GetObjectData( info, context );
		}

        /// <summary>
        /// Sets ownercontrol on collections after deserialization
        /// </summary>
        internal void InitControl( UltraListBar control )
        {                                        
            // Runs after deserialization: owner and collections are restored first, then
            // appearance holders are pointed at the control's Appearances.
            this.InternalSetOwningControl( control );

            if ( null != this.items )
                this.items.InitGroup( this );

			// Hook up the appearance holders
			//
			if( null != this.owningControl )
			{
				if ( null != this.appearanceHolder )
					this.appearanceHolder.Collection = this.owningControl.Appearances;

				if ( null != this.itemAppearanceHolder )
					this.itemAppearanceHolder.Collection = this.owningControl.Appearances;

				if ( null != this.headerAppearanceHolder )
					this.headerAppearanceHolder.Collection = this.owningControl.Appearances;
			}

            // Handle the selectedWhenSerialized
            //
            if ( this.selectedWhenSerialized && null != this.owningControl )
            {
                // Selection is applied last, after the group is wired to the control.
                this.owningControl.SetSelectedGroup( this );
            }
        }

		// tells us if this object should be serialized, or can it use
		// it's defaults...
		//
		internal bool ShouldSerialize()
		{
			// Selected is not part of this test, so a group that differs only in being selected
			// reports false here.
			return 
				this.ShouldSerializeKey() || 
				this.ShouldSerializeStyle() || 
				this.ShouldSerializeTag() || 
				this.ShouldSerializeText() || 
				this.ShouldSerializeItems() || 
				this.ShouldSerializeItemAppearance() || 
				this.ShouldSerializeHeaderAppearance() || 
				this.ShouldSerializeAppearance();
		}
		#endregion ISerializable.GetObjectData & ShouldSerialize
		protected override void OnDispose()
		{
			// Release the Items
			//
			if ( null != this.items )
			{
                // Unhooks before disposing so no change notification reaches this group during
                // teardown.
                this.items.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				this.items.Dispose();
				this.items = null;
			}

			// Release the appearances
			//
			if ( null != this.appearanceHolder )
			{
                this.appearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				// Each holder is unhooked, reset and then dropped, in that order, for the same
				// reason.
				this.appearanceHolder.Reset();
				this.appearanceHolder = null;
			}

			// Release the item appearances
			//
			if ( null != this.itemAppearanceHolder )
			{
                this.itemAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				this.itemAppearanceHolder.Reset();
				this.itemAppearanceHolder = null;
			}

			// Release the header appearances
			//
			if ( null != this.headerAppearanceHolder )
			{
                this.headerAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				this.headerAppearanceHolder.Reset();
				this.headerAppearanceHolder = null;
			}
		}

		#region Index
		/// <summary>
		/// Returns the index of the group in the <see cref="UltraListBar.Groups"/> collection.
		/// </summary>
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) ]
        public int Index
        {
            get
            {
				// get the index from the owner control
				//
				if (this.Control == null)
					return -1;

                // Returns -1 when the group has no owning control.
                return this.Control.Groups.IndexOf(this);
            }
        }
		#endregion Index

		#region Items

		/// <summary>
		/// Returns a collection of items in this group.
		/// </summary>
		/// <seealso cref="ShouldSerializeItems"/>
		/// <seealso cref="ResetItems"/>
		/// <seealso cref="ItemsCollection"/>
		/// <seealso cref="Style"/>
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Content) ]
        public ItemsCollection Items
        {
            get
            {
                if ( this.items == null )
                {
                    // Created lazily and hooked at once so item changes bubble up as
                    // PropertyIds.Items.
                    this.items = new ItemsCollection( this );
                    this.items.SubObjectPropChanged += this.SubObjectPropChangeHandler;
                }

                return this.items;
            }
        }

		/// <summary>
		/// Returns true if the <see cref="Items"/> collection contains any objects.
		/// </summary>
		/// <seealso cref="Items"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		protected bool ShouldSerializeItems()
		{
			// An empty or never-created collection is not serialized.
			return ( null != this.items && this.items.Count > 0 );
		}

		/// <summary>
		/// Removes all sub objects from the <see cref="Items"/> collection
		/// </summary>
		/// <seealso cref="Items"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetItems()
		{
			if ( null != this.items )
			{
				// CLEAR
				this.items.Clear();

				// Notifies only if the collection existed; a never-created one gives no
				// notification.
				this.NotifyPropChange( PropertyIds.Items );
			}
		}
		#endregion Items

		#region OnSubObjectPropChanged

		// called from the object we are listening to so we can handle
		// any internal state we have to keep consistent...
		// 
        /// <summary>
		/// Called when a change notification is received from the an object that is on its
		/// list of objects contained as properties of this object
		/// </summary>
		/// <param name="propChangeInfo">Change notification associated information</param>
		/// <remarks>
		/// <p class="body">
		/// This method does not fire the PropChange or SubObjectPropChanged events. Derived classes/controls can 
		/// override this method in order to handle any internal state they have to keep consistent;
		/// eg. if they have multi-select selection mechanism and want to deselect the object which has changed
		/// because it just became hidden. 
		/// </p>
		/// </remarks>
        protected override void OnSubObjectPropChanged(PropChangeInfo propChangeInfo)
        {
            // notify property change
            //
			if ( propChangeInfo.Source == this.Items )
			{
				// Comparing against Items creates the collection if it was null.
				this.NotifyPropChange( PropertyIds.Items, propChangeInfo );
			}
				// Note: we have to check appearanceHolder.HasAppearance here or 
				// the accessing of otherObject.PropChangeSink will initialize
				// the Appearance property for Layout, in the Designer...
				//
			else if ( this.HasAppearance && propChangeInfo.Source == this.appearanceHolder.RootAppearance )
			{
				this.NotifyPropChange( PropertyIds.Appearance, propChangeInfo );
			}
			else if ( this.HasItemAppearance && propChangeInfo.Source == this.itemAppearanceHolder.RootAppearance )
			{
				this.NotifyPropChange( PropertyIds.ItemAppearance, propChangeInfo );
			}
			else if ( this.HasHeaderAppearance && propChangeInfo.Source == this.headerAppearanceHolder.RootAppearance )
			{
				this.NotifyPropChange( PropertyIds.HeaderAppearance, propChangeInfo );
			}
        }
		#endregion // OnSubObjectPropChanged

		#region Selected
		/// <summary>
		/// Reflects whethe this group is selected.
		/// </summary>
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) ]
		public bool Selected
		{
			get 
			{ 
				// Without an owner, reports the state read from serialization or from the
				// Group(bool) constructor.
				return ( null != this.owningControl ? this.owningControl.SelectedGroup == this : selectedWhenSerialized );
			}

			set 
			{ 
				// Setting false does nothing; deselection happens only by selecting another group.
				if ( value && null != this.owningControl )
					this.owningControl.SetSelectedGroup( this );
			}
		}
		#endregion Selected

		#region Stuff for sink pattern
        /// <summary>
        /// Resolves this group's appearance.
        /// </summary>
        /// <remarks>
        /// <p class="body">If a color is not specified in merging, a default color is returned.</p>
        /// <p class="body">Appearances are resolved in the following manner. If its color is not <b>Empty</b>, the value is stored and the resolve process stops.
        /// Otherwise if the color is <b>Empty</b>, the next level object is checked until the color is not <b>Empty</b>.
        /// Therefore, if this reference app AppearancePropFlags.&lt;Property&gt; and Color = Empty, Appearance.&lt;Property&gt; and Color is checked. If that Color = Empty then Control.&lt;Property&gt; is checked until color != Empty or there are no more levels to check.
        /// A default color is then returned.</p>
        /// </remarks>
		/// <param name="appData">
		/// <p class="body">A reference to an AppearanceData structure that indicates the modified properties of the indicated element's appearance.</p>
		/// </param>
		/// <param name="requestedProps">
		/// <p class="body">A reference to an AppearancePropFlags enumeration values indicating which properties are modified by the new appearance.</p>
		/// </param>
        public void ResolveAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {   
			// The group's own appearance wins; the control's group appearance fills only
			// properties still requested.
			if ( this.HasAppearance )
			{
				// Call the AppearanceHolders ResolveAppearance method
				//
				this.appearanceHolder.Appearance.MergeData( ref appData, ref requestedProps );

				// Call Next Hierarchal method, if properties are still unresolved
				//
				if( requestedProps == 0 )
					return;
			}
		
			// Throws if there is no owning control and properties remain unresolved.
			this.Control.ResolveGroupAppearance( ref appData, ref requestedProps);
		}

		/// <summary>
		/// Resolves this group's header appearance.
		/// </summary>
		/// <remarks>
		/// <p class="body">If a color is not specified in merging, a default color is returned.</p>
		/// <p class="body">Appearances are resolved in the following manner. If its color is not <b>Empty</b>, the value is stored and the resolve process stops.
		/// Otherwise if the color is <b>Empty</b>, the next level object is checked until the color is not <b>Empty</b>.
		/// Therefore, if this reference app AppearancePropFlags.&lt;Property&gt; and Color = Empty, Appearance.&lt;Property&gt; and Color is checked. If that Color = Empty then Control.&lt;Property&gt; is checked until color != Empty or there are no more levels to check.
		/// A default color is then returned.</p>
		/// </remarks>
		/// <param name="appData">
		/// <p class="body">A reference to an AppearanceData structure that indicates the modified properties of the indicated element's appearance.</p>
		/// </param>
		/// <param name="requestedProps">
		/// <p class="body">A reference to an AppearancePropFlags enumeration values indicating which properties are modified by the new appearance.</p>
		/// </param>
        public void ResolveHeaderAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {   
			// Header-specific appearance first; the control's header appearance fills the rest.
			if ( this.HasHeaderAppearance )
			{
				// Call the AppearanceHolders ResolveAppearance method
				//
				this.headerAppearanceHolder.Appearance.MergeData( ref appData, ref requestedProps );

				// Call Next Hierarchal method, if properties are still unresolved
				//
				if( requestedProps == 0 )
					return;
			}
		
			this.Control.ResolveHeaderAppearance( ref appData, ref requestedProps);
        }

        /// <summary>
        /// Resolves this group's item appearance.
        /// </summary>
        /// <remarks>
        /// <p class="body">If a color is not specified in merging, a default color is returned.</p>
        /// <p class="body">Appearances are resolved in the following manner. If its color is not <b>Empty</b>, the value is stored and the resolve process stops.
        /// Otherwise if the color is <b>Empty</b>, the next level object is checked until the color is not <b>Empty</b>.
        /// Therefore, if this reference app AppearancePropFlags.&lt;Property&gt; and Color = Empty, Appearance.&lt;Property&gt; and Color is checked. If that Color = Empty then Control.&lt;Property&gt; is checked until color != Empty or there are no more levels to check.
        /// A default color is then returned.</p>
        /// </remarks>
		/// <param name="appData">
		/// <p class="body">A reference to an AppearanceData structure that indicates the modified properties of the indicated element's appearance.</p>
		/// </param>
		/// <param name="requestedProps">
		/// <p class="body">A reference to an AppearancePropFlags enumeration values indicating which properties are modified by the new appearance.</p>
		/// </param>
        public void ResolveItemAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {   
			// Item-specific appearance first; the control's item appearance fills the rest.
			if ( this.HasItemAppearance )
			{
				// Call the AppearanceHolders ResolveAppearance method
				//
				this.itemAppearanceHolder.Appearance.MergeData( ref appData, ref requestedProps );

				// Call Next Hierarchal method, if properties are still unresolved
				//
				if( requestedProps == 0 )
					return;
			}
		
			this.Control.ResolveItemAppearance( ref appData, ref requestedProps);
        }
		#endregion // Stuff for sink pattern

        #region Control

        /// <summary> Returns the owning UltraListBar control</summary>
        /// <value> Returns the owning UltraListBar control. A null reference (<b>Nothing</b> in Visual Basic) (<b>Nothing</b> in C#) is returned if no control owns this instance.</value>
		[ Browsable(false) ]
        public UltraListBar Control
        {
            get
            {
                return this.owningControl;
            }
        }
        #endregion // Control

		#region FirstItemIndex
		
		internal int FirstItemIndex
		{
			get
			{
				// Reading these forces creation of the UI element, which needs an owning control.
				return this.UIElement.FirstItemIndex;
			}

		}
		#endregion FirstItemIndex

		#region LastItemIndex
		
		internal int LastItemIndex
		{
			get
			{
				return this.UIElement.LastItemIndex;
			}
		}
		#endregion LastItemIndex

		#region Text
		/// <summary>
		/// Returns or sets the text of the group. This is what is displayed at the top of the group.
		/// </summary>
		[ Localizable( true ) ]
        public string Text
        {
            get { return this.text; }
            
            set 
            {
                // only set if it has changed
                //

				if ( value == this.text )
					return;

				// Unchanged values return early, so no change notification fires for them.
				this.text = value;
				this.NotifyPropChange( PropertyIds.Text );
			}
		}

        /// <summary>
        /// Returns true if the <see cref="Text"/> property is not equal to the string "<b>Group</b>".
        /// </summary>
        /// <seealso cref="Text"/>
        [ EditorBrowsable( EditorBrowsableState.Advanced ) ]
        protected bool ShouldSerializeText()
        {           
            // True if the text has been set
            //
			return !this.Text.Equals( Group.defaultGroupText ); // "Group"
		}

		/// <summary>
		/// Resets the <b>Text</b> property.
		/// </summary>
		/// <seealso cref="Text"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetText()
		{
			if ( this.ShouldSerializeText() )
			{
				this.text = Group.defaultGroupText;
				this.NotifyPropChange( PropertyIds.Text );
			}
		}

		/// <summary>
		/// Returns a string representation of this instance
		/// </summary>
		/// <returns>String representation of this instance</returns>
        public override string ToString()
        {
            return this.Text;
        }
		#endregion Text

		#region Style
		/// <summary>
		/// Returns or sets a value that affects the button style of the group. If this is
		/// not specified, the value of the <see cref="UltraListBar.DefaultStyle"/> property is used.
		/// </summary>
		public Style Style
        {
			get { return this.style; }
            
            set 
            {
                // only set if different than what we already have set
                //

                if ( value != this.style )
                {
                    // Rejects numbers that are not named Style members.
                    if ( !Enum.IsDefined(typeof(Style), value ))
                    {
                        throw new System.ArgumentException();
                    }

                    this.style = value;

                    // Scroll position is reset because the new style changes item layout.
                    if ( null != this.uiElement )
                        this.uiElement.ResetScrollPosition();

					// notify about the property change
					//
					this.NotifyPropChange( PropertyIds.Style );
				}

			}
		}

        /// <summary>
        /// Returns true if the <see cref="Style"/> property is not equal to <b>Style.LargeIcons</b>
		/// </summary>
		/// <seealso cref="Style"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
        protected bool ShouldSerializeStyle()
        {
            // LargeIcons is treated as the default even though new groups take the control's
            // DefaultStyle.
            if ( Style.LargeIcons == this.style )
                return false;

            return true;
        }

        /// <summary>
        /// Resets the <b>Style</b> property to its default value, which is <b>Style.LargeIcons</b>.
        /// </summary>
		/// <seealso cref="Style"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetStyle()
        {
            if ( Style.LargeIcons != this.style )
            {               
                this.style = Style.LargeIcons;

				// notify about the property change
				//
				this.NotifyPropChange( PropertyIds.Style );
			}
        }
        #endregion Style

        #region UIElement
        /// <summary>
        /// Returns the ui element of the group.
        /// </summary>
        [ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) ]
        [ Browsable(false) ]
        public GroupUIElement UIElement
        {
			get 
			{
                if(this.uiElement == null)
				{ 
					// Created on first access; throws if the group has no owning control.
					this.uiElement = new GroupUIElement( this.owningControl.UIElement,this );
				}
				return this.uiElement; 
			} 
		}
        #endregion // UIElement  

		#region Appearance

		/// <summary>
		/// An AppearanceObject override that provides logic for 
		/// serialization and accessing AppearanceChanged events
		/// </summary>
		[ LocalizedDescription("LD_Group_P_Appearance") ]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public AppearanceBase Appearance
		{
			get 
			{ 
				// Returns null rather than creating a holder when there is no owner, since the
				// holder needs the control's Appearances.
				if ( null == this.appearanceHolder )
				{
					// Return null if the Control property is null
					//
					if ( null == this.Control )
						return null;

					// Create the appearance holder
					//
					this.appearanceHolder = new AppearanceHolder();

					// Hook into the SubObjectPropChanged event
					//
					this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				// Provide the Holder with the AppearanceCollection
				//
				if ( null != this.Control )
					this.appearanceHolder.Collection = this.Control.Appearances;

				return this.appearanceHolder.Appearance;
			}

			set
			{
				// Skips the set and its notification only when a holder already holds this exact
				// appearance.
				if ( null == this.appearanceHolder || !this.appearanceHolder.HasAppearance || value != this.appearanceHolder.Appearance )
				{
					if ( null == this.appearanceHolder )
					{
						// Create the appearance holder
						//
						this.appearanceHolder = new AppearanceHolder();

						// Hook into the SubObjectPropChanged event
						//
						this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					// Provide the Holder with the AppearanceCollection
					//
					if ( null != this.Control )
						this.appearanceHolder.Collection = this.Control.Appearances;

					this.appearanceHolder.Appearance = value;
					this.NotifyPropChange( PropertyIds.Appearance );
				}
			}
		}

		/// <summary>
		/// Returns true if the Appearance property has a valid instance.
		/// </summary>
		/// <seealso cref="AppearanceBase"/>
		/// <seealso cref="ShouldSerializeAppearance"/>
		/// <seealso cref="ResetAppearance"/>
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) ]
		[ Browsable(false) ]
		public bool HasAppearance
		{
			get
			{ 
				return ( null != this.appearanceHolder && this.appearanceHolder.HasAppearance );
			}
		}

		/// <summary>
		/// Returns true if the Appearance property has a valid instance to
		/// serialize.
		/// </summary>
		/// <seealso cref="AppearanceBase"/>
		/// <seealso cref="ResetAppearance"/>
		/// <seealso cref="HasAppearance"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		protected bool ShouldSerializeAppearance()
		{
			return this.HasAppearance && this.appearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Resets the Appearance back to null.
		/// </summary>
		/// <seealso cref="AppearanceBase"/>
		/// <seealso cref="ShouldSerializeAppearance"/>
		/// <seealso cref="HasAppearance"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetAppearance()
		{
			if ( this.HasAppearance )
			{
				this.appearanceHolder.Reset();

				this.NotifyPropChange( PropertyIds.Appearance );
			}
		}
		#endregion // Appearance

		#region ItemAppearance
		/// <summary>
		/// An AppearanceObject override that provides logic for 
		/// serialization and accessing AppearanceChanged events
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public AppearanceBase ItemAppearance
		{
			get 
			{ 
				if ( null == this.itemAppearanceHolder )
				{
					// Return null if the Control property is null
					//
					if ( null == this.Control )
						return null;

					// Create the appearance holder
					//
					this.itemAppearanceHolder = new AppearanceHolder();

					// Hook into the SubObjectPropChanged event
					//
					this.itemAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				// Provide the Holder with the AppearanceCollection
				//
				if ( null != this.Control )
					this.itemAppearanceHolder.Collection = this.Control.Appearances;

				return this.itemAppearanceHolder.Appearance;
			}

			set
			{
				if ( null == this.itemAppearanceHolder || !this.itemAppearanceHolder.HasAppearance || value != this.itemAppearanceHolder.Appearance )
				{
					if ( null == this.itemAppearanceHolder )
					{
						// Create the appearance holder
						//
						this.itemAppearanceHolder = new AppearanceHolder();

						// Hook into the SubObjectPropChanged event
						//
						this.itemAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					// Provide the Holder with the AppearanceCollection
					//
					if ( null != this.Control )
						this.itemAppearanceHolder.Collection = this.Control.Appearances;

					this.itemAppearanceHolder.Appearance = value;
					this.NotifyPropChange( PropertyIds.ItemAppearance );
				}
			}
		}

		/// <summary>
		/// Returns true if the Appearance property has a valid instance.
		/// </summary>
		/// <seealso cref="AppearanceBase"/>
		/// <seealso cref="ShouldSerializeItemAppearance"/>
		/// <seealso cref="ResetItemAppearance"/>
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) ]
		[ Browsable(false) ]
		public bool HasItemAppearance
		{
			get
			{ 
				return ( null != this.itemAppearanceHolder && this.itemAppearanceHolder.HasAppearance );
			}
		}

		/// <summary>
		/// Returns true if the Appearance property has a valid instance to
		/// serialize.
		/// </summary>
		/// <seealso cref="AppearanceBase"/>
		/// <seealso cref="ResetItemAppearance"/>
		/// <seealso cref="HasItemAppearance"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		protected bool ShouldSerializeItemAppearance()
		{
			return this.HasItemAppearance && this.itemAppearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Resets the Appearance back to null.
		/// </summary>
		/// <seealso cref="AppearanceBase"/>
		/// <seealso cref="ShouldSerializeItemAppearance"/>
		/// <seealso cref="HasItemAppearance"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetItemAppearance()
		{
			if ( this.HasItemAppearance )
			{
				this.itemAppearanceHolder.Reset();

				this.NotifyPropChange( PropertyIds.ItemAppearance );
			}
		}
		#endregion // ItemAppearance

		#region HeaderAppearance
		/// <summary>
		/// An AppearanceObject override that provides logic for 
		/// serialization and accessing AppearanceChanged events
		/// </summary>
		[ LocalizedDescription("LD_Group_P_HeaderAppearance") ]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public AppearanceBase HeaderAppearance
		{
			get 
			{ 
				if ( null == this.headerAppearanceHolder )
				{
					// Return null if the Control property is null
					//
					if ( null == this.Control )
						return null;

					// Create the appearance holder
					//
					this.headerAppearanceHolder = new AppearanceHolder();

					// Hook into the SubObjectPropChanged event
					//
					this.headerAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				// Provide the Holder with the AppearanceCollection
				//
				if ( null != this.Control )
					this.headerAppearanceHolder.Collection = this.Control.Appearances;

				return this.headerAppearanceHolder.Appearance;
			}

			set
			{
				if ( null == this.headerAppearanceHolder || !this.headerAppearanceHolder.HasAppearance || value != this.headerAppearanceHolder.Appearance )
				{
					if ( null == this.headerAppearanceHolder )
					{
						// Create the appearance holder
						//
						this.headerAppearanceHolder = new AppearanceHolder();

						// Hook into the SubObjectPropChanged event
						//
						this.headerAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					// Provide the Holder with the AppearanceCollection
					//
					if ( null != this.Control )
						this.headerAppearanceHolder.Collection = this.Control.Appearances;

					this.headerAppearanceHolder.Appearance = value;
					this.NotifyPropChange( PropertyIds.HeaderAppearance );
				}
			}
		}

		/// <summary>
		/// Returns true if the Appearance property has a valid instance.
		/// </summary>
		/// <seealso cref="AppearanceBase"/>
		/// <seealso cref="ShouldSerializeHeaderAppearance"/>
		/// <seealso cref="ResetHeaderAppearance"/>
		[ Browsable(false) ]
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) ]
		public bool HasHeaderAppearance
		{
			get
			{ 
				return ( null != this.headerAppearanceHolder && this.headerAppearanceHolder.HasAppearance );
			}
		}

		/// <summary>
		/// Returns true if the Appearance property has a valid instance to
		/// serialize.
		/// </summary>
		/// <seealso cref="AppearanceBase"/>
		/// <seealso cref="ResetHeaderAppearance"/>
		/// <seealso cref="HasHeaderAppearance"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		protected bool ShouldSerializeHeaderAppearance()
		{
			return this.HasHeaderAppearance && this.headerAppearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Resets the Appearance back to null.
		/// </summary>
		/// <seealso cref="AppearanceBase"/>
		/// <seealso cref="ShouldSerializeHeaderAppearance"/>
		/// <seealso cref="HasHeaderAppearance"/>
		[ EditorBrowsable( EditorBrowsableState.Advanced ) ]
		public void ResetHeaderAppearance()
		{
			if ( this.HasHeaderAppearance )
			{
				this.headerAppearanceHolder.Reset();

				this.NotifyPropChange( PropertyIds.HeaderAppearance );
			}
		}
		#endregion // HeaderAppearance

		#region OnDeserialization

		// Calls the virtual OnDeserialization method.
		//
		void IDeserializationCallback.OnDeserialization( object sender )
		{
			// Handlers are not serialized, so each restored sub-object is hooked again here before
			// the virtual hook runs.
			if ( null != this.appearanceHolder )
				this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;

			if ( null != this.headerAppearanceHolder )
				this.headerAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;

			if ( null != this.itemAppearanceHolder )
				this.itemAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;

			if ( null != this.items )
				this.items.SubObjectPropChanged += this.SubObjectPropChangeHandler;

			this.OnDeserialization( sender );
		}

		/// <summary>
		/// The GetObjectData method is called when serialization occurs. Override this method to add custom serialization code.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The streaming context.</param>
		protected virtual void GetObjectData(SerializationInfo info, StreamingContext context)
		{
		}


		/// <summary>
		/// The OnDeserialization method is called after the object graph has been completely deserialized, overriding the one sent into the 
		/// constructor. 
		/// </summary>
		/// <param name="sender">The parameter will be the object that raised (originated) the notification.</param>
		protected virtual void OnDeserialization( object sender )
		{
		}
		#endregion // OnDeserialization
    }
}
