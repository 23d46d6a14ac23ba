using System;
using Infragistics.Win;
using System.ComponentModel;
using System.Drawing.Design;
using Infragistics.Win.UltraWinTabs;
using System.Windows.Forms;
using System.Collections;
using System.Drawing;
using System.Data;
using System.Reflection;
using Infragistics.Shared;


namespace Infragistics.Win.UltraWinTabControl
{
	/// <summary>
	/// UltraTabStripControl
	/// </summary>
	[ UltraLicense( "UltraTabStripControl"),
    ToolboxBitmap( typeof( UltraTabStripControl ) ),
    LicenseProvider( typeof( Infragistics.Shared.UltraLicenseProvider ) ) ]
	public class UltraTabStripControl : Infragistics.Win.UltraWinTabControl.UltraTabControlBase,
        IUltraLicensedComponent
	{   
		private static readonly object EVENT_TABDATAINITIALIZED			= new object();
        
		private UltraLicense license	= null;	
		
		private object		dataSource		= null;
		private string		dataMember		= string.Empty;
		private string		tabKeyMember	= string.Empty;
		private string		tabTextMember	= string.Empty;		
		private string		toolTipTextMember = string.Empty;
		private string		sortMember		= string.Empty;

		private bool        inSetDataBinding = false;
		private bool		inPositionChanged = false;
		private int			sortVersion = 0;
		private int			listObjectVersion = 1;
		private int			listObjectVersionSynched = 1;
		private bool		inSyncListObjects = false;

		private BindingManagerBase	bindingManager		= null;
		private PropertyDescriptor	tabKeyMemberDescriptor	= null;
		private PropertyDescriptor	tabTextMemberDescriptor	= null;
		private PropertyDescriptor	toolTipTextMemberDescriptor = null;
		private PropertyDescriptor	sortMemberDescriptor	= null;
		private SortDirection		sortDirection			= SortDirection.Ascending;

		private UltraTab lastAddedTab = null;

		#region Constructor

		/// <summary>
		/// UltraTabStripControl Constructor
		/// </summary>
		public UltraTabStripControl()
		{  		
			// A missing license file leaves license null, and construction still goes ahead.
			try
			{
				license = LicenseManager.Validate( 
					typeof( UltraTabStripControl ), this) as UltraLicense;
			}
			catch( System.IO.FileNotFoundException )
			{
			}
		}

		#endregion Constructor

		/// <summary>
		/// Only the most recent tab keeps the add-row mark. The previous one is cleared when
		/// another tab takes its place.
		/// </summary>
		internal void InternalSetLastAddedTab( UltraTab tab )
		{
			if ( this.lastAddedTab != tab )
			{
				if ( null != this.lastAddedTab )
					this.lastAddedTab.InternalSetIsAddRow( false );

				this.lastAddedTab = tab;
			}
		}

		#region About
		
		/// <summary>
		/// Returns the version for this assembly.
		/// </summary>
		[ EditorBrowsableAttribute( System.ComponentModel.EditorBrowsableState.Never ),
			DesignOnly( true ),
		    LocalizedCategory("LC_Design"),
            LocalizedDescription("LD_UltraTabStripControl_P_About"),
		    ParenthesizePropertyName( true ),
		    DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ),
		    Editor( typeof( AboutDialogEditor ), typeof( System.Drawing.Design.UITypeEditor ) ) ]
		public object About
		{
			get{ return null; }
		}
		
		#endregion About

		#region IUltraLicensedComponent Implementation

		/// <summary>
		/// Returns the license for the current component instance, if any.
		/// </summary>
		UltraLicense IUltraLicensedComponent.License 
		{
			get{ return this.license; }
		}
		
		#endregion IUltraLicensedComponent Implementation
		
		#region Events

		// data-binding
		/// <summary>
		/// Called when a UI element's data context has been initialized.
		/// </summary>
		/// <param name="e">Event parameters</param>
		protected virtual void OnTabDataInitialized( TabDataInitializedEventArgs e )
		{
			if( e == null )
				throw new ArgumentException(SR.GetString("LE_V2_Exception_3"));

			TabDataInitializedEventHandler handlerTabDataInitialized = (TabDataInitializedEventHandler)this.Events[  UltraTabStripControl.EVENT_TABDATAINITIALIZED ];

			if ( handlerTabDataInitialized != null )
                handlerTabDataInitialized( this, e );
		}
        
		/// <summary>
		/// Called when a UI element's data context has been initialized.
		/// </summary>
		/// <param name="e">Event parameters</param>
		internal void RaiseTabDataInitialized( TabDataInitializedEventArgs e )
		{
			this.OnTabDataInitialized( e );
		}
    
		/// <summary>
		/// Occurs when the DataSource component has been fully initialized.
		/// </summary>
		[LocalizedDescription("LD_UltraTabStripControl_E_TabDataInitialized")]
		public event TabDataInitializedEventHandler TabDataInitialized
		{
			add{ this.Events.AddHandler(   UltraTabStripControl.EVENT_TABDATAINITIALIZED, value); }
			remove{ this.Events.RemoveHandler( UltraTabStripControl.EVENT_TABDATAINITIALIZED, value); }
		}
		#endregion Events

