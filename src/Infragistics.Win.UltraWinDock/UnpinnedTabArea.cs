#region Using directives

using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Windows.Forms;

using Infragistics.Shared;
using Infragistics.Shared.Serialization;
using Infragistics.Win;
using Infragistics.Win.UltraWinDock.Design;

#endregion Using directives

namespace Infragistics.Win.UltraWinDock
{
	#region UnpinnedTabArea Class

	/// <summary>
	/// Unpinned tab area control object.
	/// </summary>
	[ToolboxItem(false)]
	[Designer(typeof(UnpinnedTabAreaControlDesigner), typeof(IDesigner))]
	public class UnpinnedTabArea : DockControlBase, IDockingArea, IUltraControlElement
	{
		#region Constructor

		/// <summary>
		/// Initializes a new instance of the UnpinnedTabArea control.
		/// </summary>
		public UnpinnedTabArea() : base()
		{
			// The fixed width and height styles stop users resizing the strip; its size is set
			// only by UpdateSize.
			this.SetStyle(ControlStyles.FixedHeight, true);
			this.SetStyle(ControlStyles.FixedWidth, true);
			// The strip cannot take focus, but single clicks still reach it.
			this.SetStyle(ControlStyles.Selectable, false);
			this.SetStyle(ControlStyles.StandardClick, true);
			this.SetStyle(ControlStyles.StandardDoubleClick, false);

			// Call UpdateStyles so that re-styling takes effect
			//
			this.UpdateStyles();
		}

		#endregion Constructor

		#region Overridden Properties

		/// <summary>
		/// Gets the control element that represents the grid on the screen.
		/// </summary>
		protected override ControlUIElementBase ControlUIElement
		{
			get
			{
				// The element is created lazily and needs an owner; before one is assigned this
				// returns null.
				if (controlElement == null && Owner != null)
					controlElement = new UnpinnedTabAreaUIElement(this, Owner as UltraDockManager);

				return controlElement;
			}
		}
		#endregion Overridden Properties

		#region Properties
		
		#region Internal

		/// <summary>
		/// Returns a <see cref="TabGroupsCollection"/> of the tab arrays for the control.
		/// </summary>
		internal TabGroupsCollection TabGroups
		{
			// Created on first access, so this never returns null.
			get
			{
				if (tabGroups == null)
					tabGroups = new TabGroupsCollection();

				return tabGroups;
			}
		}

		/// <summary>
		/// Left and right docked strips stack their groups vertically and size their width.
		/// </summary>
		internal bool IsVertical
		{
			get { return Dock == DockStyle.Left || Dock == DockStyle.Right;  }
		}

		#endregion Internal

		#region Public
		
		/// <summary>
		/// Returns the owner <see cref="UltraDockManager"/>.
		/// </summary>
		[Browsable(false)]
		public UltraDockManager Manager
		{
			get { return Owner as UltraDockManager; }
		}
		#endregion Public

		#endregion Properties

		#region Methods
		
		#region Internal

		/// <summary>
		/// Called when the status of a sub object has changed.
		/// </summary>
		/// <param name="propChange"><see cref="PropChangeInfo"/> object describing the change.</param>
		protected override void OnSubObjectPropChanged(PropChangeInfo propChange) 
		{
			// cause a redraw
			//
			this.ControlUIElement.DirtyChildElements(true);
		}

		/// <summary>
		/// Adds an unpinned <see cref="DockableControlPane"/> to the control.
		/// </summary>
		/// <param name="pane"><see cref="DockableControlPane"/> to add to the control.</param>
		internal void AddUnpinnedPane(DockableControlPane pane)
		{
			// extract the group and place it into the correct group
			//
			DockableGroupPane group = pane.Parent;
			// Tabs are grouped by the pane's parent group, with one UnpinnedTabManager per group.
			UnpinnedTabManager info = TabGroups.TabInfoFromPane(group);
			
			// if the group was not found, then create a new group collection
			//
			if (info == null)
			{
				info = new UnpinnedTabManager(group);
				// A new group is hooked to the change handler so its changes redraw the strip.
				info.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				TabGroups.Add( info);
			}

			// remove the pane from the original group
			//
			group.TabInfo.Tabs.Remove( pane.Tab);
			pane.ResetTabItemTag();

			// add the pane into the correct tab group
			//
			if (!info.Tabs.Contains(pane.Tab))
			{
				info.Tabs.Add(pane.Tab);
				pane.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			}

			// update the selected item
			//
			info.SelectedTabItem = pane;

			// now update display
			//
			if (info.FirstVisibleTabItem != null)
				info.FirstDisplayedTabItem = info.FirstVisibleTabItem;

			// display the unpinned tab controls, and update UI
			//
			info.Dirty( true, false, true);

			// recalculate the size of the unpinned tab area
			//
			this.UpdateSize();
		}

