using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing.Design;
using System.Runtime.Serialization;
using Infragistics.Shared.Serialization;

namespace Infragistics.Win.UltraWinDock
{
	#region DockableControlPanesCollection Class

    /// <summary>
    /// A collection of DockableControlPane objects.
    /// </summary>
	[ Serializable(),
	  Editor( typeof( DockablePanesCollectionEditor ), typeof( UITypeEditor ))
    ,TypeConverterAttribute      (typeof(Infragistics.Win.UltraWinDock.PanesCollectionConverter))
	]
    public class DockableControlPanesCollection : Infragistics.Shared.KeyedSubObjectsCollectionBase,
        ISerializable, IEnumerable, IDeserializationCallback
	{
		#region Private Members

        /// <summary>
        /// The UltraDockManager that owns this collection.
        /// </summary>
        [NonSerialized]
        private UltraDockManager manager = null;

        // When panes are manually added to the collection without setting the manager,
        // we will need the initial capacity to be greater than the number of panes when 
        // the InitControl is called.
        //
        private int initialCapacity = 5;

        #endregion // Private Members

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the DockableControlPanesCollection class.
        /// </summary>
        internal DockableControlPanesCollection( )
        {
		}

		#endregion Constructor

		#region Deserialization Constructor

		/// <summary>
		/// Initializes a new instance of the DockableControlPanesCollection class.
		/// </summary>
		/// <param name="info">The System.Runtime.Serialization.SerializationInfo to use.</param>
		/// <param name="context">The System.Runtime.Serialization.StreamingContext to use.</param>
        protected DockableControlPanesCollection( SerializationInfo info, StreamingContext context )
		{
			// Panes are stored under their index as the entry name, so they are recognized by
			// value type rather than by name.
			foreach( SerializationEntry entry in info )
			{
				if ( entry.Value is DockableControlPane )
				{
					DockableControlPane pane = (DockableControlPane)Utils.DeserializeProperty( entry, 
						typeof( DockableControlPane ), null );

					// Call the internal method and avoid raising a property change notification.
					// 
					if ( null != pane )
						this.InternalAdd( pane );
				}
				else
				{
					switch ( entry.Name )
					{
                       case "Count":
							// The capacity never goes below 5 or below the saved count. For
							// example, Count 3 gives 5, and Count 12 gives 12.
							this.initialCapacity
								= Math.Max( this.initialCapacity, 
								(int)Utils.DeserializeProperty( entry, typeof( int ), this.initialCapacity ) );
							break;
                        
						case "Tag":
							this.DeserializeTag( entry );
							break;
					}
				}
			}
		}
		#endregion	// Deserialization Constructor

        #region IsReadOnly

        /// <summary>
        /// Gets whether the collection is read-only. 
        /// Returns false.
        /// </summary>
        public override bool IsReadOnly
        {
            get { return false; }
        }

        #endregion IsReadOnly

        #region this(index), this(key), this(control)

        /// <summary>
        /// Gets the DockableControlPane object located at the sepcified index.
        /// </summary>
        public DockableControlPane this[ int index ]
        {
            // This returns null when the item at the index is not a DockableControlPane.
            get { return this.GetItem( index ) as DockableControlPane; }
        }

        /// <summary>
        /// Indexer for the collection.  Returns the DockableControlPane with the specified key.
        /// </summary>
        public DockableControlPane this[ string key ]
        {
            get { return this.GetItem( key ) as DockableControlPane; }
        }

        /// <summary>
        /// Indexer for the collection.  Returns the DockableControlPane for the specified Control.
        /// </summary>
        public DockableControlPane this[ System.Windows.Forms.Control control ]
        {
            get
            {
                // The scan returns the first match. Reading pane.Control may resolve a control by
                // name and hook it as a side effect.
                foreach ( DockableControlPane pane in this )
                {
                    if ( pane.Control == control )
                        return pane;
                }

                return null;
            }
        }

        #endregion this(index), this(key), this(control)

		#region Manager
		/// <summary>
		/// The UltraDockManager that owns this collection.
		/// </summary>
		internal UltraDockManager Manager
		{
			get{ return this.manager; }
		}
		#endregion // Manager

        #region InitialCapacity

        /// <summary>
        /// Gets the initial capacity of the collection.
        /// </summary>
        protected override int InitialCapacity
        {
            get
            {
                return this.initialCapacity;
            }
        }

        #endregion // InitialCapacity

        #region Contains

        /// <summary>
        /// Returns true if the collection contains a DockableControlPane associated with the specified control.
        /// </summary>
        /// <param name="control">Control to look for in the collection.</param>
        /// <returns>
        /// Returns true if the collection contains a DockableControlPane associated 
        /// with the specified control.
        /// </returns>
        public bool Contains( System.Windows.Forms.Control control )
        {
            foreach ( DockableControlPane pane in this )
            {
                if ( pane.Control == control )
                    return true;
            }

            return false;
        }

        #endregion Contains

        #region AddRange

        /// <summary>
        /// Adds a group of DockableControlPanes to the collection.
        /// </summary>
        /// <param name="panes">An array of panes to add to the collection</param>
        public void AddRange( DockableControlPane[] panes )
        {
            foreach (DockableControlPane pane in panes )
            {
                // Each pane is appended and only one notification is raised for the whole range.
                // Panes already in the collection are skipped. A null entry throws, leaving the
                // earlier panes added.
                this.InternalInsertPane( pane, this.Count );
            }

            this.NotifyPropChange( PropertyIds.ControlPaneAdded );
        }

        #endregion // AddRange

        #region Add

        /// <summary>
        /// Adds a DockableControlPane to the collection.
        /// </summary>
        /// <param name="pane">Pane to add to the collection.</param>
        /// <returns>
        /// Returns the index of the newly added pane.
        /// </returns>
        public int Add( DockableControlPane pane )
        {
            // For a pane already in the collection this returns its existing index, and the
            // notification is still raised.
            int newIndex = this.InternalInsertPane( pane, this.Count );

            this.NotifyPropChange( PropertyIds.ControlPaneAdded );

            return newIndex;
        }

        /// <summary>
        /// Adds a new DockableControlPane to the collection
        /// </summary>
        /// <returns>The newly created pane</returns>
        public DockableControlPane Add()
        {
            // The cast picks the string-key overload when null is passed.
            return this.Add( (string)null, null );
        }

        /// <summary>
        /// Adds a new DockableControlPane with the specified key to the collection.
        /// </summary>
        /// <param name="key">Key for the new pane.</param>
        /// <returns>
        /// Returns the newly created pane.
        /// </returns>
        public DockableControlPane Add( string key )
        {
            return this.Add( key, null );
        }

        /// <summary>
        /// Adds a new DockableControlPane with the specified key/control to the collection.
        /// </summary>
        /// <param name="control">Control to use in the newly created pane.</param>
        /// <returns>
        /// Returns the newly created pane.
        /// </returns>
        public DockableControlPane Add( System.Windows.Forms.Control control )
        {
            return this.Add( (string)null, control );
        }

        /// <summary>
        /// Adds a new DockableControlPane with the specified key/control to the collection.
        /// </summary>
        /// <param name="key">Key of the new pane.</param>
        /// <param name="control">Control to use in the newly created pane.</param>
        /// <returns>
        /// Returns the newly created pane.
        /// </returns>
        public DockableControlPane Add( string key, System.Windows.Forms.Control control )
        {
            return this.Add( key, string.Empty, control );
        }

        /// <summary>
        /// Adds a new DockableControlPane with the specified key/text/control to the collection.
        /// </summary>
        /// <param name="key">Key of the new pane.</param>
        /// <param name="text">Text of the new pane.</param>
        /// <param name="control">Control to use in the newly created pane.</param>
        /// <returns>
        /// Returns the newly created pane.
        /// </returns>
        public DockableControlPane Add( string key, string text, 
            System.Windows.Forms.Control control )
        {
            DockableControlPane pane = new DockableControlPane( key,
                text, control );

            this.Add( pane );

            return pane;
        }

        #endregion Add

        #region Clear

        /// <summary>
        /// Removes all DockablePane objects.
        /// </summary>
        public void Clear()
        {
			this.OnBeforeClear( EventArgs.Empty );

			// The manager is told about each pane, and its handler is detached, before the list is
			// emptied. BeforeClear has already fired at this point.
			if (null != this.manager)
				foreach( DockableControlPane pane in this )
				{
					pane.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

					this.manager.ControlPaneRemoved( pane );
				}

            this.InternalClear();
            this.NotifyPropChange( PropertyIds.ControlPaneClear );

			this.OnAfterClear( EventArgs.Empty );
        }

        #endregion Clear

        #region Insert

        /// <summary>
        /// Inserts a new DockableControlPane at the specified index.
        /// </summary>
        /// <param name="pane">The DockableControlPane to insert.</param>
        /// <param name="index">Zero-based index of the collection to insert the pane.</param>
        public void Insert( DockableControlPane pane, int index )
        {
            // The index is clamped into the range 0 to Count by InternalInsertPane.
            this.InternalInsertPane( pane, index );

            this.NotifyPropChange( PropertyIds.ControlPaneInsert );
        }

        #endregion Insert

        #region Remove

        /// <summary>
        /// Removes the specified DockableControlPane from the collection.
        /// </summary>
        /// <param name="pane"></param>
        public void Remove( DockableControlPane pane )
        {
			// The order is: detach the handler, tell the manager, remove the pane from the list,
			// then notify.
			pane.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

			if (null != this.manager)
				this.manager.ControlPaneRemoved( pane );

			this.InternalRemove( pane );

			this.NotifyPropChange( PropertyIds.ControlPaneRemoved );
        }

        /// <summary>
        /// Removes a DockableControlPane from the collection via the Control that is associated with the pane.
        /// </summary>
        /// <param name="control"></param>
        public void Remove( System.Windows.Forms.Control control )
        {
            DockableControlPane dockPane = null;

            foreach( DockableControlPane pane in this )
            {
                if ( pane.Control == control )
                {
                    dockPane = pane;
                    break;
                }
            }

            if ( null == dockPane )
                return;

            this.Remove( dockPane );
        }

        /// <summary>
        /// Removes the pane with the specified key from the collection.
        /// </summary>
        /// <param name="key">Key of the pane to remove.</param>
        public void Remove( string key )
        {
            this.Remove( this[key] );
        }

        /// <summary>
        /// Removes the DockableControlPane at the specified index from the collection.
        /// </summary>
        /// <param name="index">Zero-based index of the pane to remove.</param>
        public void RemoveAt( int index )
        {
            this.Remove( this[index] );
        }

        #endregion Remove

        #region GetEnumerator

        /// <summary>
        /// Returns an enumerator for this collection.
        /// </summary>
        /// <returns>An enumerator.</returns>
        public DockableControlPaneEnumerator GetEnumerator()
        {
            return new DockableControlPaneEnumerator( this );
        }

        #endregion GetEnumerator

        #region GetEnumerator (SIC)

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            // Need to return a SerializableXXX enumerator when in designtime
            // so that we can still see the designtime "Empty pane".
            if ( null != this.Manager && this.Manager.IsDesignMode	) 
                return new SerializableDockableControlPaneEnumerator( this );
			else
				return this.GetEnumerator();
        }