		#region Dispose

		/// <summary>
		/// Releases the resources used by the control.
		/// </summary>
		/// <param name="disposing">True if managed resources should be released.</param>
		protected override void Dispose( bool disposing )
		{
			if ( disposing )
			{
				// Unwiring before disposal removes the list and currency manager handlers, so no
				// events reach a disposed control.
				this.UnWireDataSource();

				if ( this.dataSource is IComponent )
					((IComponent)this.dataSource).Disposed -= new EventHandler(OnDataSourceDisposed);

				if ( null != this.license )
				{
					this.license.Dispose();
					this.license = null;
				}
			}

			base.Dispose( disposing );
		}

		#endregion Dispose

		#region Private\Internal Properties


		internal IBindingList BindingList
		{
			get 
			{
				if ( this.bindingManager is CurrencyManager )
					return ((CurrencyManager)this.bindingManager).List as IBindingList;

				return null;
			}
		}

		internal bool InPositionChanged
		{
			get{ return this.inPositionChanged; }
		}

		internal IList List
		{
			get 
			{
				if ( this.bindingManager is CurrencyManager )
					return ((CurrencyManager)this.bindingManager).List;

				return null;
			}
		}

		internal int ListObjectVersion
		{
			get{ return this.listObjectVersion; }
		}

		internal int ListObjectVersionSynched
		{
			get{ return this.listObjectVersionSynched; }
		}

		internal PropertyDescriptor SortMemberDescriptor
		{
			get{ return this.sortMemberDescriptor; }
		}

		internal PropertyDescriptor TabKeyMemberDescriptor
		{
			get{ return this.tabKeyMemberDescriptor; }
		}

		internal PropertyDescriptor TabTextMemberDescriptor
		{
			get{ return this.tabTextMemberDescriptor; }
		}
		
		internal PropertyDescriptor ToolTipTextMemberDescriptor
		{
			get{ return this.toolTipTextMemberDescriptor; }
		}

		internal int SortVersion
		{
			get{ return this.sortVersion; }
		}

		#endregion Private\Internal Properties

		#region Public Methods

		/// <summary>
		/// Returns the zero-based index for the supplied <b>UltraTab</b>.  This
		/// index will be -1 if the tab is not bound to any item in the <b>DataSource</b>
		/// </summary>
		/// <param name="tab">The <see cref="Infragistics.Win.UltraWinTabControl.UltraTab"/> to get the index for.</param>
		/// <returns>Returns the zero-based index for the supplied tab.</returns>
		public int GetListIndexFromTab( UltraTab tab )
		{
			if ( tab == null )
				throw new ArgumentNullException(SR.GetString("LE_V2_Exception_14"));

			return tab.ListIndex;
		}

		/// <summary>
		/// Returns the object on the underlying list for the supplied <b>UltraTab</b>.  This
		/// object will be null if the tab is not bound to any item in the <b>DataSource</b>
		/// </summary>
		/// <param name="tab">The <see cref="Infragistics.Win.UltraWinTabControl.UltraTab"/> to get the object for.</param>
		/// <returns>Returns the object on the underlying list for the supplied tab.</returns>
		public Object GetListObjectFromTab( UltraTab tab )
		{
			if ( tab == null )
				throw new ArgumentNullException(SR.GetString("LE_V2_Exception_14"));

			return tab.ListObject;
		}

		/// <summary>
		/// Returns the <see cref="Infragistics.Win.UltraWinTabControl.UltraTab"/> for the item on the list with the supplied index- null is
		/// returned if there is no tab for the supplied index.
		/// </summary>
		/// <param name="listIndex">The zero-based index of the item to get the associated tab for.</param>
		/// <returns>Returns the tab for the item on the list with the supplied index.</returns>
		public UltraTab GetTabFromListIndex( int listIndex )
		{
			// The index must be inside the bound list. The tab at the same position is tried first
			// as the common case before scanning all tabs.
			if ( listIndex < 0 || this.List == null || listIndex >= this.List.Count )
				throw new ArgumentOutOfRangeException(SR.GetString("LE_V2_Exception_15"));

			this.SyncListObjects(); 

			if (  this.Tabs[ listIndex ].ListIndex == listIndex )
				return this.Tabs[ listIndex ];
			
			foreach ( UltraTab tab in this.Tabs )
				if ( tab.ListIndex == listIndex )
					return tab;

			return null;
		}

		/// <summary>
		/// Returns the <see cref="Infragistics.Win.UltraWinTabControl.UltraTab"/> whose associated underlying list object is the one
		/// supplied in the <b>listObject</b> parameter.
		/// </summary>
		/// <param name="listObject">The object of the underlying list to return the associated tab for.</param>
		/// <returns>Returns the <see cref="Infragistics.Win.UltraWinTabControl.UltraTab"/> whose associated underlying list object is the one
		/// supplied in the <b>listObject</b> parameter. Null is returned if no tab is associated with
		/// supplied list object.</returns>
		public UltraTab GetTabFromListObject( Object listObject )
		{
			// A tab matches if it holds the same object, or if the collection's comparison object
			// for its list object equals that of the argument.
			this.SyncListObjects();

			UltraTabsCollection tabs = this.Tabs;
            object comparerObject = tabs.GetObjectForTabComparision(listObject);

			foreach ( UltraTab tab in tabs )
			{
                if (tab.ListObject == listObject)
					return tab;

                if (comparerObject == tabs.GetObjectForTabComparision(tab.ListObject))
					return tab;
			}

			return null;
		}

