using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;



using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinDock.Menus;
using Infragistics.Win.UltraWinDock.Menus.Design;

namespace Infragistics.Win.UltraWinDock.Menus
{
	#region UltraMenuItem

	/// <summary>
	/// Represents a single menu item in an <see cref="UltraContextMenuManager"/>.
	/// </summary>
	/// <remarks>
	/// <p class="body">Since <see cref="UltraMenuItem"/> is derived from the <b>MenuItem</b> class,
	/// its behavior is similar to that class.</p>
	/// </remarks>
	/// <seealso cref="UltraContextMenuManager"/>
	[ToolboxItem(false)]
	public class UltraMenuItem : MenuItem
	{
		#region Private Variables

		private AppearanceHolder	appearanceHolder			= null;
		private AppearanceHolder	checkedAppearanceHolder		= null;
		private AppearanceHolder	selectedAppearanceHolder	= null;
		private	SubObjectPropChangeEventHandler			subObjectPropChangeHandler				= null;

		private	object	tag	= null;

		#endregion // Private Variables

		#region Constructor

		/// <summary>
		/// Initializes a new instance of the <b>UltraMenuItem</b> class.
		/// </summary>
		public UltraMenuItem() : base()
		{
			// Draw all the items on our own. This is
			// going to give us much greater flexibility instead of using windows
			// menus.
			this.OwnerDraw = true;
			
		}
		/// <summary>
		/// Initializes a new instance of the UltraMenu class with a merge type, merge order, shortcut, text, and event handlers, and menu items.
		/// </summary>
		/// <param name="mergeType">The merge type of the new menu item</param>
		/// <param name="mergeOrder">The merge order position of the new menu item</param>
		/// <param name="shortcut">The shortcut for the new menu item</param>
		/// <param name="text">The text of the new menu item</param>
		/// <param name="onClick">An event handler that fires when the user clicks the new menu item</param>
		/// <param name="onPopup">An event handler that fires when the new menu item is about to drop down</param>
		/// <param name="onSelect">An event handler that fires when the user highlights the new menu item</param>
		/// <param name="items">An array of <see cref="MenuItem"/> objects to add to the new menu item</param>
		public UltraMenuItem( System.Windows.Forms.MenuMerge mergeType, int mergeOrder, System.Windows.Forms.Shortcut shortcut, string text, System.EventHandler onClick, System.EventHandler onPopup, System.EventHandler onSelect, MenuItem[] items ) : base( mergeType, mergeOrder, shortcut, text, onClick, onPopup, onSelect, items )
		{
			// Draw all the items on our own. This is
			// going to give us much greater flexibility instead of using windows
			// menus.
			this.OwnerDraw = true;
		}
		/// <summary>
		/// Initializes a new instance of the <seealso cref="UltraMenuItem"/> class with the specified caption for the menu item's <seealso cref="UltraMenuItem.Text"/> property.
		/// </summary>
		/// <param name="text">The menu's caption.</param>
		public UltraMenuItem(string text) : base(text)
		{
			// Draw all the items on our own. This is
			// going to give us much greater flexibility instead of using windows
			// menus.
			this.OwnerDraw = true;
		}

		/// <summary>
		/// Initializes a new instance of the <seealso cref="UltraMenu"/> class with the specified caption for the menu item's members and the method that handles the <see cref="UltraMenu.Click"/> event for the menu item.
		/// </summary>
		/// <param name="text">The menu's caption.</param>
		/// <param name="onClick">A <seealso cref="System.EventHandler"/> that represents the method that handles the <see cref="UltraMenu.Click"/> event of the menu item.</param>
		public UltraMenuItem(string text, System.EventHandler onClick) : base(text, onClick)
		{
			// Draw all the items on our own. This is
			// going to give us much greater flexibility instead of using windows
			// menus.
			this.OwnerDraw = true;
		}

		/// <summary>
		/// Initializes a new instance of the <seealso cref="UltraMenuItem"/> class with the specified caption for the menu item's Text property, a set of menu items in the collection of child menu items, the method that handles the <seealso cref="UltraMenu.Click"/> event for the menu item, and the <see cref="System.Windows.Forms.Shortcut"/> associated with the menu.
		/// </summary>
		/// <param name="text">The menu's caption.</param>
		/// <param name="onClick">A <seealso cref="System.EventHandler"/> that represents the method that handles the UltraMenuItem.Click event of the menu item.</param>
		/// <param name="shortcut">One of the Shortcut values.</param>
		public UltraMenuItem(string text, System.EventHandler onClick, System.Windows.Forms.Shortcut shortcut) : base(text, onClick, shortcut)
		{
			// Draw all the items on our own. This is
			// going to give us much greater flexibility instead of using windows
			// menus.
			this.OwnerDraw = true;
		}

		/// <summary>
		/// Initializes a new instance of the <seealso cref="UltraMenu"/> class with the specified caption for the menu item's members, a set of menu items in the collection of child menu items and the method that handles the <see cref="UltraMenu.Click"/> event for the menu item.
		/// </summary>
		/// <param name="text">The menu's caption.</param>
		/// <param name="items">An array of child <seealso cref="UltraMenu"/> objects.</param>
		public UltraMenuItem(string text, MenuItem[] items) : base(text, items)
		{
			// Draw all the items on our own. This is
			// going to give us much greater flexibility instead of using windows
			// menus.
			this.OwnerDraw = true;
		}

		/// <summary>
		/// Creates a clone of the specified menu, including all submenus contained within the menu.
		/// </summary>
		/// <returns>A cloned Menu object</returns>
		public override MenuItem CloneMenu()
		{
			// A new UltraMenuItem is created so the clone stays owner-drawn. The base CloneMenu
			// then copies this item's state and submenus into it.
			UltraMenuItem newInstance = new UltraMenuItem();
			newInstance.CloneMenu( this );
			return newInstance;
		}

		#endregion // Constructor

		#region Base class overrides

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing"></param>
		protected override void Dispose( bool disposing )
		{
			base.Dispose( disposing );
		}