        #endregion GetEnumerator (SIC)

        #region InitControl

        /// <summary>
        /// Called when a Manager is (or should be) associated with this object.
        /// </summary>
        /// <param name="manager">The instance of UltraDockManager that should be associated with this object.</param>
        internal void InitControl( UltraDockManager manager )
        {
            // The same manager means nothing to do. Otherwise every pane is told, including when
            // the manager is null.
            if ( manager == this.manager )
                return;

            this.manager = manager;

            foreach( DockableControlPane pane in this )
            {
                pane.InitControl( manager );
            }
        }

        #endregion InitControl

		#region CreateArray

		protected override object[] CreateArray()
		{
			// A typed array, so copies come out as DockableControlPane[].
			return new DockableControlPane[ this.Count ];
		}

		#endregion CreateArray

		#region OnSubObjectPropChanged

		// Cascade up the notifications of the sub objects as PropChangeNotifications.
		//
		protected override void OnSubObjectPropChanged( Shared.PropChangeInfo propChange )
		{
			// A pane change is re-raised as a DockableControlPane change that carries the inner
			// info, before the base handling.
			if ( propChange.Source is DockableControlPane )
				base.NotifyPropChange( PropertyIds.DockableControlPane, propChange );

			base.OnSubObjectPropChanged( propChange );
		}