		/// <summary>
		/// Returns or sets an object from which the data-bound control retrieves its list of data items.
		/// </summary>
		/// <remarks>
		/// <para class="body">
		/// To connect to a data source, set the BoundDataSource property to a valid data source. 
		/// This data source can be of various types, including common data source types such as 
		/// <b>DataView</b>, <b>Data Table</b>,and <b>DataSet</b>. 
		/// </para>
		/// <para class="body">
		/// Once the BoundDataSource property has been set, the BoundDataMember property must also be set. 
		/// If the data source contains only one data member, BoundDataMember must still be explicitly 
		/// set to that single data member.
		/// </para>
		/// </remarks>
		[LocalizedDescription("LD_UltraTabStripControl_P_DataSource")]
		[LocalizedCategory("LC_Data")]
		[TypeConverter("System.Windows.Forms.Design.DataSourceConverter, System.Design")]
		[DefaultValue( null )]
		[RefreshProperties (RefreshProperties.All)]
		public object DataSource
		{
			get
			{
				return this.dataSource;
			}
			set
			{
				// Reassigning an equal source does nothing. The Disposed handler is moved from the
				// old component to the new one, so a disposed source unbinds the control.
				if ( this.dataSource != null && this.dataSource.Equals( value ) )
					return;

				if ( this.dataSource != null && this.dataSource is IComponent )
					((IComponent)this.dataSource).Disposed -= new EventHandler(OnDataSourceDisposed);

				this.dataSource = value;

				if ( this.dataSource is IComponent )
					((IComponent)this.dataSource).Disposed += new EventHandler(OnDataSourceDisposed);

				this.SetDataBinding( this.dataSource, this.dataMember );

				this.NotifyPropChange( UltraTabControlPropertyId.DataSource );
			}
		}


		/// <summary>
		/// Returns or sets which member of data-bound control's BoundDataSource should be displayed.
		/// </summary>
		/// <remarks>
		/// <para class="body">
		/// The BoundDataMember property is read at run time to determine which list of data to 
		/// access and display in the bound control, if the DataSource refers to a 
		/// <b>DataView</b>, or a list of <see cref="Infragistics.Win.UltraWinTabControl.UltraTab">UltraTabs</see>.
		/// </para>
		/// <para class="body">
		/// If there are multiple tables in a data set, BoundDataMember should refer to a specific data member.
		/// </para>
		/// </remarks>
		[LocalizedDescription("LD_UltraTabStripControl_P_DataMember")]
		[LocalizedCategory("LC_Data")]
		[DefaultValue("")]
		[RefreshProperties (RefreshProperties.All)]
		[Editor("System.Windows.Forms.Design.DataMemberListEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")]
		public string DataMember
		{
			get
			{
				return this.dataMember;
			}
			set
			{
				if ( this.dataMember != null && this.dataMember.Equals( value ) )
					return;

				this.dataMember = value == null ? string.Empty : value;

				this.SetDataBinding( this.dataSource, this.dataMember );

				this.NotifyPropChange( UltraTabControlPropertyId.DataMember );
			}
		}

		/// <summary>
		/// The direction that the tabs are sorted on the <see cref="Infragistics.Win.UltraWinTabControl.UltraTabStripControl"/>.
		/// </summary>
		[LocalizedDescription("LD_UltraTabStripControl_P_SortDirection")]
		[LocalizedCategory("LC_Data")]
		[DefaultValue( SortDirection.Ascending )]
		public SortDirection SortDirection
		{
			get
			{
				return this.sortDirection;
			}
			set
			{
				if ( this.sortDirection != value )
				{
					// An undefined enum value is rejected only when it differs from the current
					// one.
					if ( !Enum.IsDefined( typeof( SortDirection ), value ) )
						throw new System.ArgumentException();

					this.sortDirection = value;

					// Bumping sortVersion tells the tab collection to sort again.
					this.sortVersion++;
					this.NotifyPropChange( UltraTabControlPropertyId.SortDirection );
				}
			}
		}

