using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Runtime.Serialization;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinListBar
{
	/// <summary>
	/// Collection of group items.
	/// </summary>
	[ ListBindable(false) ]
	[ Serializable() ]
	public class ItemsCollection : Infragistics.Shared.KeyedSubObjectsCollectionBase, ISerializable, System.Collections.IList, System.Collections.ICollection, System.Collections.IEnumerable, IDeserializationCallback
	{
		#region Constructors

		private Group owningGroup = null;

		/// <summary>
		/// The capacity starts at 5 and grows to the serialized Count on load, so restoring a large
		/// list avoids repeated growth.
		/// </summary>
		private int initialCapacity = 5;

		internal ItemsCollection(Group owningGroup)
		{
			this.owningGroup = owningGroup;
		}

		#endregion Constructors

		protected override int InitialCapacity { get { return this.initialCapacity; } }

		#region Deserialization Constructors

		
		/// <summary>
		/// Entries of type Item, or of a type derived from Item, are added in the order they appear
		/// in the stream. The GetObjectData below writes them in index order, keyed "0", "1", and
		/// so on, which keeps the order.
		/// </summary>
		protected ItemsCollection(SerializationInfo info, StreamingContext context)
		{
			{
				foreach ( SerializationEntry entry in info ) 
				{
					if ( entry.ObjectType == typeof(Item ) ||
						entry.ObjectType.IsSubclassOf(typeof(Item)))
					{
						Item item = (Item)entry.Value;
						
						if ( null != item )
							this.List.Add(item);

					}
					else
					{
						switch (entry.Name)
						{
							case "Count":

								this.initialCapacity = Math.Max( this.initialCapacity, (int)entry.Value );

								break;
						}
					}
				}
			}
		}
		
		/// <summary>
		/// Called when the collection is serialized
		/// </summary>
		/// <param name="info">SerializationInfo to use</param>
		/// <param name="context">Streaming context</param>
		void ISerializable.GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue("Count", this.Count);

			for ( int i = 0; i < this.Count; i ++ )
			{
				info.AddValue(i.ToString(), this[i] );
			}
		}
		#endregion Deserialization Constructors

		
		#region InitGroup
		internal void InitGroup( Group group )
		{
			this.owningGroup = group;

			for ( int i = 0; i < this.Count; i++ )
				this[i].InitGroup( group );
		}
		#endregion InitGroup

		#region IList Interface
		/// <summary>
		/// Setting an item by index removes the old item and then inserts the new one at the same
		/// place, which raises two Items notifications.
		/// </summary>
		object System.Collections.IList.this[int index] { get { return this.GetItem(index); } set { Item item = this.GetItemFromObject( value ); this.RemoveAt( index ); this.InsertItemHelper( index, item ); } }


		/// <summary>
		/// Indicates whether the collection is a fixed size. Always returns false.
		/// </summary>
		public bool IsFixedSize { get { return false; } }


		/// <summary>
		/// Overridden. Adds an object to the end of the collection.
		/// </summary>
		/// <param name="value">Object to add to the collection.</param>
		/// <returns>Index of the added object.</returns>
		public int Add( object value ) 		
		{
			return this.AddItemHelper( GetItemFromObject( value ) );
		}

		/// <summary>
		/// Removes the specified Object from the collection.
		/// </summary>
		/// <param name="value">the Object to remove.</param>
		void System.Collections.IList.Remove( object value ) 		
		{
			this.Remove(GetItemFromObject(value));
		}


		/// <summary>
		/// Removes Item at the specified index.
		/// </summary>
		/// <param name="index">The zero-based index of the item to remove.</param>
		public void RemoveAt( int index ) 		
		{
			this.Remove(this[index]);
		}
		#endregion // IList Interface


		private Item GetItemFromObject( object value )
		{
			Item item = value as Item;
			
			if (null == item)
				throw new ArgumentException(SR.GetString("LE_ArgumentException_3"));

			// An item with no group is adopted by this group. An item that belongs to a different
			// group is rejected, which keeps an item in only one group.
			if ( null == item.Group )
				item.InitGroup( this.owningGroup );
			else if ( item.Group != this.owningGroup )
				throw new ArgumentException(SR.GetString("LE_ArgumentException_4"));

			return item;
		}


		void System.Collections.IList.Insert( int index, object value ) 		
		{
			this.InsertItemHelper( index, GetItemFromObject( value ) );            
		}

		#region Indexers
		
		/// <summary>
		/// Returns the specified item by index
		/// </summary>
		public Item this[int index]
		{
			get
			{
				return (Item)this.GetItem( index );
			}

			set
			{
				Item item = this.GetItemFromObject( value );
				this.RemoveAt( index );
				this.InsertItemHelper( index, item );
			}
		}

		/// <summary>
		/// Returns the Item specified by key.
		/// </summary>
		public Item this[string key]
		{
			get
			{
				return (Item)this.GetItem(key);
			}
		}

		#endregion Indexers
			
		#region ToString
		/// <summary>
		/// Returns string representation of Collection.
		/// </summary>
		/// <returns>String Representation of object.</returns>
		public override string ToString()
		{
			return "";
		}
		#endregion ToString		

		#region Add

		/// <summary>
		/// Adds a new item to the collection.
		/// </summary>
		/// <returns>New item created.</returns>
		public Item Add()
		{
			return this.Add("");
		}

		/// <summary>
		/// Adds a new item to the collection.
		/// </summary>
		/// <param name="key">The key to associate with the Item.</param>
		/// <returns>New item created.</returns>
		public Item Add( string key )
		{
			return this.Add(key, "");
		}

		/// <summary>
		/// Adds a new item to the collection.
		/// </summary>
		/// <param name="key">The key to associate with the Item.</param>
		/// <param name="text">The text to display as the Item caption.</param>
		/// <returns>New item created.</returns>
		public Item Add( string key, string text )
		{
			Item item;

			// An empty key means the item has no key, so duplicate checks apply only to non-empty
			// keys. An empty text keeps the default caption.
			if ( key != "")		
			{
				this.ValidateKeyDoesNotExist( key );
				item = new Item( this.owningGroup, key );
			}
			else
				item = new Item( this.owningGroup );

			if("" != text)	
				item.Text = text;

			this.AddItemHelper( item );

			return item;
		}

		private int AddItemHelper( Item item )
		{
			// The handler is hooked before the item is added, so changes to the item are forwarded
			// as Items notifications.
			item.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			int index = this.InternalAdd( item );
			this.NotifyPropChange( PropertyIds.Items );
			return index;
		}
		#endregion // Add

		#region Insert

		/// <summary>
		/// Inserts a new item to the collection.
		/// </summary>
		/// <param name="index">Index of the position to insert.</param>
		/// <returns>New item created.</returns>
		public Item Insert( int index )
		{
			return this.Insert( index, "" );
		}


		/// <summary>
		/// Inserts a new item to the collection.
		/// </summary>
		/// <param name="index">Index of the position to insert.</param>
		/// <param name="key">New item key.</param>
		/// <returns>New item created.</returns>
		public Item Insert( int index, string key )
		{
			return this.Insert(index, key, "");
		}

		/// <summary>
		/// Inserts a new item to the collection.
		/// </summary>
		/// <param name="index">Index of the position to insert.</param>
		/// <param name="key">New item key.</param>
		/// <param name="text">New item text.</param>
		/// <returns>New item created.</returns>
		public Item Insert( int index, string key, string text )
		{
			Item item;

			if (key != "")
			{
				this.ValidateKeyDoesNotExist( key );    
				
				item = new Item( this.owningGroup, key );    
			}
			else
				item = new Item( this.owningGroup );

			if ("" != text)
				item.Text = text;

			this.InsertItemHelper( index, item );

			return item;
		}

		private void InsertItemHelper( int index, Item item )
		{
			item.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			this.InternalInsert( index, item );
			this.NotifyPropChange( PropertyIds.Items );
		}
		#endregion // Insert

		#region Clear

		/// <summary>
		/// Clears all items from the collection.
		/// </summary>
		public void Clear()
		{
			// Handlers are unhooked from every item before the list is emptied. Items removed this
			// way stop forwarding changes.
			for ( int i = 0; i < this.Count; i ++ )
				this[i].SubObjectPropChanged -= this.SubObjectPropChangeHandler;
			
			this.InternalClear();
			this.NotifyPropChange( PropertyIds.Items );
		}
		#endregion // Clear

		#region Remove
		/// <summary>
		/// Removes the Item from the collection.
		/// </summary>
		/// <param name="value">Item to remove.</param>
		public void Remove( Item value ) 		
		{
			value.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
			this.InternalRemove( value );
			this.NotifyPropChange( PropertyIds.Items );
		}

		#endregion Remove	

		#region GetEnumerator

		/// <summary>
		/// Gets an instance of the enumerator.
		/// </summary>
		/// <returns>A new Enumerator instance</returns>
		public ItemEnumerator GetEnumerator()
		{
			return new ItemEnumerator( this );
		}
		#endregion GetEnumerator

		#region IsReadOnly

		/// <summary>
		/// Returns true if the collection is read-only. Always returns false.
		/// </summary>
		public override bool IsReadOnly { get { return false; } }

		#endregion // IsReadOnly		
		#region OnSubObjectPropChanged

		/// <summary>
		/// called to process SubObjectPropChangeEvents fired
		/// by the associated handler
		/// </summary>
		/// <param name="propChangeInfo"></param>
		protected override void OnSubObjectPropChanged(PropChangeInfo propChangeInfo)
		{
			// Pass the notification on
			this.NotifyPropChange(PropertyIds.Items, propChangeInfo);
		}
		#endregion // OnSubObjectPropChanged		
		#region OnDeserialization (for IDeserializationCallback)
		void IDeserializationCallback.OnDeserialization(object sender)
		{
			Item item;
			ItemEnumerator enumerator = this.GetEnumerator();

			while(enumerator.MoveNext())
			{
				item = enumerator.Current;
				item.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			}
		}
		#endregion //OnDeserialization (for IDeserializationCallback)

		#region Hook up base members of collection interfaces

		// Since we are implementing the newer collection interfaces we need to hook them to
		// the corresponding older interfaces so the serializer
		// can work with us correctly.
		bool System.Collections.IList.Contains(object value)
		{
			return this.Contains(value);
		}

		#endregion //Hook up base members of collection interfaces
	}
}