		/// <summary>
		/// Called when the system needs to internally determine the size factors for an item
		/// </summary>
		/// <param name="e">A <seealso cref="System.Windows.Forms.MeasureItemEventArgs"/> that provides the graphics and item size for the item to be drawn. </param>
		protected override void OnMeasureItem(System.Windows.Forms.MeasureItemEventArgs e)
		{
			// When DrawMenuItem is false, the sizes set by the base class are kept as they are.
			base.OnMeasureItem (e);

			if ( ! this.DrawMenuItem )
				return;

			Size size;
			MenuStyle style	= this.Style;
			size = this.GetXPItemSize( e, this.IsBottomItem( e.Index ) );			

			e.ItemHeight = size.Height;
			e.ItemWidth = size.Width;
		}

		/// <summary>
		/// Overridden. Called when changing the visual appearance of a menu item control with an owner draw style.
		/// </summary>
		/// <param name="e">An instance of DrawItemEventArgs containing the parameters for the drawing operation.</param>
		protected override void OnDrawItem(System.Windows.Forms.DrawItemEventArgs e)
		{
			base.OnDrawItem (e);

			if ( ! this.DrawMenuItem )
				return;

			MenuStyle style = this.Style;
			this.DrawXPItem( e, this.IsBottomItem( e.Index ) );
		}
		#endregion
		#region Appearance

