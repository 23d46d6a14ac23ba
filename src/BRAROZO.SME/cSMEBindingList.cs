using System;
using System.Collections;
using System.ComponentModel;

namespace BRAROZO.SME
{
	/// <summary>
	/// Base of the business list classes: an ArrayList of the items that raises ListChanged as
	/// they change, finds an item by a property value, and binds with the properties of the item
	/// type it is made for, even while it is empty.
	/// </summary>
	public class cSMEBindingList : ArrayList, IBindingList, ITypedList
	{
		private Type itemType;
		private string connectString = "";
		private ExceptionQueue exQueue = new ExceptionQueue();

		public event ListChangedEventHandler ListChanged;

		public cSMEBindingList(Type itemType)
		{
			this.itemType = itemType;
		}

		public string ConnectionBroker
		{
			get { return connectString; }
			set { connectString = value; }
		}

		public ExceptionQueue MessageQueue
		{
			get { return exQueue; }
		}

		public void AddMessage(Exception ex)
		{
			exQueue.Add(ex);
		}

		/// <summary>
		/// Saves the list; each list class that stores its items overrides this.
		/// </summary>
		public virtual void Update()
		{
		}

		#region Changes
		protected virtual void OnListChanged(ListChangedEventArgs e)
		{
			if(ListChanged != null)
				ListChanged(this, e);
		}

		public override int Add(object value)
		{
			int index = base.Add(value);
			OnListChanged(new ListChangedEventArgs(ListChangedType.ItemAdded, index));
			return index;
		}

		public override void Insert(int index, object value)
		{
			base.Insert(index, value);
			OnListChanged(new ListChangedEventArgs(ListChangedType.ItemAdded, index));
		}

		public override void Remove(object obj)
		{
			int index = IndexOf(obj);
			if(index >= 0)
				RemoveAt(index);
		}

		public override void RemoveAt(int index)
		{
			base.RemoveAt(index);
			OnListChanged(new ListChangedEventArgs(ListChangedType.ItemDeleted, index));
		}

		public override void Clear()
		{
			base.Clear();
			OnListChanged(new ListChangedEventArgs(ListChangedType.Reset, -1));
		}

		public override object this[int index]
		{
			get { return base[index]; }
			set
			{
				base[index] = value;
				OnListChanged(new ListChangedEventArgs(ListChangedType.ItemChanged, index));
			}
		}
		#endregion

		#region IBindingList
		public bool AllowNew
		{
			get { return itemType.GetConstructor(Type.EmptyTypes) != null; }
		}

		public bool AllowEdit
		{
			get { return true; }
		}

		public bool AllowRemove
		{
			get { return true; }
		}

		public bool SupportsChangeNotification
		{
			get { return true; }
		}

		public bool SupportsSearching
		{
			get { return true; }
		}

		public bool SupportsSorting
		{
			get { return false; }
		}

		public bool IsSorted
		{
			get { return false; }
		}

		public PropertyDescriptor SortProperty
		{
			get { return null; }
		}

		public ListSortDirection SortDirection
		{
			get { return ListSortDirection.Ascending; }
		}

		public object AddNew()
		{
			object item = Activator.CreateInstance(itemType);
			Add(item);
			return item;
		}

		/// <summary>
		/// The index of the first item whose property holds the key, or -1.
		/// </summary>
		public int Find(PropertyDescriptor property, object key)
		{
			for(int i = 0; i < Count; i++)
				if(Equals(property.GetValue(this[i]), key))
					return i;
			return -1;
		}

		public void AddIndex(PropertyDescriptor property)
		{
		}

		public void RemoveIndex(PropertyDescriptor property)
		{
		}

		public void ApplySort(PropertyDescriptor property, ListSortDirection direction)
		{
			throw new NotSupportedException();
		}

		public void RemoveSort()
		{
			throw new NotSupportedException();
		}
		#endregion

		#region ITypedList
		/// <summary>
		/// The properties the item class marks with DisplayPropertyCollection, in their order; all
		/// of them where it marks none.
		/// </summary>
		public PropertyDescriptorCollection GetItemProperties(PropertyDescriptor[] listAccessors)
		{
			if(listAccessors != null && listAccessors.Length > 0)
				return TypeDescriptor.GetProperties(listAccessors[listAccessors.Length - 1].PropertyType);
			PropertyDescriptorCollection all = TypeDescriptor.GetProperties(itemType);
			ArrayList shown = new ArrayList();
			foreach(PropertyDescriptor p in all)
				if(p.Attributes[typeof(DisplayPropertyCollectionAttribute)] != null)
					shown.Add(p);
			return shown.Count == 0 ? all : new PropertyDescriptorCollection((PropertyDescriptor[])shown.ToArray(typeof(PropertyDescriptor)));
		}

		public string GetListName(PropertyDescriptor[] listAccessors)
		{
			return itemType.Name;
		}
		#endregion
	}
}
