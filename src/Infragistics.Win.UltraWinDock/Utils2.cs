using System;
using System.ComponentModel;
using System.Reflection;
using System.Drawing;
using System.Runtime.Serialization;
using System.Text;
using System.Text.RegularExpressions;
using System.Security.Permissions;
using System.Collections;
using System.Globalization;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinDock
{
	/// <summary>
	/// A sorting class for TabItems and DockablePanes
	/// </summary>
	internal class TabPaneComparer:System.Collections.IComparer
	{
		internal TabPaneComparer()
		{
		}

		#region IComparer Members

		int System.Collections.IComparer.Compare(object x, object y)
		{
			Infragistics.Win.UltraWinTabs.ITabItem tab1 = x as Infragistics.Win.UltraWinTabs.ITabItem;
			Infragistics.Win.UltraWinTabs.ITabItem tab2 = y as Infragistics.Win.UltraWinTabs.ITabItem;

			// Non-tab objects sort before tabs, and two non-tab objects compare equal, so mixed
			// lists still sort without throwing.
			if (tab1 == null && tab1 == tab2)
				return 0;

			if (tab1 == null)
				return -1;

			if (tab2 == null)
				return 1;

			// A tab that is not a pane, or a pane with no manager, sorts ahead of managed panes;
			// only two managed panes are ordered by Index.
			DockablePaneBase pane1 = tab1 as DockablePaneBase;
			DockablePaneBase pane2 = tab2 as DockablePaneBase;

			if (pane1 == null && pane1 == pane2)
				return 0;

			// Two panes that both lack a manager compare equal, because their Index is not
			// compared.
			if (pane1 != null && pane2 != null && pane1.Manager == null && pane1.Manager == pane2.Manager)
				return 0;

			if (pane1 == null || pane1.Manager == null)
				return -1;

			if (pane2 == null || pane2.Manager == null)
				return 1;

			// Managed panes keep their collection order, for example Index 2 sorts before Index 5.
			return pane1.Index.CompareTo(pane2.Index);
			
		}

		#endregion
	}

	/// <summary>
	/// Used to specify the margins of an area that is not to be used for layout purposes
	/// </summary>
	/// <remarks>
	/// 	<para class="body">
	/// <see cref="Infragistics.Win.UltraWinDock.Margins"/> is similar to <see cref="System.Drawing.Rectangle"/> (or <see cref="System.Drawing.RectangleF"/>), except
	///	 that that using <see cref="Infragistics.Win.UltraWinDock.Margins"/> is simpler when all that is being specified are margins, since you don't need to 
	/// calculated the rect coordinates of the margin so that the area that the margins apply to is calculated based on what's available to layout in. For example:
	/// <p class="code">If you specify <b>Top=10</b> and <b>Bottom=10</b>, then only the top 10 pixels and the bottom 10 pixels of space won't be 
	/// available for layout. The rest of the space will be available.</p>
	/// </para>
	/// </remarks>
	/// 
	public struct Margins
	{
		#region Members

		private int left;
		private int top;
		private int right;
		private int bottom;

		#endregion

		#region Constructor

		/// <summary>
		/// Constructor for Margins
		/// </summary>
		/// <param name="left">The left margin</param>
		/// <param name="top">The top margin</param>
		/// <param name="right">The right margin</param>
		/// <param name="bottom">The bottom margin</param>
		public Margins(int left, int top, int right, int bottom)
		{
			// A struct constructor must assign every field before it can call the property
			// setters, so the fields are zeroed first and the setters then check for negatives.
			this.left = this.top = this.right = this.bottom = 0;

			this.Left = left;
			this.Top = top;
			this.Right = right;
			this.Bottom = bottom;
		}

		#endregion

		#region Properties

		/// <summary>
		/// Left width of the non-layout margin, in pixels
		/// </summary>
		public int Left
		{
			get 
			{
				return left;
			}
			set 
			{
				// Margins are never negative; the setters throw, while Inflate and Deflate clamp
				// to zero instead.
				if ( value < 0 )
					throw new System.ArgumentException( SR.GetString("LE_V2_Exception_19"));

				this.left = value; 
			}
		}

		/// <summary>
		/// Right width of the non-layout margin, in pixels
		/// </summary>
		public int Right
		{
			get 
			{
				return right;
			}
			set 
			{
				if ( value < 0 )
					throw new System.ArgumentException( SR.GetString("LE_V2_Exception_19"));

				this.right = value; 
			}
		}

		/// <summary>
		/// Top width of the non-layout margin, in pixels
		/// </summary>
		public int Top
		{
			get 
			{
				return top;
			}
			set 
			{
				if ( value < 0 )
					throw new System.ArgumentException( SR.GetString("LE_V2_Exception_19"));

				this.top = value; 
			}
		}

		/// <summary>
		/// Bottom width of the non-layout margin, in pixels
		/// </summary>
		public int Bottom
		{
			get 
			{
				return bottom;
			}
			set 
			{
				if ( value < 0 )
					throw new System.ArgumentException( SR.GetString("LE_V2_Exception_19"));

				this.bottom = value; 
			}
		}

		#endregion // Internal Properties

		#region Methods

		/// <summary>
		/// Increases the Margins values by the specified border widths on the corresponding sides.
		/// </summary>
		/// <param name="borders">The set of border widths to add</param>
		/// <param name="sides">The sides to which to apply the border</param>
		public void Inflate( UIElementBorderWidths borders, System.Windows.Forms.Border3DSide sides )
		{
			// Sides is a flag set, so each side is tested on its own; a sides value with no flags
			// set leaves every margin unchanged.
			if ( ( sides & System.Windows.Forms.Border3DSide.Left ) == System.Windows.Forms.Border3DSide.Left )
				this.left += borders.Left;

			if ( ( sides & System.Windows.Forms.Border3DSide.Top ) == System.Windows.Forms.Border3DSide.Top )
				this.top += borders.Top;

			if ( ( sides & System.Windows.Forms.Border3DSide.Right ) == System.Windows.Forms.Border3DSide.Right )
				this.right += borders.Right;

			if ( ( sides & System.Windows.Forms.Border3DSide.Bottom ) == System.Windows.Forms.Border3DSide.Bottom )
				this.bottom += borders.Bottom;

			// Negative border widths could push a margin below zero, so the result is clamped like
			// the Deflate result.
			EnforceMinimumValues();
		}

		/// <summary>
		/// Decreases the Margins values by the specified border widths on the corresponding sides.
		/// </summary>
		/// <param name="borders">The set of border widths to subtract</param>
		/// <param name="sides">The sides from which to substract the border</param>
		public void Deflate( UIElementBorderWidths borders, System.Windows.Forms.Border3DSide sides )
		{
			// Subtracting more than a margin holds would give a negative value; for example a left
			// of 3 deflated by 5 becomes -2 and is then clamped to 0.
			if ( ( sides & System.Windows.Forms.Border3DSide.Left ) == System.Windows.Forms.Border3DSide.Left )
				this.left -= borders.Left;

			if ( ( sides & System.Windows.Forms.Border3DSide.Top ) == System.Windows.Forms.Border3DSide.Top )
				this.top -= borders.Top;

			if ( ( sides & System.Windows.Forms.Border3DSide.Right ) == System.Windows.Forms.Border3DSide.Right )
				this.right -= borders.Right;

			if ( ( sides & System.Windows.Forms.Border3DSide.Bottom ) == System.Windows.Forms.Border3DSide.Bottom )
				this.bottom -= borders.Bottom;

			EnforceMinimumValues();
		}

		/// <summary>
		/// Used to ensure that all values are at miniumum zero
		/// </summary>
		private void EnforceMinimumValues()
		{
			if ( this.left < 0 )
				this.left = 0;
						
			if ( this.top < 0 )
				this.top = 0;
						
			if ( this.right < 0 )
				this.right = 0;

			if ( this.bottom < 0 )
				this.bottom = 0;
		}

		#endregion // Methods
	}
	#region PaneBaseConverter class

	/// <summary>
	/// Type converter for the DockablePaneBase class
	/// </summary>
	public class PaneBaseConverter : ExpandableObjectConverter 
	{
		/// <summary>
		/// Constructor
		/// </summary>
		public PaneBaseConverter() 
		{
		}
		/// <summary>
		/// Returns whether this converter can convert an object of the given type to the type of this converter.
		/// </summary>
		/// <param name="context">An ITypeDescriptorContext that provides a format context.</param>
		/// <param name="destinationType">A Type that represents the type you want to convert to</param>
		/// <returns>True if this converter can perform the conversion</returns>
		public override bool CanConvertTo(ITypeDescriptorContext context, System.Type destinationType) 
		{
			// InstanceDescriptor support lets the form designer emit constructor calls that
			// rebuild each pane in generated code.
			if (destinationType == typeof(InstanceDescriptor)) 
				return true;

			return base.CanConvertTo(context, destinationType);
		}

		/// <summary>
		/// Converts the given value to the given type.
		/// </summary>
		/// <param name="context">An ITypeDescriptorContext that provides a format context</param>
		/// <param name="culture">A CultureInfo</param>
		/// <param name="value">The value to convert</param>
		/// <param name="destinationType">The Type to convert the value parameter to </param>
		/// <returns>An Object that represents the converted value</returns>
		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, System.Type destinationType) 
		{
			if (destinationType == null) 
				throw new ArgumentNullException( SR.GetString("LE_V2_Exception_20"));

			if (destinationType == typeof(InstanceDescriptor) && value is DockablePaneBase) 
			{
				DockablePaneBase item = (DockablePaneBase)value;
				Type type = value.GetType();
				ConstructorInfo ctor = null;

				
				// Only pane types that declare this exact five-argument constructor get an
				// InstanceDescriptor; any other type falls through to the base conversion.
				if ( null != ( ctor = type.GetConstructor( new Type[] { typeof( System.Guid ), typeof( System.Guid ), typeof( int ), typeof( System.Guid ), typeof( int ) } ) ) )
					return new InstanceDescriptor(ctor, new object[] { item.InternalId, item.ParentFloatingId, item.ParentFloatingIndex, item.ParentDockedId, item.ParentDockedIndex }, false);
			}

			return base.ConvertTo(context, culture, value, destinationType);
		}
	}

	#endregion	
	#region PanesCollectionConverter class

	/// <summary>
	/// Type converter for DockablePanesCollection class
	/// </summary>
    public class PanesCollectionConverter : System.ComponentModel.TypeConverter
	{
		/// <summary>
		/// Constructor
		/// </summary>
		public PanesCollectionConverter()
		{
		}

		/// <summary>
		/// Overridden. Returns whether the given value object is valid for this type and for the specified context.
		/// </summary>
		/// <param name="context">An ITypeDescriptorContext that provides a format context.</param>
		/// <returns>True if the Get GetProperties method should be called to find the properties of this object.</returns>
        public override bool GetPropertiesSupported( ITypeDescriptorContext context )
		{
			return true;
		}


		/// <summary>
		/// Overridden. Returns a collection of PropertyDescriptors.
		/// </summary>
		/// <param name="context">An ITypeDescriptorContext that provides a format context.</param>
		/// <param name="value">An Object that specifies the type of array for which to get properties.</param>
		/// <param name="attributes">An array of type Attribute that is used as a filter.</param>
		/// <returns> A PropertyDescriptorCollection with the properties that are exposed
		///	 for this data type, or a null reference (Nothing in Visual Basic) if there
		///	 are no properties.
		/// </returns>
		public override System.ComponentModel.PropertyDescriptorCollection GetProperties(ITypeDescriptorContext context, object value, System.Attribute[] attributes)
		{
			// An empty or non-collection value gives null, which means no properties are shown.
			PropertyDescriptorCollection pdc = null;

			SubObjectsCollectionBase collection = value as SubObjectsCollectionBase;

			if( collection != null && collection.Count > 0 )
			{
				PropertyDescriptor[] ordered = new PropertyDescriptor[collection.Count];

				for( int i = 0; i < collection.Count; i++ )
				{
					// Items that are not panes leave a null slot in the array at their index, so
					// positions stay aligned with the collection.
					DockablePaneBase pane = ((DisposableObjectCollectionBase)collection).GetItem( i ) as DockablePaneBase;

					if( pane != null )
					{
						// Names include the index, for example "DockableControlPane[2]", so that
						// panes of the same type stay distinct in the property grid.
						string name = pane.GetType().Name + string.Format( "[{0}]", i );

						ordered[i] = new DockablePanePropertyDescriptor( pane, name );
					}
				}

				pdc = new PropertyDescriptorCollection( ordered );
			}

			return pdc;
		}
	}


	/// <summary>
	///		Property descriptor that exposes a single DockablePane object.
	/// </summary>
    public class DockablePanePropertyDescriptor : System.ComponentModel.PropertyDescriptor
    {
		private DockablePaneBase pane;
		private string name;
		private System.Type objType;

		/// <summary>
		/// Constructor for DockablePanePropertyDescriptor
		/// </summary>
		/// <param name="pane">The DockablePane object</param>
		/// <param name="name">The name of the DockablePane object</param>
		public DockablePanePropertyDescriptor( DockablePaneBase pane, string name )
			: base(name, null )
		{
			this.pane = pane;
			this.name = name;
			this.objType = pane.GetType();
		}

		#region PropertyDescriptor overrides

		/// <summary>
		/// A string of the name of the category to which the member belongs, as specified in the CategoryAttribute.
		/// </summary>
		public override string Category 
		{
			get { return objType.Name; }
		}

		/// <summary>
		/// The type of the component this property is bound to
		/// </summary>
		public override Type ComponentType 
		{
			get { return this.objType; }
		}

		/// <summary>
		/// true if the property descriptor is read-only
		/// </summary>
		public override bool IsReadOnly 
		{
			// The descriptor exposes the pane object itself, so SetValue does nothing and the pane
			// is edited through its own properties.
			get { return true;}
		}

		/// <summary>
		/// The type of the property
		/// </summary>
		public override Type PropertyType 
		{
			get { return this.objType; }
		}

		/// <summary>
		/// Determines whether resetting an object changes its value
		/// </summary>
		/// <param name="component">The component to test for reset capability</param>
		/// <returns>True if object reset</returns>
		public override bool CanResetValue( object component )
		{
			return true;
		}

		/// <summary>
		/// Gets the current value of the property on a component
		/// </summary>
		/// <param name="component">The component with the property for which to retrieve the value</param>
		/// <returns>The value of the property that component</returns>
		public override object GetValue( object component )
		{
			// The component argument is ignored; the descriptor always returns the pane it was
			// built with.
			return this.pane;
		}

		/// <summary>
		/// Resets the value for this property of the component to the default value
		/// </summary>
		/// <param name="component">The component with the property value to be reset</param>
		public override void ResetValue( object component )
		{
			this.pane.Reset();
		}

		/// <summary>
		/// Sets the value for this property of the component
		/// <NOT>Not supported as being read-only</NOT>
		/// </summary>
		/// <param name="component">The component whose value we want to set</param>
		/// <param name="value">The new value</param>
		public override void SetValue( object component, object value )
		{
		}

		/// <summary>
		/// Describes if the property value needs to be persisted
		/// </summary>
		/// <param name="component">The component</param>
		/// <returns>True if needs to be serialized</returns>
		public override bool ShouldSerializeValue( object component )
		{
			// Whether the designer persists the entry follows the pane's own ShouldSerialize.
			return pane.ShouldSerialize();
		}

		#endregion
	}
	#endregion

	#region DockablePanesCollection
	/// <summary>
	/// A strongly typed collection of <see cref="DockablePaneBase"/> objects within a <see cref="DockableGroupPane"/>
	/// </summary>
	/// <remarks>
	/// <seealso cref="DisposableObjectCollectionBase"/>
	/// <seealso cref="DockablePaneBase"/>
	/// </remarks>
	[ Editor( typeof( DockablePanesCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) ), System.ComponentModel.TypeConverter(typeof(PanesCollectionConverter)) ]
	[ Serializable( ) ]
	public class DockablePanesCollection : KeyedSubObjectsCollectionBase, ISerializable, IDeserializationCallback, System.Collections.IEnumerable
	{
		#region Private Members
		private UltraDockManager manager = null;

		private int initialCapacity = 5;
		private DockableGroupPane ownerPane = null;

		#endregion //Private Members

		#region Constructors
		internal DockablePanesCollection(DockableGroupPane pane) : base()
		{
			if (pane == null)
				throw new ArgumentNullException( SR.GetString("LE_V2_Exception_21"));

			ownerPane = pane;
		}
		#endregion //Constructors

		#region Deserialization Constructor

		/// <summary>
		/// Constructor used for deserialization
		/// <seealso cref="ISerializable"/>
		/// </summary>
		/// <param name="info">Serialization information container</param>
		/// <param name="context">An additional source of information about the stream to serialize</param>
		protected DockablePanesCollection(SerializationInfo info, StreamingContext context) 
		{
			// Panes are written under their index as the entry name, so each entry is recognised
			// by its value type rather than its name.
			foreach(SerializationEntry entry in info) 
			{
				if (entry.Value is DockablePaneBase)
				{
					DockablePaneBase pane = (DockablePaneBase)Infragistics.Shared.Serialization.Utils.DeserializeProperty( entry, typeof( DockablePaneBase ), null );
					
					if ( null != pane )
						this.InternalAdd( pane );

					continue;
				}

				switch(entry.Name) 
				{
					case "Count":
						// Count only raises the starting capacity and never lowers it below 5; the
						// panes themselves are added from their own entries.
						initialCapacity = Math.Max(initialCapacity, (int)Infragistics.Shared.Serialization.Utils.DeserializeProperty( entry, typeof(int), initialCapacity) );
						break;
					case "Tag":
						base.DeserializeTag( entry );
						break;
				}
			}
		}

		#endregion // Deserialization Constructor
		
		#region Base Class Overrides

		/// <summary>
		/// Indicates whether the collection is read-only.
		/// </summary>
		public override bool IsReadOnly { get { return false; } }


		/// <summary>
		/// Returns the panepart at the specified index
		/// </summary>
		public DockablePaneBase this[int index] 
		{
			get {return GetItem(index) as DockablePaneBase; }
		}

		/// <summary>
		/// Returns the panepart with the specified key, or null if not found
		/// </summary>
		public DockablePaneBase this[string key] 
		{
			get {return GetItem(key) as DockablePaneBase;}
		}

		/// <summary>
		/// The object containing the DockablePane collection.
		/// </summary>
		public DockableGroupPane Group
		{
			get {return this.ownerPane;}
		}

		/// <summary>
		/// The starting size of the collection
		/// </summary>
		protected override int InitialCapacity 
		{
			get
			{
				return initialCapacity; 
			}
		}

		#endregion

		#region Public Methods

		/// <summary>
		/// Adds a DockablePaneBase object to the end of the collection
		/// </summary>
		/// <param name="pane">The DockablePaneBase object to add to the collection</param>
		/// <returns>The index the DockablePaneBase object was added at</returns>
		public int Add(DockablePaneBase pane)
		{
			// Count as the index appends the pane. If the pane is already in the collection, its
			// existing index is returned and it is not moved.
			int index = InternalInsertPane(pane, Count);

			NotifyPropChange(PropertyIds.PaneAdded);

			return index;
		}

		
		/// <summary>
		/// Adds a group of DockablePaneBase objects to the end of the collection.
		/// <seealso cref="Add"/> <seealso cref="AddRange"/>
		/// </summary>
		/// <param name="panes">An Array of DockablePaneBase objects to add to the collection</param>
		public void AddRange(DockablePaneBase[] panes)
		{
			// Only one AddRange notification is raised for the whole batch. A null pane throws
			// partway through, and the panes added before it stay added.
			foreach( DockablePaneBase pane in panes )
				InternalInsertPane(pane, Count);

			
			NotifyPropChange(PropertyIds.PaneAddRange);
		}

		/// <summary>
		/// Removes all DockablePaneBase objects from the collection.
		/// <seealso cref="Remove"/>
		/// </summary>
		public void Clear()
		{
			// Panes are only detached from the owner and manager when a manager is set; without
			// one, the collection is just emptied.
			if (this.manager != null)
			{
				foreach( DockablePaneBase pane in this )
				{
					((SubObjectBase)pane).SubObjectPropChanged -= this.SubObjectPropChangeHandler;
					this.ownerPane.ItemRemoved(pane);
					if (this.manager != null)
						this.manager.PaneRemoved(pane);
				}
			}

			InternalClear();
			
			NotifyPropChange(PropertyIds.PaneClear);
		}
	
		/// <summary>
		/// Inserts a DockablePaneBase object into the collection. 
		/// </summary>
		/// <param name="pane">A DockablePaneBase object to insert into the collection</param>
		/// <param name="index">The 0-based index to insert the DockablePaneBase object within the collection</param>
		public void Insert(DockablePaneBase pane, int index)
		{
			InternalInsertPane(pane, index);
			
			NotifyPropChange(PropertyIds.PaneInsert);
		}

		/// <summary>
		/// Removes a DockablePaneBase object from the collection
		/// </summary>
		/// <param name="key">The string group used as a key of a DockablePaneBase object within the collection to remove.</param>
		public void Remove(string key)
		{
			this.Remove(this[ key ]);
		}
	
		/// <summary>
		/// Removes a DockablePaneBase object from the collection
		/// </summary>
		/// <param name="pane">The DockablePaneBase object to remove from the collection</param>
		public void Remove(DockablePaneBase pane)
		{
			// Removing a pane that is not in the collection throws. Remove(string) with an unknown
			// key passes null here and reaches this check.
			if (!Contains(pane))
				throw new ArgumentException( SR.GetString("LE_V2_Exception_22"));

			((SubObjectBase)pane).SubObjectPropChanged -= this.SubObjectPropChangeHandler;

			if (this.manager != null)
				this.manager.PaneRemoved(pane);

			this.ownerPane.ItemRemoved(pane);

			InternalRemove(pane);
			
			NotifyPropChange (PropertyIds.PaneRemove);
		}

		/// <summary>
		/// Removes a DockablePaneBase object from the collection
		/// </summary>
		/// <param name="index">The 0-based index of the DockablePaneBase object within the collection to remove</param>
		public void RemoveAt(int index)
		{
			this.Remove(this[index]);
		}

		/// <summary>
		/// Returns the number of visible panes in the collection
		/// </summary>
		public int GetVisibleCount()
		{
			int visibleCount = 0;

			foreach( DockablePaneBase pane in this )
			{
				if (pane.IsVisible)
					visibleCount++;
			}

			return visibleCount;
		}

		/// <summary>
		/// Returns the number of unpinned panes in the collection
		/// </summary>
		public int GetUnpinnedCount()
		{
			int unpinnedCount = 0;

			foreach( DockablePaneBase pane in this )
			{
				if (pane.IsUnpinned)
					unpinnedCount++;
			}

			return unpinnedCount;
		}

		/// <summary>
		/// Returns an enumerator that can iterate through the collection.
		/// </summary>
		/// <returns>A <see cref="DockablePaneBaseEnumerator"/> for the collection</returns>
		public new DockablePaneBaseEnumerator GetEnumerator()
		{
			return new DockablePaneBaseEnumerator(this);
		}

		/// <summary>
		/// Returns the visible position of the specified pane 
		/// </summary>
		/// <param name="pane">Pane to get the visible position of</param>
		/// <returns>The visible position of the specified pane. It will return -1 if the pane is not visible.</returns>
		public int GetVisiblePosition( DockablePaneBase pane )
		{
			int nIndex = 0;

			// Only visible panes are counted, so for example a pane with one hidden pane before it
			// reports position 1, not 2.
			foreach( DockablePaneBase itrPane in this )
			{
				if ( itrPane.IsVisible )
				{
					if ( itrPane == pane )
						return nIndex;
					else
						nIndex++;
				}
			}

			return -1;
		}
	
		#endregion //Public Methods

		#region Internal Methods

		internal void InitControl(UltraDockManager manager, DockableGroupPane ownerPane)
		{
			// Calling again with the same manager does nothing, so the parent links and manager
			// setup are not applied twice.
			if ( manager == this.manager )
				return;

			this.manager = manager;
			this.ownerPane = ownerPane;

			foreach( DockablePaneBase pane in this)
			{
				if (this.manager != null)
				{
					// A floating group becomes the floating parent and any other state becomes the
					// docked parent, so each pane keeps the matching parent id.
					if (this.ownerPane.DockedState == DockedState.Floating)
						pane.SetParentFloating(this.ownerPane);
					else
						pane.SetParentDocked(this.ownerPane);
				}

				pane.InitControl(this.manager);
			}
		}

		#endregion //Internal Methods

		#region Overridden Methods

		/// <summary>
		/// Creates an array of DockablePaneBase objects.
		/// </summary>
		/// <returns>An one-dimensional array of DockablePaneBase objects with a zero lower bound.</returns>
		protected override object[] CreateArray() 
		{
			return new DockablePaneBase[Count];
		}



		/// <summary>
		/// Invoked when a sub-object has changed.
		/// </summary>
		/// <param name="propChange">The PropChangeInfo object representing the changes to the owner of this collection.</param>
		protected override void OnSubObjectPropChanged(PropChangeInfo propChange) 
		{
			if (propChange.Source is DockablePaneBase)
				NotifyPropChange(PropertyIds.DockablePaneBase, propChange );
			
			base.OnSubObjectPropChanged( propChange );
		}


		#endregion

		#region Private Methods

		private int InternalInsertPane(DockablePaneBase pane, int index)
		{
			if (pane == null)
				throw new ArgumentNullException( SR.GetString("LE_V2_Exception_23"));
			// Dock area panes are top-level containers and cannot be nested in a group.
			if (pane is DockAreaPane)
				throw new NotSupportedException( SR.GetString("LE_V2_Exception_24"));
			
			// A duplicate insert keeps the pane's current position and raises no add
			// notifications.
			if (Contains(pane))
				return base.IndexOf(pane);

			// A pane bound to another manager is refused. A pane with no manager yet is accepted
			// and picks up this collection's manager below.
			if (pane.Manager != null && this.manager != null && pane.Manager != this.manager)
				throw new NotSupportedException( SR.GetString("LE_V2_Exception_5"));

			if ( pane.Parent != null )
				throw new NotSupportedException( SR.GetString("LE_V2_Exception_25") );

			if (!ownerPane.CanParent(pane))
				throw new NotSupportedException(string.Format(SR.GetString("LE_V2_Exception_26"),pane, ownerPane));
			
			// Out-of-range indexes are clamped instead of rejected, for example an index of 9 with
			// 3 items inserts at 3 and -1 inserts at 0.
			if (index > Count)
				index = Count;
			else if (index < 0)
				index = 0;

			// The pane must be in the list before the owner and manager are notified, so that
			// lookups made during those calls can find it.
			base.InternalInsert(index, pane);

			this.ownerPane.ItemAdded(pane);

			((SubObjectBase)pane).SubObjectPropChanged += this.SubObjectPropChangeHandler;

			if (this.manager != null)
			{
				pane.InitControl(manager);
				this.manager.PaneAdded(pane);
			}

			return index;
		}

		#endregion

		#region ISerializable Members

		void ISerializable.GetObjectData(SerializationInfo info, StreamingContext context) 
		{
			// Count is written first so that deserialization can size the collection before the
			// pane entries are added.
			Infragistics.Shared.Serialization.Utils.SerializeProperty( info, "Count", this.Count );

			for (int i = 0; i < Count; i++) 
				Infragistics.Shared.Serialization.Utils.SerializeProperty(info, i.ToString(), this[i]);

			base.SerializeTag( info );
		}

		/// <summary>
		/// Handlers are not serialized, so change notifications are hooked up again once the whole
		/// object graph has been rebuilt.
		/// </summary>
		void IDeserializationCallback.OnDeserialization(object sender) 
		{
			foreach ( DockablePaneBase pane in this )
				((SubObjectBase)pane).SubObjectPropChanged += this.SubObjectPropChangeHandler;
		}

		
		#endregion

		#region IEnumerable Members

		/// <summary>
		/// Returns an enumerator used to iterate this collection
		/// </summary>
		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
		{
			// While the manager is serializing, a different enumerator is returned to callers that
			// go through IEnumerable.
			if ( this.manager != null && this.manager.IsSerializing )
				return new SerializablePaneEnumerator( this, this.manager );

			return this.GetEnumerator();
		}

		#endregion
	}

	#endregion

	#region DockablePaneBaseEnumerator
	/// <summary>
	/// A strongly typed enumerator of <see cref="DockablePaneBase"/> objects
	/// </summary>
	public class DockablePaneBaseEnumerator : DisposableObjectEnumeratorBase
	{
		/// <summary>
		/// Initializes a new instance of DockablePaneBaseEnumerator
		/// </summary>
		/// <param name="collection">An existing DockablePanesCollection to be enumerated.</param>
		public DockablePaneBaseEnumerator(DockablePanesCollection collection) : base(collection) 
		{
		}

		/// <summary>
		/// Gets the current DockablePaneBase element in the collection.
		/// </summary>
		public DockablePaneBase Current 
		{
			// The typed Current casts the untyped current item, so a non-pane item in the
			// collection would throw here.
			get { return (DockablePaneBase)((System.Collections.IEnumerator)this).Current; }
		}
	}
	#endregion
}