		#endregion // OnSubObjectPropChanged

		#region InternalInsertPane

		private int InternalInsertPane( DockableControlPane pane, int index )
		{
			if ( null == pane )
				throw new System.ArgumentNullException(Shared.SR.GetString("LE_V2_Exception_4"));

			// If the pane has already been added to the collection, just return it.
			// 
			if ( this.Contains( pane ) )
				return this.IndexOf( pane );	

			// A pane owned by a different manager is rejected. A pane with no manager takes this
			// collection's manager.
			if ( null != pane.Manager && 
				null != this.Manager && pane.Manager != this.Manager )
					throw new System.NotSupportedException(Shared.SR.GetString("LE_V2_Exception_5"));				

			// An out-of-range index is clamped rather than rejected. For example, with 3 panes, 10
			// becomes 3 and -2 becomes 0.
			if ( index > this.Count )
				index = this.Count;
			else if ( index < 0 )
				index = 0;

			this.InternalInsert( index, pane );
			// The handler is attached after the insert. InitControl runs last, so the pane is
			// already in the collection when it hooks its control.
			pane.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			
			if ( null != this.manager )
				pane.InitControl( this.manager );

			return index;
		}

		#endregion // InternalInsertPane

		#region Related to implementation of ISerializable

		void ISerializable.GetObjectData( SerializationInfo info, StreamingContext context )
        {
            // The count is written so that loading can size the list, as the deserialization
            // constructor does.
            Utils.SerializeProperty( info, "Count", this.Count );

            for ( int i = 0; i < this.Count; i++ )
            {
                DockableControlPane pane = this[i];

                // Panes with a parent are skipped, so the index names can have gaps, for example
                // "0" and "2".
                if ( false == pane.HasParent )
                    Utils.SerializeProperty( info, 
                        i.ToString(), pane );
            }

			this.SerializeTag( info );
		}