		/// <summary>
		/// Removes an unpinned <see cref="DockableControlPane"/> from the control.
		/// </summary>
		/// <param name="pane"><see cref="DockableControlPane"/> to remove from the control.</param>
		internal void RemoveUnpinnedPane(DockableControlPane pane)
		{
			// remove the pane from the correct tab collection
			//
			DockableGroupPane group = pane.Parent;
			// TabInfoFromPane returns null for an unknown group, and the next line assumes a
			// match.
			UnpinnedTabManager info = TabGroups.TabInfoFromPane(group);
			info.Tabs.Remove( pane.Tab);
			pane.ResetTabItemTag();

			// if there are no more tabs, then remove the arrays off tab groups collection
			//
			if (info.Tabs.Count == 0)
			{
				TabGroups.Remove(info);
				info.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				info.Dispose();
			}
			else
				info.Dirty( true, true, false);

			// remove from the local group
			//
			pane.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

			// The index is taken from the group's visible order so the tab goes back to where it
			// was.
			int index = group.GetVisibleIndexOf(pane);

			// if the tab was originally on the local group, then put it back there
			//
			if (!group.TabInfo.Tabs.Contains(pane.Tab))
				group.TabInfo.Tabs.Insert(index, pane.Tab);

			// recalculate the size of the unpinned tab area
			//
			this.UpdateSize();
		}

		/// <summary>
		/// Recalculates and updates the size of the control.
		/// </summary>
		internal void UpdateSize()
		{
			// if there is no content, then hide the control and exit
			//
			if (this.TabGroups.Count == 0)
			{
				// An empty strip collapses to zero along its docked axis and is hidden.
				if (this.IsVertical)
					this.Width = 0;
				else
					this.Height = 0;

				this.Visible = false;

				return;
			}

			// iterate over the collection to let each tab group calculate 
			// it's required extent (width for a horizontal area)
			//
			int requiredSize = 0;

			foreach (UnpinnedTabManager info in TabGroups)
			{
				// First pass: each group is measured against the whole virtual screen so nothing
				// limits its extent.
				info.AvailableSize = SystemInformation.VirtualScreen.Size;
				info.TabHeight = -1;
				// The thickness is the largest extent of any group, so every group shares one tab
				// height.
				requiredSize = System.Math.Max(info.GetRequiredExtent(), requiredSize);
			}

			// now re-iterate over the collection to have each tab group calculate
			// it's required size
			//
			foreach (UnpinnedTabManager info in TabGroups)
			{
				// Second pass: each group's size is fixed to its required size and the shared
				// height is applied.
				info.AvailableSize = info.GetRequiredSize();

				// the tab group's height (width for a horizontal area) will be the
				// same size for all groups
				//
				info.TabHeight = requiredSize;
			}

			// now re-apply our extra space
			//
			requiredSize += ExtraSpace;

			// get border widths
			//
			UIElementBorderWidths borderWidths = DrawUtility.CalculateBorderWidths(this.Manager.BorderStyleUnpinnedTabAreaResolved, Border3DSide.Left | Border3DSide.Right | Border3DSide.Top | Border3DSide.Bottom | Border3DSide.Middle, this.ControlUIElement);

			if (this.IsVertical)
			{
				requiredSize += borderWidths.Left + borderWidths.Right;
				this.Width = requiredSize;
			}
			else
			{
				requiredSize += borderWidths.Top + borderWidths.Bottom;
				this.Height = requiredSize;
			}

			// show the control, and redraw the child elements
			//
			this.Visible = this.Manager.IsUnpinnedTabAreaVisible(this);
			this.ControlUIElement.DirtyChildElements();
		}

		/// <summary>
		/// Returns true if the <see cref="DockableControlPane"/> is in the unpinned tab area.
		/// </summary>
		/// <param name="pane"><see cref="DockableControlPane"/> to check.</param>
		/// <returns>True, if the pane is in the unpinned tab area.</returns>
		internal bool ContainsPane(DockableControlPane pane)
		{
			DockableGroupPane group = pane.Parent;

			return null != TabGroups.TabInfoFromPane(group);
		}
		#endregion Internal

		#endregion Methods
		
		#region Constants

		#region Internal

		/// <summary>
		/// ExtraSpace adds thickness and offsets the content for right and bottom docking;
		/// InterGroupSpace is the gap between groups.
		/// </summary>
		internal const int ExtraSpace = 2;
		internal const int InterGroupSpace = 11;

		#endregion Internal
		
		#endregion Constants

		#region Member

		#region Internal

		#endregion Internal

		#region Private

		private UnpinnedTabAreaUIElement	controlElement = null;
		private TabGroupsCollection			tabGroups = null;

		#endregion Private

		#endregion Memeber
		
		#region IDockingArea

		/// <summary>
		/// Vertical and horizontal strips get separate priorities in DockingAreaManager; any other
		/// Dock value gives 0.
		/// </summary>
		int IDockingArea.PriorityLevel
		{
			get
			{
				switch (this.Dock)
				{
					case DockStyle.Left:
					case DockStyle.Right:
						return DockingAreaManager.PRIORITY_LEVEL_UNPINNED_TAB_AREA_VERTICAL;

					case DockStyle.Top:
					case DockStyle.Bottom:
						return DockingAreaManager.PRIORITY_LEVEL_UNPINNED_TAB_AREA_HORIZONTAL;
				}

				return 0;
			}
		}

		#endregion IDockingArea
		
		#region IUltraControlElement Members

