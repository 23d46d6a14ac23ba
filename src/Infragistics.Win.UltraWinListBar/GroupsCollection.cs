using System;
using System.Windows.Forms;
using System.Collections;
using System.ComponentModel;
using System.Drawing.Design;
using System.Runtime.Serialization;
using System.Security.Permissions;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinListBar
{
	/// <summary>
	/// Keyed collection of the list bar's groups. Every group it holds belongs to the same owning
	/// control, and changes to the collection or to any group are reported as a Groups property
	/// change.
	/// </summary>
	[Serializable()]
	[ListBindable(false)]
	public class GroupsCollection : KeyedSubObjectsCollectionBase, IList, ICollection, IEnumerable, ISerializable, IDeserializationCallback
	{
		private UltraListBar owningControl = null;
		private int initialCapacity = 5;

		internal GroupsCollection(int initialCapacity) : base()
		{
			this.initialCapacity = initialCapacity;
		}

		internal GroupsCollection(UltraListBar owningControl) : base()
		{
			this.owningControl = owningControl;
		}

		internal GroupsCollection(UltraListBar owningControl, string[] keys) : base()
		{
			this.owningControl = owningControl;
			for (int i = 0; i < keys.Length; i++)
			{
				this.Add(keys[i]);
			}
		}

		#region Serialization Constructor

		/// <summary>
		/// Entries whose value is a Group are added in the order they are enumerated. Their key
		/// names are ignored. "Count" only raises the initial capacity and never lowers it.
		/// </summary>
		protected GroupsCollection(SerializationInfo info, StreamingContext context)
		{
			SerializationInfoEnumerator infoEnum = info.GetEnumerator();
			while( infoEnum.MoveNext() )
			{
				SerializationEntry entry = infoEnum.Current;
				if ( entry.ObjectType == typeof(Infragistics.Win.UltraWinListBar.Group) || entry.ObjectType.IsSubclassOf(typeof(Infragistics.Win.UltraWinListBar.Group)) )
				{
					// Null group entries are skipped rather than stored.
					Group val = (Group)entry.Value;
					if(val != null)
					{
						// Groups are added to the raw list here, so no change handler is attached
						// yet. OnDeserialization attaches it afterwards.
						this.List.Add(val);
					}
				}
				else
				{
					switch( entry.Name )
					{
						case "Count":
							this.initialCapacity = Math.Max(this.initialCapacity, (int)entry.Value);
							break;
					}
				}
			}
		}

		/// <summary>
		/// Writes "Count" and then each group under its index as the key, which is the format the
		/// serialization constructor reads back.
		/// </summary>
		void ISerializable.GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue("Count", this.Count);
			for (int i = 0; i < this.Count; i++)
			{
				info.AddValue(i.ToString(), this[i]);
			}
		}

		#endregion Serialization Constructor

		#region IList Implementation

		#region object IList.this[int index]

		object IList.this[int index]
		{
			get
			{ return GetItem(index); }
			set
			{
				// The value is checked before the old item is removed, so a bad value leaves the
				// collection unchanged.
				Group group = this.GetGroupFromObject(value);
				// remove any item at this index, first
				this.RemoveAt(index);
				// insert the item at the desired index
				this.InsertGroupHelper(index, group );
			}
		}

		#endregion

		public bool IsFixedSize
		{
			get
			{ return false; }
		}

		public int Add ( object value )
		{
			return this.AddGroupHelper( this.GetGroupFromObject( value ) );
		}

		void IList.Remove( object value )
		{
			this.Remove( this.GetGroupFromObject( value ));
		}

		public void RemoveAt( int index )
		{
			this.Remove( this[index] );
		}

		/// <summary>
		/// Adopts a group that has no control yet. Throws if the value is not a Group or if the
		/// group already belongs to another control.
		/// </summary>
		private Group GetGroupFromObject( object value )
		{
			Group group = value as Group;
			if ( group == null )
				throw new ArgumentException(SR.GetString("LE_ArgumentException_1"));

			if ( group.Control == null )
				// No control set, so initialize it with us.
				group.InitControl( this.owningControl );
			else if ( group.Control != this.owningControl )
				// The group is associated with another control.
				throw new ArgumentException(SR.GetString("LE_ArgumentException_2") );

			return group;
		}

		void IList.Insert( int index, object value )
		{
			this.InsertGroupHelper( index, this.GetGroupFromObject( value ) );
		}

		/// <summary>
		/// The control is pushed down to every group already in the collection, so groups created
		/// before the control was known get attached.
		/// </summary>
		internal void InitControl( UltraListBar control )
		{
			this.owningControl = control;
			foreach( Group group in this )
				group.InitControl( control );
		}

		#region Group this[int index]

		public Group this[int index]
		{
			get
			{ return (Group)GetItem(index); }
			set
			{
				Group group = this.GetGroupFromObject(value);
				// remove any item at this index, first
				this.RemoveAt(index);
				// insert the item at the desired index
				this.InsertGroupHelper( index, group );
			}
		}

		#endregion

		#region Group this[string key]

		public Group this[string key]
		{
			get
			{ return (Group)GetItem(key); }
		}

		#endregion

		public override string ToString()
		{
			return "";
		}

		#endregion

		#region Base Class Overrides

		#region InitialCapacity

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		protected override int InitialCapacity
		{
			get
			{
				return this.initialCapacity;
			}
		}

		#endregion InitialCapacity

		#endregion Base Class Overrides

		#region Properties

		#region Control

		public UltraListBar Control
		{
			get
			{
				return this.owningControl;
			}
		}

		#endregion Control

		#endregion Properties

		#region Methods

		#region Add

		public Group Add( )
		{
			return this.Add( "", "" );
		}

		public Group Add( string key )
		{
			return this.Add( key, "" );
		}

		public Group Add( string key, string text )
		{
			Group listBarGroup;

			// An empty key creates an unkeyed group. A non-empty key must be unique, or validation
			// fails before anything is created.
			if( key != "" )
			{
				this.ValidateKeyDoesNotExist( key );
				listBarGroup = new Group( owningControl, key );
			}
			else
			{
				listBarGroup = new Group( owningControl );
			}

			if ( "" != text )
			{
				listBarGroup.Text = text;
			}

			this.AddGroupHelper( listBarGroup );

			// if this is the first added group, select it.
			if ( 1 == this.Count && owningControl.SelectedGroup == null )
				listBarGroup.Selected = true;

			return listBarGroup;
		}

		internal int AddGroupHelper( Group group )
		{
			// The handler is attached before the add, so property changes from the group are
			// forwarded as soon as it is in the list.
			group.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			int index = this.InternalAdd( group );
			this.NotifyPropChange( PropertyIds.Groups );
			return index;
		}

		#endregion Add

		#region Insert

		#region Insert()

		/// <summary>
		/// Inserts a group at the specified index.
		/// </summary>
		/// <param name="index">The zero-based index where the group should be
		/// inserted.</param>
		/// <returns>The group that was inserted.</returns>
		public Group Insert( int index )
		{
			return Insert( index, "", "" );
		}

		#endregion

		#region Insert(index,key)

		/// <summary>
		/// Inserts a group at the specified index.
		/// </summary>
		/// <param name="index">The zero-based index where the group should be
		/// inserted.</param>
		/// <param name="key">The key of the new group.</param>
		/// <returns>The group that was inserted.</returns>
		public Group Insert( int index , string key )
		{
			return Insert( index, key, "" );
		}

		#endregion

		#region Insert(index,key,text)

		/// <summary>
		/// Inserts a group at the specified index.
		/// </summary>
		/// <param name="index">The zero-based index where the group should be
		/// inserted.</param>
		/// <param name="key">The key of the new group.</param>
		/// <param name="text">The text of the new group.</param>
		/// <returns>The group that was inserted.</returns>
		public Group Insert(
			int			index,
			string		key,
			string		text )
		{
			Group listBarGroup;

			if( key != "" )
			{
				this.ValidateKeyDoesNotExist( key );
				listBarGroup = new Group( owningControl, key );
			}
			else
			{
				listBarGroup = new Group( owningControl );
			}

			if ( "" != text )
			{
				listBarGroup.Text = text;
			}

			this.InsertGroupHelper( index, listBarGroup );

			// if this is the first added group, select it.
			if ( 1 == this.Count && owningControl.SelectedGroup == null )
				listBarGroup.Selected = true;

			return listBarGroup;
		}

		private void InsertGroupHelper(int index, Group group)
		{
			group.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			this.InternalInsert( index, group );
			this.NotifyPropChange( PropertyIds.Groups );
		}

		#endregion

		#endregion Insert

		#region Clear

		public void Clear()
		{
			// Handlers are detached first so the groups being cleared stop notifying this
			// collection.
			for ( int i = 0; i < this.Count; i++ )
			{
				this[i].SubObjectPropChanged -= this.SubObjectPropChangeHandler;
			}

			this.InternalClear();
			this.NotifyPropChange( PropertyIds.Groups );
		}

		#endregion Clear

		#region Remove

		/// <summary>
		/// Removes the specified group.
		/// </summary>
		/// <param name="value">The group to remove.</param>
		public void Remove( Group value )
		{
			value.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

			// The selection is cleared before removal, so the control never keeps a removed group
			// selected.
			if ( value.Selected )
				owningControl.SetSelectedGroup( null );

			this.InternalRemove( value );
			this.NotifyPropChange( PropertyIds.Groups, null );
		}

		#endregion Remove

		#region GetEnumerator

		public GroupEnumerator GetEnumerator()
		{
			return new GroupEnumerator( this );
		}

		#endregion GetEnumerator

		#endregion Methods

		#region Properties

		#region IsReadOnly

		/// <summary>
		/// Returns true if the collection is read-only (Read-only).
		/// </summary>
		public override bool IsReadOnly
		{
			get
			{
				return false;
			}
		}

		#endregion IsReadOnly

		#endregion Properties

		#region Event Handlers

		#region SubObjectPropChanged

		// Overridden from base in order to notify the control
		protected override void OnSubObjectPropChanged(PropChangeInfo propChangeInfo)
		{
			// propagate the notification on to ours
			// so that primary root can pick it up.
			this.NotifyPropChange( PropertyIds.Groups, propChangeInfo );
		}

		#endregion

		#endregion Event Handlers

		#region IDeserializationCallback Implementation

		/// <summary>
		/// Reattaches the change handlers that the serialization constructor skipped.
		/// </summary>
		void IDeserializationCallback.OnDeserialization(object sender)
		{
			foreach( Group group in this )
			{
				group.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			}
		}

		#endregion

		#region IList Interface

		/// <summary>
		/// Delegates directly to the base class lookup.
		/// </summary>
		bool IList.Contains(object e) { return base.Contains(e); }

		#endregion IList Interface
	}
}