		/// <summary>
		/// Returns or sets the appearance object used to customize the values used for rendering with this menu item.
		/// </summary>
		[LocalizedDescription("LD_UltraMenuItem_P_Appearance")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public AppearanceBase Appearance
		{
			get
			{
				// The appearance holder was being instantiated in the constructor. However
				// this is no longer needed as we instantiate the appearance holder on
				// demand.
				if ( null == this.appearanceHolder )
				{
					this.appearanceHolder = new AppearanceHolder();

					this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				// Reassociate the appearance holder with the collection in case
				// they are different.
				//
				this.appearanceHolder.Collection = null != this.Appearances ?
					this.Appearances : null;

				return this.appearanceHolder.Appearance;
			}

			set
			{
				// Assigning the appearance the holder already has is skipped, so it raises no
				// change notifications. A fresh or empty holder always accepts the value.
				if ( null == this.appearanceHolder ||
					false == this.appearanceHolder.HasAppearance ||
					value != this.appearanceHolder.Appearance )
				{
					if ( null == this.appearanceHolder )
					{
						this.appearanceHolder = new AppearanceHolder();

						this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					// Reassociate the appearance object with the collection in case
					// they are different.
					//
					this.appearanceHolder.Collection	= null != this.Appearances
						? this.Appearances
						: null;
					this.appearanceHolder.Appearance	= value;
				}
			}
		}

		/// <summary>
		/// Returns true if the object has an appearance.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool HasAppearance
		{
			get
			{
				return null != this.appearanceHolder && this.appearanceHolder.HasAppearance;
			}
		}

		/// <summary>
		/// Used by the property browser to determine if the property is at its default value and therefore does not need to be persisted
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeAppearance() 
		{ 
			return this.HasAppearance && this.appearanceHolder.ShouldSerialize(); 
		}

		/// <summary>
		/// Used by designers to reset the property to its default value
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetAppearance() 
		{ 
			if ( this.HasAppearance )
				this.appearanceHolder.Reset( ); 
		}
		#endregion // Appearance

		#region CheckedAppearance
		/// <summary>
		/// Returns or sets the appearance object used to customize the values used for rendering the checked menu item.
		/// </summary>
		[LocalizedDescription("LD_UltraMenuItem_P_CheckedAppearance")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public AppearanceBase CheckedAppearance
		{
			get
			{
				// The appearance holder was being instantiated in the constructor. However
				// this is no longer needed as we instantiate the appearance holder on
				// demand.
				if ( null == this.checkedAppearanceHolder )
				{
					this.checkedAppearanceHolder = new AppearanceHolder();

					this.checkedAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				// Reassociate the appearance holder with the collection in case
				// they are different.
				//
				this.checkedAppearanceHolder.Collection = null != this.Appearances ?
					this.Appearances : null;

				return this.checkedAppearanceHolder.Appearance;
			}

			set
			{
				if ( null == this.checkedAppearanceHolder ||
					false == this.checkedAppearanceHolder.HasAppearance ||
					value != this.checkedAppearanceHolder.Appearance )
				{
					if ( null == this.checkedAppearanceHolder )
					{
						this.checkedAppearanceHolder = new AppearanceHolder();

						this.checkedAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					// Reassociate the appearance object with the collection in case
					// they are different.
					//
					this.checkedAppearanceHolder.Collection	= this.Appearances;
					this.checkedAppearanceHolder.Appearance	= value;
				}
			}
		}

		/// <summary>
		/// Returns true if the object has an appearance.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool HasCheckedAppearance
		{
			get
			{
				return null != this.checkedAppearanceHolder && this.checkedAppearanceHolder.HasAppearance;
			}
		}

		/// <summary>
		/// Used by the property browser to determine if the property is at its default value 
		/// and therefore does not need to be persisted
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeCheckedAppearance() 
		{ 
			return this.HasCheckedAppearance && this.checkedAppearanceHolder.ShouldSerialize( ); 
		}

		/// <summary>
		/// Used by designers to reset the property to its default value
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetCheckedAppearance( ) 
		{ 
			if ( this.HasCheckedAppearance )
				this.checkedAppearanceHolder.Reset( ); 
		}

		#endregion // CheckedAppearance

		#region Appearances collection
		/// <summary>
		/// Returns the appearances collection on the associated UltraMenuManager.
		/// </summary>
		protected AppearancesCollection Appearances
		{
			get 
			{
				UltraContextMenuManager menuMgr = this.GetUltraContextMenu( );
				return null != menuMgr ? menuMgr.Appearances : null;
			}
		}
		#endregion // Appearances collection

		#region SelectedAppearance
		/// <summary>
		/// Returns or sets the appearance object used to customize the values used for rendering the selected menu item.
		/// </summary>
		[LocalizedDescription("LD_UltraMenuItem_P_SelectedAppearance")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public AppearanceBase SelectedAppearance
		{
			get
			{
				// The appearance holder was being instantiated in the constructor. However
				// this is no longer needed as we instantiate the appearance holder on
				// demand.
				if ( null == this.selectedAppearanceHolder )
				{
					this.selectedAppearanceHolder = new AppearanceHolder();

					this.selectedAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				// Reassociate the appearance holder with the collection in case
				// they are different.
				//
				this.selectedAppearanceHolder.Collection = null != this.Appearances ? this.Appearances : null;

				return this.selectedAppearanceHolder.Appearance;
			}

			set
			{
				if ( null == this.selectedAppearanceHolder ||
					false == this.selectedAppearanceHolder.HasAppearance ||
					value != this.selectedAppearanceHolder.Appearance )
				{
					if ( null == this.selectedAppearanceHolder )
					{
						this.selectedAppearanceHolder = new AppearanceHolder();

						this.selectedAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					// Reassociate the appearance object with the collection in case
					// they are different.
					//
					this.selectedAppearanceHolder.Collection	= this.Appearances;
					this.selectedAppearanceHolder.Appearance	= value;
				}
			}
		}

		/// <summary>
		/// Returns true if the object has an appearance.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool HasSelectedAppearance
		{
			get
			{
				return null != this.selectedAppearanceHolder && this.selectedAppearanceHolder.HasAppearance;
			}
		}

		/// <summary>
		/// Used by the property browser to determine if the property is at its default value and therefore does not need to be persisted
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeSelectedAppearance() 
		{ 
			return this.HasSelectedAppearance && this.selectedAppearanceHolder.ShouldSerialize( ); 
		}

		/// <summary>
		/// Used by designers to reset the property to its default value
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetSelectedAppearance() 
		{ 
			if ( this.HasSelectedAppearance )
				this.selectedAppearanceHolder.Reset( ); 
		}
		#endregion // SelectedAppearance

		#region ResolveAppearance

		/// <summary>
		/// Merges the properties of this menu item's appearance object and its
		/// parent ultra context menu manager's appearance objects into the specified AppearanceData object.
		/// </summary>
		/// <param name="isSelected">Determines if the item is selected.</param>
		/// <param name="appearance">AppearanceData object to merge the properties into</param>
		/// <param name="requestedProps">AppearancePropFlags that specify which properties to &quot;get&quot;</param>
		public void ResolveAppearance(
			bool isSelected,
			ref AppearanceData appearance,
			ref AppearancePropFlags requestedProps
			)
		{
			UltraContextMenuManager menuMgr = this.GetUltraContextMenu();
			
			// First check the Selected appearance.
			//
			if ( isSelected )
			{		
				if ( this.HasSelectedAppearance )
					this.SelectedAppearance.MergeData( ref appearance, ref requestedProps );

				if ( null != menuMgr && menuMgr.HasSelectedAppearance )
					menuMgr.SelectedAppearance.MergeData( ref appearance, ref requestedProps );

				// Use the system highlight colors as defaults for selected items.
				// 
				if ( ! appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) && 0 != ( requestedProps & AppearancePropFlags.BackColor ) )
				{
					appearance.BackColor = SystemColors.Highlight;
					requestedProps &= ~AppearancePropFlags.BackColor;
				}

				if ( ! appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) && 0 != ( requestedProps & AppearancePropFlags.ForeColor ) )
				{
					appearance.ForeColor = SystemColors.HighlightText;
					requestedProps &= ~AppearancePropFlags.ForeColor;
				}
			}

			if ( this.DefaultItem )
			{
				if ( null != menuMgr && menuMgr.HasDefaultItemAppearance )
					menuMgr.DefaultItemAppearance.MergeData( ref appearance, ref requestedProps );

				// A default item without an explicit font gets bold text. Setting this clears the
				// whole FontData flag, so later appearances cannot supply any font properties for
				// a default item.
				if ( false == appearance.HasPropertyBeenSet( AppearancePropFlags.FontData )
					&& 0 != ( requestedProps & AppearancePropFlags.FontData) )
				{
					appearance.FontData.Bold = DefaultableBoolean.True;
					requestedProps &= ~AppearancePropFlags.FontData;
				}
			}

			// Check for the CheckedAppearance after the SelectedAppearance and DefaultItemAppearance are checked
			//
			if ( this.Checked )
			{
				if ( this.HasCheckedAppearance )
					this.CheckedAppearance.MergeData( ref appearance, ref requestedProps );

				if ( null != menuMgr && menuMgr.HasCheckedAppearance )
					menuMgr.CheckedAppearance.MergeData( ref appearance, ref requestedProps );
			}

			if ( this.HasAppearance )
				this.Appearance.MergeData( ref appearance, ref requestedProps );

			if ( null != menuMgr && menuMgr.HasItemAppearance )
				menuMgr.ItemAppearance.MergeData( ref appearance, ref requestedProps );

			if ( null != menuMgr && menuMgr.HasAppearance )
				menuMgr.Appearance.MergeData( ref appearance, ref requestedProps );

			// Only properties still requested and still unset get these defaults. Callers that did
			// not ask for a flag are left untouched.
			if ( false == appearance.HasPropertyBeenSet( AppearancePropFlags.TextHAlign )
				&& 0 != ( requestedProps & AppearancePropFlags.TextHAlign) )
			{
				appearance.TextHAlign = HAlign.Left;
				requestedProps &= ~AppearancePropFlags.TextHAlign;
			}

			if ( false == appearance.HasPropertyBeenSet( AppearancePropFlags.TextVAlign )
				&& 0 != ( requestedProps & AppearancePropFlags.TextVAlign) )
			{
				appearance.TextVAlign = VAlign.Middle;
				requestedProps &= ~AppearancePropFlags.TextVAlign;
			}

			if ( false == appearance.HasPropertyBeenSet( AppearancePropFlags.ImageHAlign )
				&& 0 != ( requestedProps & AppearancePropFlags.ImageHAlign) )
			{
				appearance.ImageHAlign = HAlign.Left;
				requestedProps &= ~AppearancePropFlags.ImageHAlign;
			}

			if ( false == appearance.HasPropertyBeenSet( AppearancePropFlags.ImageVAlign )
				&& 0 != ( requestedProps & AppearancePropFlags.ImageVAlign) )
			{
				appearance.ImageVAlign = VAlign.Middle;
				requestedProps &= ~AppearancePropFlags.ImageVAlign;
			}

			if ( false == appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColor )
				&& 0 != ( requestedProps & AppearancePropFlags.ForeColor) )
			{
				appearance.ForeColor = System.Drawing.SystemColors.MenuText;
				requestedProps &= ~AppearancePropFlags.ForeColor;
			}

			if ( false == appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColorDisabled )
				&& 0 != ( requestedProps & AppearancePropFlags.ForeColorDisabled) )
			{
				appearance.ForeColorDisabled = System.Drawing.SystemColors.GrayText;
				requestedProps &= ~AppearancePropFlags.ForeColorDisabled;
			}

		}

		#endregion // ResolveAppearance

		#region SubObjectPropChangeHandler, NotifyPropChange
		/// <summary>
		/// Used for listening to the events of the sub objects.
		/// </summary>
		/// <seealso cref="OnSubObjectPropChange"/>
		protected SubObjectPropChangeEventHandler SubObjectPropChangeHandler
		{
			// The delegate is created once and cached. Every holder then subscribes with the same
			// instance, which is what removing the subscription later by that delegate requires.
			get 
			{
				if ( null == this.subObjectPropChangeHandler )
					this.subObjectPropChangeHandler = new SubObjectPropChangeEventHandler( this.OnSubObjectPropChange );
						
				return this.subObjectPropChangeHandler;
			}
		}

		#endregion // SubObjectPropChangeHandler, NotifyPropChange

		#region MenuItems
		/// <summary>
		/// Returns a Menu.MenuItemCollection containing all of the submenu items associated with this menu item.
		/// </summary>
		[LocalizedDescription("LD_UltraMenuItem_P_System.Windows.Forms.Menu.MenuItemCollection")]
		[LocalizedCategory("LC_Collections")]
		[Editor( typeof( UltraMenuItemCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
		[Browsable(true)]
		[ListBindable(false)]
		public Menu.MenuItemCollection MenuItems
		{
			get { return base.MenuItems; }
		}
		#endregion // MenuItems

		#region Style Helpers

		/// <summary>
		/// Returns the <seealso cref="MenuStyle"/> with which the Item is drawn
		/// </summary>
		protected MenuStyle Style
		{
			get
			{
				UltraContextMenuManager contextMenu = this.GetUltraContextMenu( );

				if ( null != contextMenu )
					return contextMenu.Style;

				return MenuStyle.OfficeXP;
			}
		}



		/// <summary>
		/// Gets the width and height of the separator. Note that of the style is StandardMenu then the width is 
		/// irrelevant
		/// </summary>
		protected virtual Size SeparatorSize
		{
			get
			{
				switch( this.Style )
				{
					case MenuStyle.OfficeXP:
						return new Size( 2, 3 );
					case MenuStyle.Office2000:
						return new Size( 2, 10 );
					case MenuStyle.StandardMenu:
					default:
						return new Size( 2, 8 );
				}
			}
		}

		/// <summary>
		/// Determines if the menu Item is a separator
		/// </summary>
		protected bool IsSeparator
		{
			get
			{
				return this.Text == "-";
			}
		}

		/// <summary>
		/// Determines whether or not the menu is right-to-left
		/// </summary>
		protected bool IsRightToLeft
		{
			get
			{
				ContextMenu ctxMenu = this.GetContextMenu( );

				if ( null != ctxMenu )
				{
					if ( ctxMenu.RightToLeft == RightToLeft.Yes )
						return true;
					else
						return false;
				}

				MainMenu mainMenu = this.GetMainMenu( );

				if ( null != mainMenu && mainMenu.RightToLeft == RightToLeft.Yes )
					return true;

				return false;
			}
		}

		/// <summary>
		/// Determines if we should draw the menu items in the Visual Studio XP style
		/// </summary>
		protected virtual bool DrawMenuItem
		{
			get
			{
				return true;
			}
		}

		/// <summary>
		/// Determines whether or not we need to leave room for an arrow.
		/// </summary>
		protected bool RequiresArrowArea
		{
			// Any child, visible or not, reserves the 16-pixel arrow area.
			get
			{
				return this.MenuItems.Count > 0;
			}
		}

		/// <summary>
		/// Gets the area where the arrow is drawn
		/// </summary>
		protected int ArrowAreaWidth
		{
			get
			{
				if ( ! this.RequiresArrowArea ) 
					return 0;
				
				return 16;	// Spec indentation
			}
		}

		/// <summary>
		/// Returns the amount of space that we want to inset the text of each menu item from the left.
		/// Image area is not included
		/// </summary>
		protected virtual int PreTextSpace
		{
			get
			{ 
				return 8;
			}
		}

		/// <summary>
		/// Gets the shortcut string. Note that it does not read the ShowShortcut property
		/// </summary>
		protected virtual string ShortcutString
		{
			get
			{ 
				return Utilities.GetLocalizedShortcutString( this.Shortcut );
			}
		}

		/// <summary>
		/// Determines whether or not the shortcut should be displayed
		/// </summary>
		protected virtual bool ShowShortcutResolved
		{
			get
			{
				UltraContextMenuManager menu = this.GetUltraContextMenu( );

				if ( null != menu && ! menu.ShowShortcuts )
					return false;

				return this.ShowShortcut 
					&& this.Shortcut != System.Windows.Forms.Shortcut.None;
			}
		}

		#endregion // Style Helpers

		#region Tag
		/// <summary>
		/// Returns or sets the object that contains data about the control.
		/// </summary>
		public object Tag
		{
			get { return this.tag; }
			set { this.tag = value; }
		}
		#endregion Tag
		#region Drawing Helpers
		
		#region GetUltraContextMenu

		/// <summary>
		/// Returns the UltraContextMenu associated with the item.
		/// </summary>
		/// <returns>Returns the UltraContextMenu associated with the item.</returns>
		protected UltraContextMenuManager GetUltraContextMenu( )
		{
			UltraContextMenuManager.UltraContextMenu menu = this.GetContextMenu( ) as UltraContextMenuManager.UltraContextMenu;
			return null != menu ? menu.Owner : null;
		}

		#endregion // GetUltraContextMenu

		#region IsBottomItem

		/// <summary>
		/// Determines if an item is the last of a column, in which case we need to draw the gutter on the bottom as well as the right
		/// </summary>
		/// <param name="index">The index of the item</param>
		/// <returns>True when the item is the bottom of a menu</returns>
		protected bool IsBottomItem( int index )
		{
			if ( null == this.Parent )
				return false;
			// Writing the comparison as "<=" also treats an index past the end as the last item,
			// so the index + 1 lookup below stays in range for any index that reaches it.
			if ( this.Parent.MenuItems.Count - 1 <= index )
				return true;
			MenuItem nextSibling = this.Parent.MenuItems[ index + 1 ];
			if ( nextSibling.Text == "-" )
				return true;
			return nextSibling.BarBreak || nextSibling.Break;
		}

		#endregion // IsBottomItem

		#region GetStringFormat
		/// <summary>
		/// Returns the formatting for the text drawn in the menu item
		/// </summary>
		/// <param name="selected">True if the item is selected</param>
		/// <returns>Created System.Drawing.StringFormat object</returns>
		protected StringFormat GetStringFormat( bool selected )
		{
			bool rightToLeft = this.IsRightToLeft;
			StringFormat sf = new StringFormat( StringFormatFlags.FitBlackBox | StringFormatFlags.NoWrap );
			if ( rightToLeft )
				sf.FormatFlags |= StringFormatFlags.DirectionRightToLeft;
			sf.HotkeyPrefix			= System.Drawing.Text.HotkeyPrefix.Show;
			AppearanceData appearance = new AppearanceData( );
			AppearancePropFlags resolveFlags = AppearancePropFlags.TextTrimming 
				| AppearancePropFlags.TextHAlign 
				| AppearancePropFlags.TextVAlign;
			this.ResolveAppearance( selected, ref appearance, ref resolveFlags );
			// A trimming value not listed here leaves the StringFormat's default trimming.
			switch ( appearance.TextTrimming )
			{
					case TextTrimming.Character:
						sf.Trimming = StringTrimming.Character;
						break;
					case TextTrimming.EllipsisCharacter:
						sf.Trimming = StringTrimming.EllipsisCharacter;
						break;
					case TextTrimming.EllipsisPath:
						sf.Trimming = StringTrimming.EllipsisPath;
						break;
					case TextTrimming.EllipsisWord:
						sf.Trimming = StringTrimming.EllipsisWord;
						break;
					case TextTrimming.Word:
						sf.Trimming = StringTrimming.Word;
						break;
			}
			switch ( appearance.TextHAlign )
			{
					case HAlign.Left:
						if ( rightToLeft )
							sf.Alignment	= StringAlignment.Far;
						else
							sf.Alignment	= StringAlignment.Near;
						break;
					case HAlign.Center:
						sf.Alignment		= StringAlignment.Center;
						break;
					case HAlign.Right:
						if ( rightToLeft )
							sf.Alignment	= StringAlignment.Near;
						else
							sf.Alignment	= StringAlignment.Far;
						break;
			}
			switch ( appearance.TextVAlign )
			{
					case VAlign.Top:
						sf.LineAlignment	= StringAlignment.Near;
						break;
					case VAlign.Bottom:
						sf.LineAlignment	= StringAlignment.Far;
						break;
					case VAlign.Middle:
					default:
						sf.LineAlignment	= StringAlignment.Center;
						break;
			}
			return sf;
		}
		#endregion // GetStringFormat
		#region GetImageSize
		/// <summary>
		/// Gets the standard item image size.
		/// </summary>
		/// <returns>Sytem.Drawing.Size (WxH)</returns>
		protected Size GetImageSize()
		{
			UltraContextMenuManager manager = this.GetUltraContextMenu();
			if (manager != null)
				return manager.ImageSize;

			return UltraContextMenuManager.ImageSizeDefault;
		}
		#endregion // GetImageSize
		#region OnSubObjectPropChange, NotifyPropChange, DirtyMenuItemSize
		/// <summary>
		/// Called when one of the subordinate objects change. Also calls NotifyPropChange( ).
		/// </summary>
		/// <seealso cref="NotifyPropChange"/>
		protected virtual void OnSubObjectPropChange( PropChangeInfo propChangeInfo )
		{
			// FindTrigger(null) walks the change chain back to the originating property. Only that
			// root property decides whether the layout is dirtied.
			PropChangeInfo trigger = propChangeInfo.FindTrigger( null );

			if ( trigger.PropId is AppearancePropIds )
			{
				AppearancePropIds propId = (AppearancePropIds)trigger.PropId;

				// Among appearance properties, only BackColorDisabled and Image trigger a
				// remeasure here. Other appearance changes return without dirtying the size.
				switch ( propId )
				{
					case AppearancePropIds.BackColorDisabled:
					case AppearancePropIds.Image:
						this.DirtyMenuItemSize( );
						break;
				}

				return;
			}

			// Any font change can alter text extent, so every FontData property dirties the
			// measured size.
			if ( trigger.PropId is FontDataPropIds )
			{
				this.DirtyMenuItemSize( );
			}
		}

		/// <summary>
		/// Notifies the menu item that a property changed on it.
		/// </summary>
		protected virtual void NotifyPropChange( )
		{
			this.DirtyMenuItemSize( );
		}

		/// <summary>
		/// Notifies the context menu manager to dirty its grid layouts.
		/// </summary>
		protected virtual void DirtyMenuItemSize( )
		{
			UltraContextMenuManager menu = this.GetUltraContextMenu( );
			if ( null != menu )
				menu.DirtyMenuItemSize( );
		}

		#endregion // OnSubObjectPropChange

		#region HasVisibleChildren

		private static bool HasVisibleChildren( Menu menu )
		{
			foreach ( MenuItem item in menu.MenuItems )
				if ( item.Visible )
					return true;

			return false;
		}

		#endregion // HasVisibleChildren

		#region CreatePen

		/// <summary>
		/// Reuses an existing pen by recolouring it, so DrawXPItem creates at most one pen and
		/// disposes it once at the end.
		/// </summary>
		private Pen CreatePen( Pen oldPen, Color color, float width )
		{
			if ( null == oldPen )
				return Utilities.CreatePen( color, width );

			oldPen.Color = Utilities.GetNonSystemColor( color );
			oldPen.Width = width;

			return oldPen;
		}

		#endregion // CreatePen

		#region FillRect

		private static void FillRect( Graphics g, Rectangle rect, Color color )
		{
			Brush brush = Utilities.CreateSolidBrush( color );
			g.FillRectangle( brush, rect );
			brush.Dispose( );
		}

		#endregion // FillRect

		#region DrawDisabledImage

		private void DrawDisabledImage( 
			Graphics g, Image img,
			Point destination, Size imgSize )
		{
			if ( null == img || null == g )
				return;

			Image image = img;
			Image resizedImage = null;
			Graphics resizedGraphics = null;
			try
			{
				// Resize the image if necessary
				//
				if ( image.Size != imgSize )
				{
					// Creating the bitmap from g gives it the same resolution as the target
					// surface.
					resizedImage = new Bitmap( imgSize.Width, imgSize.Height, g );
					resizedGraphics = System.Drawing.Graphics.FromImage( resizedImage );

					// Draw the image first into the new image
					resizedGraphics.DrawImage( image, 0, 0,
						imgSize.Width, imgSize.Height );

					image = resizedImage;
				}

				// Draw the new image
				ControlPaint.DrawImageDisabled( g, image, destination.X, destination.Y, Color.Transparent );
			}
			finally
			{
				if ( null != resizedImage )
					resizedImage.Dispose();

				if ( null != resizedGraphics )
					resizedGraphics.Dispose( ); 
			}
		}
		#endregion // DrawDisabledImage

		#region GetImageAreaSize
		/// <summary>
		/// Gets the size of the image area including its border.
		/// </summary>
		/// <returns>Size of the image area</returns>
		protected virtual Size GetImageAreaSize()
		{
			Size imageSize = this.GetImageSize();

			// Add space for the border of the raised group
			switch (this.Style)
			{
				// For a 16x16 image the Office2000 area becomes 19x19. Both styles add a 2-pixel
				// border first.
				case MenuStyle.Office2000:
					imageSize += new Size(2,2);
					imageSize += new Size(1,1);
					break;
				// For a 16x16 image the OfficeXP area becomes 20x20 and then 23x20. The extra 3
				// pixels of width give space between the gutter and the text. StandardMenu and any
				// other style use the bare image size.
				case MenuStyle.OfficeXP:
					imageSize += new Size(2,2);
					imageSize += new Size(2,2);
					imageSize.Width += 3;
					break;
			}

			return imageSize;
		}
		#endregion // GetImageAreaSize
		#region MenuGlyph
		/// <summary>
		/// Draws the specified glyph
		/// </summary>
		/// <param name="g">Graphics object to which to draw</param>
		/// <param name="rect">Drawing rectangle</param>
		/// <param name="glyph">MenuGlyph constant</param>
		/// <param name="foreColor">Color in which to draw the glyph</param>
		protected void DrawMenuGlyph(
			System.Drawing.Graphics g,
			Rectangle rect,
			System.Windows.Forms.MenuGlyph glyph,
			Color foreColor )
		{
			// ControlPaint.DrawMenuGlyph draws only in black on white. The glyph is drawn into a
			// scratch bitmap and then copied with black remapped to the fore colour and white to
			// transparent, so it blends with the highlighted or plain background.
			Bitmap glyphBitmap = null;
			Graphics glyphGraphics = null;
			Graphics g2 = null;
			Bitmap recolouredGlyphImage = null;
			System.Drawing.Imaging.ImageAttributes attrib = null;
			try
			{
				// Create an auxillary image to which to draw the standard glyph
				glyphBitmap = new Bitmap( rect.Width, rect.Height, g );
				glyphGraphics = Graphics.FromImage( glyphBitmap );
				Rectangle rect2 = new Rectangle( 0,0, rect.Width, rect.Height );
				ControlPaint.DrawMenuGlyph( glyphGraphics, rect2, glyph);
		
				recolouredGlyphImage = new Bitmap( rect.Width, rect.Height, g );
				g2 = Graphics.FromImage( recolouredGlyphImage );
				attrib = new System.Drawing.Imaging.ImageAttributes();

				System.Drawing.Imaging.ColorMap blackIn = new System.Drawing.Imaging.ColorMap();
				blackIn.OldColor = Color.Black;
				blackIn.NewColor = foreColor;

				// Redefine white as transparent
				System.Drawing.Imaging.ColorMap whiteOut = new System.Drawing.Imaging.ColorMap();
				whiteOut.OldColor = Color.White;
				whiteOut.NewColor = Color.Transparent;

				attrib.SetRemapTable( new System.Drawing.Imaging.ColorMap[] { blackIn, whiteOut } );
				g2.DrawImage( glyphBitmap, rect2,
					0,0, rect.Width, rect.Height, GraphicsUnit.Pixel, attrib );

				// Draw the new bitmap
				// Increment the X coordinate so that the glyph is drawn to the right of the image 
				// border, not over it.
				rect.X += 1;
				g.DrawImageUnscaled( recolouredGlyphImage, rect );
			}
			finally
			{
				if ( null != recolouredGlyphImage )
					recolouredGlyphImage.Dispose();

				if ( null != g2 )
					g2.Dispose(); 

				if ( null != attrib )
					attrib.Dispose( );

				if ( null != glyphBitmap )
					glyphBitmap.Dispose();

				if ( null != glyphGraphics )
					glyphGraphics.Dispose( ); 
			}
		}
		#endregion // MenuGlyph

		#region DrawXPItem

		/// <summary>
		/// Draws a menu item in the Office XP style
		/// </summary>
		/// <param name="e">Parameters used to draw the menu item</param>
		/// <param name="isBottomItem">True when the item is the bottom of the column</param>
		protected void DrawXPItem( DrawItemEventArgs e, bool isBottomItem )
		{
			// Get the drawing area
			//
			Rectangle rect = e.Bounds;

			// Determine if we draw a non-standard item
			//
			bool IsSeparator = this.IsSeparator;
			bool IsMouseOver = ( e.State & DrawItemState.Selected ) == DrawItemState.Selected;

			if ( ! this.Enabled )
			{
				UltraContextMenuManager menuMgr = this.GetUltraContextMenu( );
				if ( null != menuMgr && menuMgr.HighlightDisableItemsResolved == DefaultableBoolean.False )
					IsMouseOver = false;
			}

			// Draw a white background
			//
			FillRect( e.Graphics, rect, SystemColors.Window );
			// The fill uses the full bounds. Highlight and borders are drawn one pixel smaller
			// because DrawRectangle paints one pixel beyond the width and height it is given.
			rect.Size -= new Size( 1, 1 );
			// Non-bottom items were measured one pixel taller, so that pixel is left unhighlighted
			// as a gap between neighbouring items. The bottom item of a column uses its full
			// height.
			if ( ! isBottomItem )
				rect.Height -= 1;

			// Draw the left gutter
			//
			Size imageSize = this.GetImageSize( );
			Size gutterSize = this.GetImageAreaSize( );
			gutterSize.Height = e.Bounds.Height;
			Pen gutterPen = null;
			// The gutter spans the full bounds height, including the gap pixel, so the gutter is
			// continuous down the column.
			FillRect( e.Graphics, new Rectangle( rect.Location, gutterSize ), XPItemColor.MenuIconArea );
			rect.Width -= 2;
			rect.X += 1;

			// Draw Highlight for regular items
			if ( ! IsSeparator )
			{
				if ( IsMouseOver )
				{
					FillRect( e.Graphics, rect, XPItemColor.HighlightMouseOver );
					gutterPen = this.CreatePen( gutterPen, XPItemColor.HighlightBorder, 1 );
					e.Graphics.DrawRectangle( gutterPen, rect );
				}
			}

			// Draw Text rect 
			if ( IsSeparator )
			{
				// Draw a separator
				int gutterAreaWidth = 8 + gutterSize.Width;
				rect.X += gutterAreaWidth;
				rect.Width -= gutterAreaWidth;
				rect.Y += 1;
				Point start = rect.Location;
				Point end = start;
				end.X += rect.Width;
				gutterPen = this.CreatePen( gutterPen, XPItemColor.ToolSeparator, 1 );
				e.Graphics.DrawLine( gutterPen, start, end );
			}
			else
			{
				// Get the resolved appearance(s) of the item
				AppearanceData appData = new AppearanceData( );
				AppearancePropFlags resolveFlags = AppearancePropFlags.AllRenderingUsingImage;
				this.ResolveAppearance( false, ref appData, ref resolveFlags );

				if ( this.Checked )
				{
					// The check frame is 3 pixels larger than the image in each direction. Its
					// top-left sits one pixel inside the highlight rectangle, so the frame
					// surrounds an image drawn at offset 2 after the later Inflate(-1, -1).
					Rectangle checkRect = new Rectangle( 1 + rect.X, 1 + rect.Y, 3 + imageSize.Width, 3 + imageSize.Height );
					
					// Don't highlight if the item is disabled.
					// 
					if ( IsMouseOver )
						FillRect( e.Graphics, checkRect, XPItemColor.HighlightMouseDown );

					gutterPen = this.CreatePen( gutterPen, XPItemColor.HighlightBorder, 1 );
					e.Graphics.DrawRectangle( gutterPen, checkRect );
				}
	
				// ControlPaint draws its image in a kind of outline, so we must offset the rectangle in both directions by one pixel	
				rect.Inflate(-1, -1);

				Image			productImage	= appData.Image as Image;
				
				if ( null != productImage )
				{
					// If the image being displayed is a bitmap, the transparency color is determined by calling the 
					// GetPixel() method on the upper-left corner pixel of the bitmap. However, the user may be resizing the 
					// image sometimes, in which case we are sharing an image object. In order to overcome this,
					// we create a copy of the image and then do the "make transparent" operation. We draw the 
					// copied image.
					//
					Image tmpImage = productImage;
					Image tmpClonedImage = null;

					try
					{
						// Only bitmaps are cloned and made transparent. The clone keeps the shared
						// source image unchanged and is disposed in the finally block.
						if ( tmpImage is System.Drawing.Bitmap )
						{
							tmpImage = tmpClonedImage = (Image)tmpImage.Clone( );
							( (System.Drawing.Bitmap)tmpClonedImage ).MakeTransparent( );
						}
					
						// A hovered image gets a raised look. The disabled (grey) copy is drawn at
						// offset 3 as a shadow, then the real image at offset 1 on top of it, 2
						// pixels up and left of the shadow. Non-hovered images sit at offset 2,
						// between the two.
						if ( IsMouseOver )
						{
							DrawDisabledImage( e.Graphics, tmpImage, new Point( rect.X + 3, rect.Y + 3 ), imageSize );
							e.Graphics.DrawImage( tmpImage, rect.X + 1, rect.Y + 1, imageSize.Width, imageSize.Height );
						}
						else if ( this.Enabled )
						{
							e.Graphics.DrawImage( tmpImage, rect.X + 2, rect.Y + 2, imageSize.Width, imageSize.Height );
						}
						else
						{
							DrawDisabledImage( e.Graphics, tmpImage, new Point( rect.X + 2, rect.Y + 2 ), imageSize );
						}
					}
					finally
					{
						if ( null != tmpClonedImage )
						{
							tmpClonedImage.Dispose();
						}
					}
				}
				else
				{
					if ( this.Checked )
					{
						// Creating rect for the Glyph as it does not resize in this version.
						MenuGlyph glyph = this.RadioCheck ? MenuGlyph.Bullet : MenuGlyph.Checkmark;
						// The glyph is drawn at the same offset 2 as an image, inside the check
						// frame. RadioCheck selects a bullet in place of a check mark.
						this.DrawMenuGlyph( e.Graphics, new Rectangle( rect.X + 2, rect.Y+2, imageSize.Width, imageSize.Height ), 
							glyph, appData.GetForeColor( this.Enabled ) );
					}
				}
		
				StringFormat sf = this.GetStringFormat( IsMouseOver );

				// If Windows has told this window to use a different font, make a note of it
				Font menuFont = System.Windows.Forms.SystemInformation.MenuFont;
				// CreateFont returns null when the appearance sets no font properties. Only a font
				// created here is disposed; the system menu font is not.
				Font appFont = appData.CreateFont( menuFont );
				if ( null != appFont )
					menuFont = appFont;


				// The text area starts after the gutter and excludes the arrow area, so text and
				// shortcut never overlap the submenu arrow.
				rect.Width -= gutterSize.Width;
				rect.X += gutterSize.Width;
				rect.Width -= this.ArrowAreaWidth;

				Color brushColor = this.Enabled ? SystemColors.WindowText : SystemColors.GrayText;
				Brush textBrush = Utilities.CreateSolidBrush( brushColor );

				// Draw the main text
				//
				bool showShortcut = this.ShowShortcutResolved;
				
				// Draw the shortcut string on the opposite side in case of a right to left layout.
				// Also when doing that we need to make sure that we right align the text so it doesn't
				// overlap the shortcut string.
				// 
				if ( showShortcut && this.IsRightToLeft )
					sf.Alignment = StringAlignment.Far;
				else
					sf.Alignment = StringAlignment.Near;

				e.Graphics.DrawString( this.Text, menuFont, textBrush, rect, sf );

				// Then the shortcut key string
				//
				if ( showShortcut )
				{
					// Draw the shortcut string on the opposite side in case of a right to left layout.
					// 
					string shortcut = this.ShortcutString;

					if ( this.IsRightToLeft )
						sf.Alignment = StringAlignment.Near;
					else
						sf.Alignment = StringAlignment.Far;

					e.Graphics.DrawString( shortcut, menuFont, textBrush, rect, sf );
				}

				// Dispose of allocated objects
				//
				if ( null != appFont )
					appFont.Dispose();

				textBrush.Dispose( );
				sf.Dispose( );
			}
			if ( null != gutterPen )
				gutterPen.Dispose( );
		}
		#endregion // DrawXPItem

		#region GetXPItemSize

		/// <summary>
		/// Gets the size of a menu item in the Office XP style or the entire separator if the item is a separator
		/// </summary>
		/// <param name="e">Parameters to use for drawing the size</param>
		/// <param name="isBottomItem">True when the item is the bottom of the column</param>
		/// <returns>Size of the item in the column</returns>
		protected Size GetXPItemSize( System.Windows.Forms.MeasureItemEventArgs e, bool isBottomItem )
		{
			// Separators skip text measurement entirely and return the fixed style size.
			if ( this.IsSeparator )
				return this.SeparatorSize;
			Size imageSize = this.GetImageAreaSize( );

			// Get the system font and modify it by the AmbientFonts
			Font			menuFont		= System.Windows.Forms.SystemInformation.MenuFont;

			// Get resolved appearance
			//
			AppearanceData appearanceData = new AppearanceData( );
			AppearancePropFlags resolveFlags = AppearancePropFlags.FontData | AppearancePropFlags.TextHAlign 
				| AppearancePropFlags.TextVAlign | AppearancePropFlags.TextTrimming;
			this.ResolveAppearance( false, ref appearanceData, ref resolveFlags );

			Font appFont = appearanceData.CreateFont( menuFont );
			if (null != appFont)
				menuFont = appFont;

			// Obtain the string formatting for the menu item string		
			StringFormat sf = this.GetStringFormat( false );

			// Determine the size of the text
			//
			Size textSize = Size.Ceiling( e.Graphics.MeasureString( this.Text, menuFont, new PointF( 0, 0 ), sf ) );
			if ( this.ShowShortcutResolved )
			{
				string shortcut = this.ShortcutString;
				Size shortcutSize = Size.Ceiling( e.Graphics.MeasureString( shortcut, menuFont, new PointF( 0, 0 ), sf ) );
				// A 3-pixel gap separates the caption from the shortcut text.
				textSize.Width += shortcutSize.Width + 3;
				textSize.Height = System.Math.Max( textSize.Height, shortcutSize.Height );
			}
			
			// Add the size of all the areas
			//
			int width = imageSize.Width + this.PreTextSpace + textSize.Width + this.ArrowAreaWidth;
			// The taller of the image area and the text decides the height. For example, max(20,
			// 15) = 20, plus 2 padding = 22, plus 1 when not the bottom item = 23.
			int height = System.Math.Max( imageSize.Height, textSize.Height);

			Size size = new Size( width, height );
			// We should pad the size so the item height is greater and matches
			// the height off the menu font.
			//
			size += new Size( 2, 2 );
			size.Width += 2;

			// This extra pixel matches DrawXPItem, which shrinks the drawn rectangle by one more
			// pixel for non-bottom items. Change both places together.
			if ( ! isBottomItem )
				size.Height += 1;

			if ( null != sf )
				sf.Dispose( );

			if ( null != appFont )
				appFont.Dispose( );

			return size;
		}

		#endregion // GetXPItemSize

		#endregion // Drawing Helpers
	}

	#endregion
}