		Infragistics.Win.ControlUIElementBase IUltraControlElement.MainUIElement
		{
			get { return this.ControlUIElement; }
		}

		#endregion
	}

	#endregion UnpinnedTabArea Class
	
	#region TabGroupsCollection
	/// <summary>
	/// A collection class used to store <see cref="TabGroup"/> arrays.
	/// </summary>
	/// <seealso cref="TabGroup"/>
	/// <seealso cref="UnpinnedTabArea"/>
	internal class TabGroupsCollection : SubObjectsCollectionBase
	{
		#region Private Members
		private int initialCapacity = 3;
		#endregion
		#region Constructor
		/// <summary>
		/// Initializes a new <see cref="TabGroupsCollection"/>.
		/// </summary>
		internal TabGroupsCollection() : base()
		{
		}

		internal TabGroupsCollection( int initialCapacity ) : this()
		{
			this.initialCapacity = initialCapacity;
		}

		#endregion

		#region Base Class Overrides

		#region IsReadOnly

		/// <summary>
		/// Returns false for the read-only condition (overridden)
		/// </summary>
		public override bool IsReadOnly
		{
			get { return false; }
		}
		#endregion IsReadOnly


		#region  InitialCapacity

		/// <summary>
		/// Returns the initial capacity of the collection when allocating the internal array
		/// </summary>
		protected override int InitialCapacity
		{
			get { return initialCapacity;}
		}
		#endregion //InitialCapacity

		#endregion //Base Class Overrides

		#region Indexer (Strongly Typed)

		/// <summary>
		/// Strongly-typed indexer to set and retrieve the items in the collection. (Overloaded)
		/// </summary>
		/// <param name="index">The index of the item to retrieve.</param>
		/// <returns>A <see cref="TabGroup"/> object.</returns>
		internal UnpinnedTabManager this[ int index ]
		{
			get
			{
				return this.GetItem( index ) as UnpinnedTabManager;
			}
		}
		#endregion Indexer (Strongly Typed)

	
		#region Methods
	
		#region Add
		/// <summary>
		/// Adds a new <see cref="TabGroup"/> to the collection.
		/// </summary>
		/// <param name="info">The new <see cref="TabGroup"/> to add to the collection.</param>
		/// <remarks>
		/// <para class="body">
		/// If the <see cref="TabGroup"/> provided is already in the collection, then it is moved to the supplied position.
		/// </para>
		/// </remarks>
		internal void Add(UnpinnedTabManager info    )
		{
			// Adding always appends to the end; an item already in the list is ignored by Insert.
			this.Insert(this.Count, info);
		}
		#endregion Add
		
		#region Remove
		/// <summary>
		/// Removes the given <see cref="TabGroup"/> from the collection. (Overloaded)
		/// </summary>
		/// <param name="info">The <see cref="TabGroup"/> to remove from the collection.</param>
		internal void Remove(UnpinnedTabManager info    )
		{
			// If its not in the list, then we can just ignore the 
			// call since there is nothing to remove.
			//
			if ( !this.Contains(info) )
				return;

			this.InternalRemove(info);
		}

		/// <summary>
		/// Removes the <see cref="TabGroup"/> at the specified positon from the collection.
		/// </summary>
		/// <param name="index">The zero-based position of the <see cref="TabGroup"/> to remove from the collection.</param>
		internal void RemoveAt(int index  )
		{
			this.Remove(this[index]);
		}
		#endregion Remove
		
		#region Clear

		/// <summary>
		/// Removes all items from the collection.
		/// </summary>
		internal void Clear()
		{
			this.InternalClear();
		}

		#endregion Clear
	
		#region Insert

		/// <summary>
		/// Inserts a <see cref="TabGroup"/> to the collection at the specified positon.
		/// </summary>
		/// <param name="index">The zero-based position where the <see cref="TabGroup"/> should be inserted into the collection.</param>
		/// <param name="info">The new <see cref="TabGroup"/> to add to the collection.</param>
		/// <remarks>
		/// <para class="body">
		/// If the <see cref="TabGroup"/> provided is already in the collection, then it is moved to the supplied position.</para>
		/// </remarks>
		internal void Insert( int index, UnpinnedTabManager info )
		{
			// An item already present is ignored, not moved as the summary says.
			if ( this.Contains( info ) )
				return;


			this.InternalInsert( index, info );
		}
	
		#endregion Insert
	
		#region TabInfoFromPane

		/// <summary>
		/// Finds a <see cref="TabGroup"/> in the collection containing the provided <see cref="DockableGroupPane"/>.
		/// </summary>
		/// <param name="group">Pane to search collection for.</param>
		internal UnpinnedTabManager TabInfoFromPane(DockableGroupPane group)
		{
			// Null is rejected; when no group matches, null is returned.
			if (group == null)
				throw new System.ArgumentNullException(Shared.SR.GetString("LE_V2_Exception_55"));
		
			foreach (UnpinnedTabManager info in this)
			{
				if (info.Group == group)
					return info;
			}

			return null;
		}

		#endregion TabInfoFromPane

		#endregion Methods
	}
	#endregion TabGroupsCollection
}