		/// <summary>
		/// The property whose data will be used to sort the <see cref="Infragistics.Win.UltraWinTabControl.UltraTab"/>s.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// The tabs can be sorted either by specifying the <b>SortMember</b> or by calling the
		/// <see cref="Infragistics.Win.UltraWinTabControl.UltraTabStripControl.Sort"/> method.
		/// </p>
		/// </remarks>
		[LocalizedDescription("LD_UltraTabStripControl_P_SortMember")]
		[LocalizedCategory("LC_Data")]
		[DefaultValue( "" )]
		[Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")]
		public string SortMember
		{
			get
			{
				return this.sortMember;
			}
			set
			{
				string newValue = this.StripMember( value );

				if ( this.sortMember != newValue )
				{
					this.sortMember = newValue;

					this.sortVersion++;

					this.InitializePropertyDescriptors();

					this.NotifyPropChange( UltraTabControlPropertyId.SortMember );
				}
			}
		}

		/// <summary>
		/// Returns or sets the property for establishing the unique identifier for each <see cref="Infragistics.Win.UltraWinTabControl.UltraTab"/>.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// <b>TabKeyMember</b> is a string representing the name of the property that supplies a unique 
		/// identifier for each item in the underlying list from which the 
		/// <see cref="Infragistics.Win.UltraWinTabControl.UltraTab"/>s will be populated.
		/// </p>
		/// </remarks>
		[LocalizedDescription("LD_UltraTabStripControl_P_TabKeyMember")]
		[LocalizedCategory("LC_Data")]
		[DefaultValue( "" )]
		[Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")]
		public string TabKeyMember
		{
			get
			{
				return this.tabKeyMember;
			}
			set
			{
				string newValue = this.StripMember( value );

				if ( this.tabKeyMember != newValue )
				{
					this.tabKeyMember = newValue;

					this.InitializePropertyDescriptors( );

					this.NotifyPropChange( UltraTabControlPropertyId.TabKeyMember );
				}
			}
		}
		/// <summary>
		/// Returns or sets the property for establishing the text of the <see cref="Infragistics.Win.UltraWinTabControl.UltraTab"/> Header.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// <b>TabTextMember</b> is a string representing the name of the property that supplies the caption text for each <see cref="Infragistics.Win.UltraWinTabControl.UltraTab"/>. 
		/// </p>
		/// </remarks>
		[LocalizedDescription("LD_UltraTabStripControl_P_TabTextMember")]
		[LocalizedCategory("LC_Data")]
		[DefaultValue( "" )]
		[Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")]
		public string TabTextMember
		{
			get
			{
				return this.tabTextMember;
			}
			set
			{
				string newValue = this.StripMember( value );
				
				if ( this.tabTextMember != newValue )
				{
					this.tabTextMember = newValue;

					this.InitializePropertyDescriptors( );

					this.NotifyPropChange( UltraTabControlPropertyId.TabTextMember );
				}
			}
		}
		/// <summary>
		/// Returns or sets the property for establishing the text for the <see cref="Infragistics.Win.UltraWinTabControl.UltraTab"/> ToolTip.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// <b>ToolTipTextMember</b> is a string representing the name of the property that supplies the text 
		/// for the ToolTip for each <see cref="Infragistics.Win.UltraWinTabControl.UltraTab"/>.
		/// </p>
		/// </remarks>
		[LocalizedDescription("LD_UltraTabStripControl_P_ToolTipTextMember")]
		[LocalizedCategory("LC_Data")]
		[DefaultValue( "" )]
		[Editor("System.Windows.Forms.Design.DataMemberFieldEditor, System.Design", "System.Drawing.Design.UITypeEditor, System.Drawing")]
		public string ToolTipTextMember
		{
			get
			{
				return this.toolTipTextMember;
			}
			set
			{
				string newValue = this.StripMember( value );

				if ( this.toolTipTextMember != newValue )
				{
					this.toolTipTextMember = newValue;

					this.InitializePropertyDescriptors( );

					this.NotifyPropChange( UltraTabControlPropertyId.ToolTipTextMember );
				}
			}
		}

		/// <summary>
		/// Sets the data bindings of the dataView control.
		/// </summary>
		/// <param name="dataSource">The data source.</param>
		/// <param name="dataMember">The data member.</param>
		public void SetDataBinding( object dataSource, string dataMember )
		{
			// Source and member are stored even while initializing or re-entering. The binding is
			// then built later from these values.
			this.dataSource = dataSource;
			this.dataMember = dataMember;

			if ( this.Initializing )
				return;

			if ( this.inSetDataBinding )
				return;

			this.inSetDataBinding = true;

			try
			{
				this.UnWireDataSource();

				if ( this.DataSource != null && this.BindingContext != null )
					this.bindingManager = this.BindingContext[ this.DataSource, this.DataMember ];
				else
					this.bindingManager = null;

				this.OnListManagerSet();

				// Internal tab storage is grown to the list size in advance. An empty list skips
				// this.
				if ( this.bindingManager != null && this.List != null && this.List.Count > 0 )
					this.Tabs.EnsureInternalListCapacity( this.List.Count );
            }
			finally
			{
				this.inSetDataBinding = false;
			}
		}

		#endregion Public Methods

		#region Private\Internal Methods
		/// <summary>
		/// For lists that are not IBindingList and hold primitives, strings, DateTime, Decimal,
		/// DayOfWeek or Color, this returns one "Value" property that yields the item itself. Such
		/// items have no named properties to bind tab text to.
		/// </summary>
		private PropertyDescriptorCollection GetItemProperties( BindingManagerBase bm )
		{
			CurrencyManager cm = bm as CurrencyManager;

			if ( cm == null )
				return bm.GetItemProperties();

			IList list = cm.List;

			if ( list is IBindingList )
				return bm.GetItemProperties();

			PropertyDescriptorCollection props = cm.GetItemProperties();

			// The element type is taken from the first descriptor, then the array element type,
			// then the first non-null item. An empty or all-null list gives no type and the plain
			// properties are returned.
			Type type = null;

			if ( props.Count > 0 )
				type = props[0].ComponentType;

			if ( type == null && list is Array )
				type = list.GetType().GetElementType();

			if ( type == null && list.Count > 0 )
			{
				foreach( object item in list )
				{
					if ( item != null )
					{
						type = item.GetType();
						break;
					}
				}
			}

			if ( IsKnownType( type ) )
			{
				PropertyDescriptorCollection programmaticPDC = new PropertyDescriptorCollection( new ValuePropertyDescriptor [] { new ValuePropertyDescriptor( type, this, "Value" ) } );
				return programmaticPDC;
			}

			return props;
		}
		
		private class ValuePropertyDescriptor	: PropertyDescriptor
		{
			Type type = null;
			UltraTabStripControl tabStripControl = null;

			internal ValuePropertyDescriptor( Type type, UltraTabStripControl tabStripControl, string name ) : base( name, null )
			{
				this.type = type;
				this.tabStripControl = tabStripControl;
			}

			public override Type ComponentType
			{
				get
				{
					return type;
				}
			}

			public override bool CanResetValue(object component)
			{
				return false;
			}

			public override object GetValue(object component)
			{
				return component;
			}

			public override bool IsReadOnly
			{
				get
				{
					return false;
				}
			}

			public override Type PropertyType
			{
				get
				{
					return type;
				}
			}

			public override void ResetValue(object component)
			{
			}

			/// <summary>
			/// The value is written back into the list at the tab's ListIndex. The tab is then
			/// handed the item read back from the list.
			/// </summary>
			public override void SetValue(object tab, object value)
			{
				UltraTab ultraPageControlPage = tab as UltraTab;
				
				if ( ultraPageControlPage != null )
				{
					if ( this.tabStripControl.List != null )
					{
						this.tabStripControl.List[ ultraPageControlPage.ListIndex ] = value;
						ultraPageControlPage.InternalSetListObject( this.tabStripControl.List[ ultraPageControlPage.ListIndex ] );
					}
				}
			}

			public override bool ShouldSerializeValue(object component)
			{
				return true;
			}
		}

		private static bool IsKnownType( Type type )
		{
			if ( type == null )
				return false;

			if ( type.IsPrimitive )
				return true;

			if ( !typeof( DateTime ).Equals( type) 	&&
				 !typeof( DayOfWeek).Equals( type)	&&
				 typeof( Decimal) != type			&&
				 typeof( string) != type			&&
				 typeof( Color) != type		)
				return false;

			return true;
		}

		/// <summary>
		/// All four descriptors are cleared first, so a member name that no longer matches any
		/// property leaves its descriptor null. Nothing is resolved until the control is
		/// initialized and bound.
		/// </summary>
		private void InitializePropertyDescriptors()
		{
			this.sortMemberDescriptor = null;
			this.tabKeyMemberDescriptor = null;
			this.tabTextMemberDescriptor = null;
			this.toolTipTextMemberDescriptor = null;

			if ( this.dataSource == null || 
				this.bindingManager == null ||
				 ! this.Initialized )
				return;

			PropertyDescriptorCollection props = this.GetItemProperties( this.bindingManager );
			
			PropertyDescriptor pdFirstValid = null;
			
			foreach( PropertyDescriptor pd in props )
			{
				// Properties that are lists (other than arrays) are skipped. They describe child
				// lists, not values for a tab.
				if ( !typeof( IList ).IsAssignableFrom( pd.PropertyType ) 
					|| typeof( Array ).IsAssignableFrom( pd.PropertyType) )
				{
					if ( pdFirstValid == null )
						pdFirstValid = pd;

					// Matching is case-sensitive under the current culture, and only the first
					// match is kept.
					if ( null != this.sortMember && null == this.sortMemberDescriptor && string.Compare( this.sortMember, pd.Name, false, System.Globalization.CultureInfo.CurrentCulture ) == 0 )
						this.sortMemberDescriptor = pd;

					if ( null != this.tabKeyMember && null == this.tabKeyMemberDescriptor	&& string.Compare( this.tabKeyMember,	pd.Name, false, System.Globalization.CultureInfo.CurrentCulture ) == 0 )
						this.tabKeyMemberDescriptor = pd;

					if ( null != this.tabTextMember && null == this.tabTextMemberDescriptor	&& string.Compare( this.tabTextMember,	pd.Name, false, System.Globalization.CultureInfo.CurrentCulture ) == 0 )
						this.tabTextMemberDescriptor = pd;

					if ( null != this.toolTipTextMember && null == this.toolTipTextMemberDescriptor	&& string.Compare( this.toolTipTextMember,	pd.Name, false, System.Globalization.CultureInfo.CurrentCulture ) == 0 )
						this.toolTipTextMemberDescriptor = pd;
				}
			}
			
			// Caption falls back to the key property, then to the first usable property, so bound
			// tabs always get some text when the list has any non-list property.
			if ( null == this.tabTextMemberDescriptor )
			{
				if ( null != this.tabKeyMemberDescriptor )
					this.tabTextMemberDescriptor = this.tabKeyMemberDescriptor;
				else
					this.tabTextMemberDescriptor = pdFirstValid;
			}

			// In the designer, only the caption descriptor is kept. Keys, tooltips and sorting are
			// left off.
			if ( this.DesignMode )
			{
				this.sortMemberDescriptor = null;
				this.tabKeyMemberDescriptor = null;
				this.toolTipTextMemberDescriptor = null;
			}
		}

		/// <summary>
		/// Structural changes bump listObjectVersion so that the next SyncListObjects rebuilds the
		/// tabs. Exceptions are swallowed at run time and rethrown only in the designer.
		/// </summary>
		private void OnBindingListChanged( object sender, ListChangedEventArgs e )
		{
			try
			{
				switch ( e.ListChangedType )
				{
					case ListChangedType.ItemMoved:
						this.listObjectVersion++;
                        
						// Tab should be reset to the item it's being moved to. Otherwise tabs would be deleted.
						//
						if ( e.NewIndex >= 0 && e.OldIndex >= 0 && e.NewIndex != e.OldIndex )
						{
							UltraTab tab = this.GetTabFromListObject( this.List[ e.NewIndex ] );

							if ( null != tab )
								this.Tabs.ResetTabListInfo( tab, e.NewIndex, this.List[ e.NewIndex ] );
						}

						break;

					case ListChangedType.ItemAdded:
						this.listObjectVersion++;
						break;

					case ListChangedType.ItemDeleted:
						
						// NewIndex is preferred for a deletion, with OldIndex as the fallback.
						// When both are negative, only the version moves.
						if ( e.NewIndex >= 0 )
							this.Tabs.BoundTabDeleted( e.NewIndex );
						else if ( e.OldIndex >= 0 )
							this.Tabs.BoundTabDeleted( e.OldIndex );

						this.listObjectVersion++;
						break;

					case ListChangedType.PropertyDescriptorAdded:
					case ListChangedType.PropertyDescriptorChanged:
					case ListChangedType.PropertyDescriptorDeleted:
						this.InitializePropertyDescriptors( );	
						this.TabManager.Dirty( true, false, true );
						break;

					case ListChangedType.Reset:
						this.listObjectVersion++;
						this.SyncListObjects( );
						break;
				}
			}
			catch( Exception )
			{
				if ( this.IsDesignMode )
					throw;
			}
		}

		private void OnBindingsChanged(object sender, CollectionChangeEventArgs e)
		{
		}

		private void OnCurrentChanged( object sender, EventArgs ea )
		{
		}

		private void OnDataSourceDisposed(object sender, EventArgs e)
		{
			// The member is cleared first, so that rebinding with a null source does not look up
			// the old member.
			this.DataMember = null;
			this.DataSource = null;
		}

		/// <summary>
		/// A negative index means the whole list changed, so every tab is redrawn instead of a
		/// single tab.
		/// </summary>
		private void OnItemChanged( object sender, ItemChangedEventArgs e )
		{
			if ( e.Index >= 0 )
			{
				UltraTab tab = this.GetTabFromListIndex( e.Index );

				if ( null != tab )
					this.TabManager.DirtyTabItem( tab, true, true, false );
			}
			else
				this.TabManager.Dirty( true, true, false );
		}

		/// <summary>
		/// This runs after the binding manager changes. It clears the tabs' data, fixes the data
		/// member, wires list events and, in the finally block, re-sorts, re-reads descriptors and
		/// re-selects. The finally steps run even when there is no manager.
		/// </summary>
		private void OnListManagerSet(  )
		{
			if ( ! this.Initialized )
				return;

			try
			{
				this.Tabs.ClearData( );

				if ( null == this.bindingManager )
					return;

				if ( null != this.bindingManager )
				{
					if ( this.DesignMode )
						this.InitialSelectedTab = null;

					// verify datamember contains list not property, otherwise switch datamember
					PropertyDescriptorCollection members = bindingManager.GetItemProperties();
					bool found = false;
					string name = null;
					// If every item property is a list (IList but not Array), the data member
					// names a container rather than a row list. In that case it is extended with
					// the first such property, for example "Orders" becomes "Orders.Lines".
					foreach (PropertyDescriptor member in members)
					{
						if ( typeof( IList ).IsAssignableFrom( member.PropertyType ) 
							&& !typeof( Array ).IsAssignableFrom( member.PropertyType ) )
						{
							if ( name == null )
								name = member.Name;
						}
						else
						{
							found = true;
							break;
						}
					}
					// The manager is only replaced when no plain property was found and at least
					// one list property exists.
					if ( !found && name != null)
					{
						string newName = this.dataMember;
						if ( newName != null && newName.Length > 0 ) 
							newName += "." + name;
						else 
							newName = name;
						this.bindingManager = this.BindingContext[ this.DataSource, newName ];
					}
				}

				this.WireDataSource( );

				if ( null != this.bindingManager && this.DesignMode )
					this.Tabs.AddDummyTabs( );
			}
			finally
			{
				if ( null != this.UIElement )
				{
					// Increase the sort version so that we sort the tabs.
					this.sortVersion++;
                
					this.InitializePropertyDescriptors();
					// Also selected tab needs to get synced with the currency manager's position
					// when the control is first opened.
					// 
					this.SyncSelectedTabWithPosition();
						
					this.UIElement.DirtyChildElements( true );
				}
			}
		}

		private void OnPositionChanged( object sender, EventArgs e )
		{
			this.SyncSelectedTabWithPosition();
		}

		/// <summary>
		/// Only the text after the last dot is kept. For example, "Orders.Customer.Name" becomes
		/// "Name", and null or empty becomes an empty string.
		/// </summary>
		private string StripMember( string text )
		{
			if ( text == null || text.Length < 1 )
				return string.Empty;

			string[] components = text.Split( new char[]{ '.' } );
			int length = components.Length - 1;
			return components[length];
		}
		/// <summary>
		/// This pushes the selected tab's ListIndex into the binding manager's position. Tabs with
		/// ListIndex below 0 are not bound to an item and leave the position as it is.
		/// </summary>
		internal void SyncPositionWithSelectedTab()
		{
			if ( this.inPositionChanged 
				|| null == this.bindingManager 
				|| this.DesignMode )
				return;

			this.SyncListObjects();

			UltraTab selectedTab = this.SelectedTab;

			if ( null == selectedTab || null == this.bindingManager )
				return;

			if ( selectedTab.ListIndex >= 0 )
				this.bindingManager.Position = selectedTab.ListIndex; 
		}

		/// <summary>
		/// The inPositionChanged flag is set while the selection follows the binding position.
		/// SyncPositionWithSelectedTab checks it and returns, which keeps the two from driving each
		/// other in a loop.
		/// </summary>
		internal void SyncSelectedTabWithPosition()
		{
			if ( null == this.bindingManager || this.DesignMode )
				return;

			this.SyncListObjects();

			this.inPositionChanged = true;

			try
			{
				int position = this.bindingManager.Position;

				UltraTab tab = null;

				// Tabs are indexed by list position here. A position of -1, as on an empty list,
				// or past the tab count selects no tab.
				if ( position >= 0 && position < this.Tabs.Count )
				{
					tab = this.Tabs[ position ];
					tab.InternalSetListObject( this.List[ position ] ); 
				}

				this.TabManager.SelectedTabItem = tab;
			}
			finally
			{
				this.inPositionChanged = false;
			}
		}

		/// <summary>
		/// Rebuilds the link between tabs and list items only when listObjectVersion has moved past
		/// listObjectVersionSynched. The inSyncListObjects flag stops re-entry while SyncTabOrder,
		/// sorting or positioning calls back into this method.
		/// </summary>
		internal void SyncListObjects()
		{
			if ( this.inSyncListObjects || null == this.bindingManager || this.DesignMode
				|| this.listObjectVersionSynched == this.listObjectVersion )
				return;

			IList list = this.List;

			if ( list == null || list.Count < 1 )
				return;

			UltraTabsCollection tabs = this.Tabs;

			// Nothing is synced while the tab collection is still empty. The version pair stays
			// unequal, so the next call tries again.
			if ( tabs.CountInternal == 0 )
				return;
			
			tabs.EnsureInternalListCapacity( list.Count );

			this.inSyncListObjects = true;
			// The synched version is recorded before the work, so a call that fails part way is
			// not retried until the list changes again.
			this.listObjectVersionSynched = this.listObjectVersion;

			try
			{
				// When the tab count and list count differ, the order must be rebuilt. For
				// example, 5 tabs against 6 list items goes straight to SyncTabOrder without the
				// per-item check.
				bool needToSyncItemOrder = tabs.CountInternal != list.Count;

				if ( ! needToSyncItemOrder )
				{
					// With equal counts, each tab is compared with the list item at the same
					// index. The first mismatch sends the whole collection to SyncTabOrder. Until
					// then, matching tabs are given the current list object.
					for ( int j = 0; j < list.Count; j++ )
					{
						UltraTab tmp = tabs[ j ];

						if ( tmp != null )
						{
                            // We need to use comparer object because list object may not match
                            // the list object stored in the tabs.
                            // 
                            if (tabs.GetObjectForTabComparision(tmp.ListObject) == 
                                tabs.GetObjectForTabComparision(list[j]))
                            {
                                tmp.InternalSetListObject( list[ j ] );
                            }
                            else
                            {
								needToSyncItemOrder = true;
								break;
							}
						}
					}
				}

				if ( needToSyncItemOrder )
				{
					tabs.SyncTabOrder( list );

					this.TabManager.Dirty( true, true, false );

					this.UIElement.DirtyChildElements( true );

					// With a sort member set, bumping sortVersion re-sorts the tabs. Otherwise the
					// tab order is put back to match the list order.
					if ( this.sortMemberDescriptor != null )
						this.sortVersion++;
					else
						// If we are not sorting, then restore the tab order to correspond
						// with the list order.
						//
						this.RestoreTabOrder( );

					this.PositionTabPages( false, true );
				}
			}
			finally
			{
				this.inSyncListObjects = false;
			}
		}
		/// <summary>
		/// This binds lazily when a source was set but no manager exists yet, for example before
		/// the BindingContext was available.
		/// </summary>
		internal void VerifyBindingManagerInitialized()
		{
			if ( null != this.bindingManager )
				return;

			if ( this.dataSource != null )
				this.SetDataBinding( this.dataSource, this.dataMember );
		}

		/// <summary>
		/// The handlers here must match WireDataSource one for one. The manager is unwired but not
		/// cleared, and SetDataBinding replaces it right after.
		/// </summary>
		internal void UnWireDataSource()
		{
			if ( this.bindingManager != null )
			{
				CurrencyManager cm = this.bindingManager as CurrencyManager;
             
				if ( cm != null )
				{
					if ( cm.List is IBindingList )
					{
						IBindingList bindingList = cm.List as IBindingList;
						if ( bindingList != null )
							bindingList.ListChanged -= new ListChangedEventHandler( OnBindingListChanged );
					}

					cm.CurrentChanged -= new EventHandler( OnCurrentChanged );
					cm.PositionChanged -= new EventHandler( OnPositionChanged );
					cm.ItemChanged -= new ItemChangedEventHandler( OnItemChanged );
				}

				this.bindingManager.Bindings.CollectionChanged -= new CollectionChangeEventHandler(this.OnBindingsChanged);
			}
		}

		private void WireDataSource()
		{
			if ( this.bindingManager != null )
			{
				CurrencyManager cm = this.bindingManager as CurrencyManager;
             
				if ( cm != null )
				{
					if ( cm.List is IBindingList )
					{
						IBindingList bindingList = cm.List as IBindingList;
						if ( bindingList != null )
							bindingList.ListChanged += new ListChangedEventHandler( OnBindingListChanged );
					}

					cm.CurrentChanged += new EventHandler( OnCurrentChanged );
					cm.PositionChanged += new EventHandler( OnPositionChanged );
					cm.ItemChanged += new ItemChangedEventHandler( OnItemChanged );
				}
				
				this.bindingManager.Bindings.CollectionChanged += new CollectionChangeEventHandler(this.OnBindingsChanged);
			}
		}

		#endregion Private\Internal Methods
	}

	/// <summary>
	/// This exposes the visible tabs as a non-generic IList. Writes go to the underlying list, and
	/// the indexer skips writing when the same object is already there.
	/// </summary>
	internal class VisibleTabsCollectionWrapper : System.Collections.IList
	{
		private VisibleTabsCollection visibleTabsCollection;

		internal VisibleTabsCollectionWrapper( UltraTabControlBase owningControl )
		{
			this.visibleTabsCollection = new VisibleTabsCollection( owningControl );
		}

		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
		{
			return this.visibleTabsCollection.GetEnumerator();
		}
		
		int System.Collections.ICollection.Count
		{
			get
			{
				return this.visibleTabsCollection.Count;
			}
		}
		void System.Collections.ICollection.CopyTo( Array array, int index )
		{
			this.visibleTabsCollection.List.CopyTo( array, index );
		}
		bool System.Collections.ICollection.IsSynchronized
		{
			get
			{
				return this.visibleTabsCollection.List.IsSynchronized;
			}
		}

		object System.Collections.ICollection.SyncRoot
		{
			get
			{
				return this.visibleTabsCollection.List.SyncRoot;
			}
		}
		int System.Collections.IList.Add( object value )
		{
			return this.visibleTabsCollection.List.Add( value );
		}

		void System.Collections.IList.Clear()
		{
			this.visibleTabsCollection.List.Clear();
		}

		bool System.Collections.IList.Contains( object value )
		{
			return this.visibleTabsCollection.List.Contains( value );
		}

		object System.Collections.IList.this[ int index ]
		{
			get
			{
				return this.visibleTabsCollection[ index ];
			}
			set
			{
				if ( this.visibleTabsCollection[ index ] != value )
					this.visibleTabsCollection.List[ index ] = value;
			}
		}

		int System.Collections.IList.IndexOf( object value )
		{
			return this.visibleTabsCollection.List.IndexOf( value );
		}

		void System.Collections.IList.Insert( int index, object value )
		{
			this.visibleTabsCollection.List.Insert( index, value );
		}

		bool System.Collections.IList.IsFixedSize
		{
			get
			{
				return false;
			}
		}

		bool System.Collections.IList.IsReadOnly
		{
			get
			{
				return false;
			}
		}

		void System.Collections.IList.Remove( object value )
		{
			this.visibleTabsCollection.List.Remove( value );
		}

		void System.Collections.IList.RemoveAt( int index )
		{
			this.visibleTabsCollection.List.RemoveAt( index );
		}


		internal VisibleTabsCollection VisibleTabsCollection
		{
			get
			{
				return this.visibleTabsCollection;
			}
		}		
	}
}