		#endregion Related to implementation of ISerializable

		#region BeforeClear/AfterClear Events
		
		/// <summary>
		/// Occurs before the collection has been cleared.
		/// </summary>
		internal event EventHandler BeforeClear;

		/// <summary>
		/// Occurs after the collection has been cleared.
		/// </summary>
		internal event EventHandler AfterClear;

		internal void OnBeforeClear( EventArgs e )
		{
			if ( null != this.BeforeClear )
				this.BeforeClear( this, e );
		}

		internal void OnAfterClear( EventArgs e )
		{
			if ( null != this.AfterClear )
				this.AfterClear( this, e );
		}

		#endregion

		#region Related to implementation of IDeserializationCallback

		void System.Runtime.Serialization.IDeserializationCallback.OnDeserialization( object sender )
		{
			// Collections are deserialized using regular CLR serialization, so the
			// hooking into sub object prop changes is done here.
			// 
			foreach ( DockableControlPane pane in this )
			{
				// Handlers are attached here, after the object graph has been deserialized, rather
				// than in the constructor.
				pane.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			}
		}

		#endregion // Related to implementation of IDeserializationCallback
	}
	#endregion DockablePanesCollection Class

	#region DockableControlPaneEnumerator Class

    /// <summary>
    /// DockableControlPanesEnumerator
    /// </summary>
    public class DockableControlPaneEnumerator : Infragistics.Shared.DisposableObjectEnumeratorBase
    {
        /// <summary>
        /// Initializes a new instance of the DockableControlPaneEnumerator class.
        /// </summary>
        /// <param name="collection">The collection to enumerator.</param>
        public DockableControlPaneEnumerator( DockableControlPanesCollection collection ) 
            : base( collection )
        {}

        /// <summary>
        /// Gets the current DockableControlPane in the collection.
        /// </summary>
        public DockableControlPane Current
        {
            // The cast throws if the current item is not a DockableControlPane.
            get { return (DockableControlPane)((System.Collections.IEnumerator)this).Current; }
        }
	}
	#endregion DockableControlPaneEnumerator Class
}
