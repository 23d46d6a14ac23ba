#region Using directives

using System;
using System.Collections;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing.Design;
using System.Runtime.Serialization;
using System.Security.Permissions;
using Infragistics.Shared;
using Infragistics.Shared.Serialization;

#endregion Using directives

namespace Infragistics.Win.UltraWinDock
{
    /// <summary>
    /// A collection of dock area panes.
    /// </summary>
    [Serializable]
    [TypeConverterAttribute( typeof( PanesCollectionConverter ) )]
    [EditorAttribute( typeof( DockablePanesCollectionEditor ), typeof( UITypeEditor ) )]
    public class DockAreasCollection : KeyedSubObjectsCollectionBase, ISerializable, IDeserializationCallback, IEnumerable
    {
        #region Member Variables

        // The control that this collection is owned by
        //
        private UltraDockManager manager = null;

        /// <summary>
        /// Never below 5. The deserialization constructor raises it to the saved Count when that is
        /// larger.
        /// </summary>
        private int initialCapacity = 5;

        /// <summary>
        /// Marks the pane that is last in the dock area order; UpdateDockAreaPositions gives it to
        /// the final pane. It is generated when the type loads, so a value saved in another session
        /// will not equal it. FromId then finds no pane for it, which RepositionBasedOnDockedBefore
        /// treats like an empty link.
        /// </summary>
        internal static System.Guid SentinalEnd = System.Guid.NewGuid();

        #endregion Member Variables

        #region Constructor

        internal DockAreasCollection()
        {
        }

        /// <summary>
        /// Constructor used during deserialization.
        /// </summary>
        /// <param name="info">The serialized data</param>
        /// <param name="context">The streaming context</param>
        protected DockAreasCollection( SerializationInfo info, StreamingContext context )
        {
            // Panes are recognized by the type of the entry value, not by entry name, and are
            // added in the order the entries are enumerated. InternalAdd does not hook pane change
            // events here; OnDeserialization does that. Entries with other names are ignored.
            foreach ( SerializationEntry entry in info )
            {
                if ( entry.Value is DockAreaPane )
                {
                    DockAreaPane pane = (DockAreaPane)Utils.DeserializeProperty( entry, typeof( DockAreaPane ), null );

                    if ( pane != null )
                        this.InternalAdd( pane );
                }
                else
                {
                    switch ( entry.Name )
                    {
                        case "Count":
                            // A saved Count of 12 gives a capacity of 12, while a Count of 3
                            // leaves it at 5.
                            this.initialCapacity = Math.Max( this.initialCapacity, (int)Utils.DeserializeProperty( entry, typeof( int ), this.initialCapacity ) );
                            break;
                        case "Tag":
                            this.DeserializeTag( entry );
                            break;
                    }
                }
            }
        }

        #endregion Constructor

        #region Protected methods/Properties

        /// <summary>
        /// Retrieves whether this collection is readonly.
        /// </summary>
        public override bool IsReadOnly
        {
            get { return false; }
        }

        /// <summary>
        /// Returns the dockableWindow object (0 based index)
        /// </summary>
        public DockAreaPane this[int index]
        {
            get
            {
                return this.GetItem( index ) as DockAreaPane;
            }
        }

        /// <summary>
        /// Returns the pane with the specified key.
        /// </summary>
        public DockAreaPane this[string key]
        {
            get
            {
                return this.GetItem( key ) as DockAreaPane;
            }
        }

        /// <summary>
        /// Returns the initial capacity for the this collection.
        /// </summary>
        protected override int InitialCapacity
        {
            get { return this.initialCapacity; }
        }

        #endregion Protected methods/Properties

        #region Public Methods/Properties

        /// <summary>
        /// Adds a pane to the collection.
        /// </summary>
        /// <param name="pane">The pane to be added</param>
        /// <returns>index of the added pane</returns>
        public int Add( DockAreaPane pane )
        {
            // A pane already in the collection is not added again and keeps its existing index. In
            // design mode or without a manager, a pane with the same InternalIdString is treated
            // the same way.
            int ret = this.InternalInsertPane( pane, this.Count );

            // This only reorders when there is no manager or the manager is initializing. Panes
            // added while a layout loads are therefore put back in their saved DockedBefore order.
            this.RepositionBasedOnDockedBefore();

            this.NotifyPropChange( PropertyIds.DockAreaAdded );

            return ret;
        }

        /// <summary>
        /// Adds zero or more panes to the collection.
        /// </summary>
        /// <param name="panes"></param>
        public void AddRange( DockAreaPane[] panes )
        {
            // Reordering and the notification happen once, after all panes are inserted. A null
            // element throws partway, leaving the earlier panes added and no notification sent.
            foreach ( DockAreaPane pane in panes )
                this.InternalInsertPane( pane, this.Count );

            this.RepositionBasedOnDockedBefore();

            this.NotifyPropChange( PropertyIds.DockAreaAddRange );
        }

        /// <summary>
        /// Adds a new default constructed dockable window to the dockable window collection and returns it.
        /// </summary>
        /// <returns>A reference to the created DockableWindow</returns>
        public DockAreaPane Add( DockedLocation location )
        {
            return this.Add( location, null );
        }

        /// <summary>
        /// Adds a new default constructed dockable window with the specified key
        /// to the dockable window collection and returns it.
        /// </summary>
        /// <param name="key">The key associated with the new pane</param>
        /// <returns></returns>
        public DockAreaPane Add( DockedLocation location, string key )
        {
            DockAreaPane pane = new DockAreaPane( location, key );
            this.Add( pane );
            return pane; 
        }

        /// <summary>
        /// Clears the collection.
        /// </summary>
        public void Clear()
        {
            if ( this.manager != null )
            {
                DockAreaPaneEnumerator enumerator = this.GetEnumerator();

                while ( enumerator.MoveNext() )
                {
                    DockAreaPane pane = enumerator.Current;
                    // Clearing the link keeps a pane that is added again later from carrying its
                    // old position.
                    pane.DockedBefore = Guid.Empty;
                    pane.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
                    this.manager.PaneRemoved( pane );
                }
            }

            this.InternalClear();

            this.NotifyPropChange( PropertyIds.DockAreaClear );
        }

        /// <summary>
        /// Inserts a pane at the specified index in the collection
        /// </summary>
        /// <param name="pane">The pane being inserted</param>
        /// <param name="index">The index where the pane will be added</param>
        public void Insert( DockAreaPane pane, int index )
        {
            // The index is clamped to 0..Count. Unlike Add, no reordering runs here.
            this.InternalInsertPane( pane, index );
            this.NotifyPropChange( PropertyIds.DockAreaInsert );
        }        

        /// <summary>
        /// Removes the pane with the specified key.
        /// </summary>
        /// <param name="key">The key of the pane to be removed</param>
        public void Remove( string key )
        {
            DockAreaPane pane = this[ key ];
            this.Remove( pane );
        }

        /// <summary>
        /// Removes the pane from the collection.
        /// </summary>
        /// <param name="pane">The pane to remove from the collection</param>
        public void Remove( DockAreaPane pane )
        {
            // A pane not in this collection is rejected before anything is changed.
            if ( this.Contains( pane ) == false )
                throw new ArgumentException( SR.GetString( "LE_V2_Exception_22") );

            pane.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
            pane.DockedBefore = Guid.Empty;
            
            if ( this.manager != null )
                this.manager.PaneRemoved( pane );

            this.InternalRemove( pane );

            // Removing a pane should update the pane before/after info.
            //
            this.UpdateDockAreaPositions();

            this.NotifyPropChange( PropertyIds.DockAreaRemove );
        }

        /// <summary>
        /// Removes the pane at the specified index from the collection.
        /// </summary>
        /// <param name="index">Index of the pane to be removed</param>
        public void RemoveAt( int index )
        {
            this.Remove( this[ index ] );
        }

		/// <summary>
		/// Retrieves an enumerator to iterate over items in the collection.
		/// </summary>
		/// <returns></returns>
		public DockAreaPaneEnumerator GetEnumerator()
		{
			return new DockAreaPaneEnumerator(this);
		}
        #endregion Public Methods/Properties

        #region Interal Methods/Properties

        internal void InitControl( UltraDockManager manager )
        {
            // Re-initializing with the same manager would report every pane to PaneAdded a second
            // time, so it is skipped. Passing null detaches the panes without any PaneAdded or
            // PaneRemoved call.
            if ( manager == this.manager )
                return;

            this.manager = manager;

            DockAreaPaneEnumerator enumerator = this.GetEnumerator();

            while ( enumerator.MoveNext() )
            {
                DockAreaPane pane = enumerator.Current;
                pane.InitControl( this.manager );

                if ( this.manager != null )
                    this.manager.PaneAdded( pane );
            }
        }

        #endregion Internal Methods/Properties

        #region Overridden Methods

        /// <summary>
        /// Creates an array of a specific type. Called from ToArray
        /// </summary>
        /// <returns></returns>
        protected override object[] CreateArray()
        {
            return new DockAreaPane[ this.Count ];
        }

        /// <summary>
        /// Called when a SubObjectPropChanged event is fired on this collection, 
        /// notifies all listeners of a DockableWindowCollection PropChange.
        /// </summary>
        /// <param name="propChange"></param>
        /// <returns></returns>
        protected override void OnSubObjectPropChanged( PropChangeInfo propChange )
        {
            // Changes from any other source are not forwarded.
            if ( propChange.Source is DockAreaPane )
                this.NotifyPropChange( PropertyIds.DockAreaPane, propChange );
        }
        #endregion Overridden Methods

        #region Private Methods

        private int InternalInsertPane( DockAreaPane pane, int index )
        {
            if ( pane == null )
                throw new ArgumentNullException( SR.GetString( "LE_V2_Exception_27") );

            // A duplicate is reported at its current index without being moved.
            if ( this.Contains( pane ) )
                return this.IndexOf( pane );

            // Without a manager or in design mode, a different pane object with the same
            // InternalIdString also counts as a duplicate.
            if ( this.manager == null || this.manager.IsDesignMode )
            {
                foreach ( DockAreaPane existingPane in this )
                {
                    if ( pane.InternalIdString == existingPane.InternalIdString )
                        return this.IndexOf( existingPane );
                }
            }

            // A pane owned by another manager cannot be moved in here.
            if ( pane.Manager != null && this.manager != null && pane.Manager != this.manager )
                throw new NotSupportedException( SR.GetString("LE_V2_Exception_5") );

            // Use more efficient simple comparisons rather than Math.Min/Max
            //
            if ( index > this.Count )
				index = (int)this.Count;
            else if ( index < 0 )
                index = 0;
            
            // The index was clamped above: with 3 panes, 7 becomes 3 and -2 becomes 0. That
            // clamped value is what gets returned.
            this.InternalInsert( index, pane );

            pane.SubObjectPropChanged += this.SubObjectPropChangeHandler;

            if ( this.manager != null )
            {
                pane.InitControl( this.manager );
                this.manager.PaneAdded( pane );
            }

            return index;
        }

        private static DockAreaPane FromId( Guid id, IList collection )
        {
            // An empty id never matches, and the search stops at the first pane with that id.
            if ( id != Guid.Empty )
            {
                foreach( DockAreaPane pane in collection )
                {
                    if ( pane.InternalId == id )
                        return pane;
                }
            }

            return null;
        }

        /// <summary>
        /// Rebuilds the order from the DockedBefore links, where each pane holds the InternalId of
        /// the pane that follows it. The list is built from the back: each pass inserts at index 0
        /// the pane linked to the one placed last. A pane whose link names no pane in the
        /// collection, such as an empty or end link, is taken as soon as the backward scan reaches
        /// it. If no pane qualifies, the lowest remaining index is used. Panes in order C, A, B
        /// with links A to B, B to C and C to the end rebuild as A, B, C.
        /// </summary>
        private void RepositionBasedOnDockedBefore()
        {
            int count = this.Count;

            if ( count == 0 )
                return;

            // while initializing the layout, we will use the InitialDock value of the panes to reposition them
            // back to the order they were in when the serialization occurred. otherwise, when the manager
            // is not initilizing, we will force the before/after pane info to match whatever changes occured
            //
            if ( this.manager != null && this.manager.IsInitializing == false )
                return;

            // The panes are copied before the list is emptied. 'clone' keeps every pane so links
            // still resolve after a pane is taken out of 'all'. The public Clear is not used
            // because it resets every DockedBefore, which is the data this method reads.
            ArrayList all = new ArrayList( this.All );
            ArrayList clone = all.Clone() as ArrayList;
            this.InternalClear();

            // Track the last pane added so that the pane which goes before it
            // can be placed correctly.
            //
            DockAreaPane lastPane = null;

            // Each pass removes exactly one pane from 'all', so after count passes every pane has
            // been placed once.
            for ( int i = 0; i < count; i++ )
            {
                DockAreaPane match = null;

                // See if we can find a DockAreaPane that was going before
                // the last pane we added.
                //			
				for ( int j = all.Count - 1; j >= 0; j-- )
				{
                    DockAreaPane pane = all[j] as DockAreaPane;
                    DockAreaPane dockedBeforePane = FromId( pane.DockedBefore, clone );

                    if ( dockedBeforePane == null || dockedBeforePane == lastPane )
                    {
                        match = pane;
                        break;
                    }

                    if ( match == null )
                        match = pane;
                    else if ( match != null && match.DockedBefore != SentinalEnd )
                        match = pane;

                    // Keep going until we find a pane which is in the right
                    // position or is specifically last. otherwise the last
                    // found pane will be used.
                    //
                }

                this.InternalInsert( 0, match );
                all.Remove( match );

                lastPane = match;
            }
            
            // Rewrites the links from the final order, so panes placed by the fallback also get
            // consistent links.
            this.UpdateDockAreaPositions();

        }

        /// <summary>
        /// Walks from the end: each pane gets the InternalId of the pane after it, and the last one
        /// gets SentinalEnd. For A, B, C that gives A to B, B to C and C to SentinalEnd.
        /// </summary>
        private void UpdateDockAreaPositions()
        {
            DockAreaPane lastPane = null;

            for ( int i = this.Count - 1; i >= 0; i-- )
            {
                DockAreaPane pane = this[i];
                pane.DockedBefore = lastPane == null ? SentinalEnd : lastPane.InternalId;
                lastPane = pane;
            }
        }

        #endregion Private Methods

        #region ISerializable Overroide

        void ISerializable.GetObjectData( SerializationInfo info, StreamingContext context )
        {
            // Panes are written with their index as the name. The deserialization constructor
            // finds them by value type, and Count only sizes the initial capacity.
            Utils.SerializeProperty( info, "Count", this.Count );

            // Panes will generate names based on their position in the collection
            //
            for( int i = 0; i < this.Count; i++ )
            {
                Utils.SerializeProperty( info, i.ToString(), this[i] );
            }

            this.SerializeTag( info );
        }

        void IDeserializationCallback.OnDeserialization( object sender )
        {
            DockAreaPaneEnumerator enumerator = this.GetEnumerator();

            while ( enumerator.MoveNext() )
            {
                DockAreaPane pane = enumerator.Current;
                // The deserialization constructor adds panes without hooking their change events,
                // so that is done here once the object graph is complete.
                pane.SubObjectPropChanged += this.SubObjectPropChangeHandler;
            }
        }

  
        #endregion ISerializable Overroide

        #region IEnumerable Members

        /// <summary>
        /// Only callers that go through IEnumerable reach this. A C# foreach binds to the public
        /// typed GetEnumerator and always sees every pane.
        /// </summary>
        System.Collections.IEnumerator IEnumerable.GetEnumerator()
        {
            // When we are generating serialization code we need to enumerate
            // the panes without the inherited ones. In that case we use an
            // enumerator which filters out the inherited panes.
            //
            if (this.manager != null && this.manager.IsSerializing)
            {
                return new SerializablePaneEnumerator(this, this.manager);
            }

            return this.GetEnumerator();
        }

        #endregion
    }

    #region SerializablePaneEnumerator Class

    /// <summary>
    /// Enumerates the panes of a collection, skipping those the manager reports as inherited. The
    /// manager must not be null.
    /// </summary>
    internal class SerializablePaneEnumerator : IEnumerator
    {
        private SubObjectsCollectionBase collection;
        private UltraDockManager manager;
        private int index = -1;

        internal SerializablePaneEnumerator(SubObjectsCollectionBase collection, UltraDockManager manager)
        {
            this.manager = manager;
            this.collection = collection;
        }

        bool IEnumerator.MoveNext()
        {
            int newIndex = this.index;

            // Scans forward from the last returned item. Past the end, the index is left
            // unchanged, so repeated calls keep returning false.
            while (newIndex < collection.Count)
            {
                newIndex++;

                if (newIndex >= this.collection.Count)
                    break;

                DockablePaneBase pane = this.collection.GetItem(newIndex) as DockablePaneBase;

                if (false == manager.IsInheritedPane(pane))
                    break;
            }

            if ( newIndex < this.collection.Count )
            {
                this.index = newIndex;
                return true;
            }

            return false;
        }

        object IEnumerator.Current
        {
            get
            {
                return this.collection.GetItem( this.index );
            }
        }

        void IEnumerator.Reset()
        {
            this.index = -1;
        }
    }
    #endregion // SerializablePaneEnumerator Class

    #region DockAreaPaneEnumerator
	/// <summary>
	/// Typed enumerator for iterating over DockAreaPane instances in a DockAreasCollection.
	/// </summary>
	public class DockAreaPaneEnumerator : DisposableObjectEnumeratorBase
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="DockAreaPaneEnumerator"/> class.
		/// </summary>
		/// <param name="collection">DockAreasCollection instance whose items are to be iterated.</param>
		public DockAreaPaneEnumerator( DockAreasCollection collection ) : base(collection)
		{
		}

		/// <summary>
		/// Gets the current item in the collection.
		/// </summary>
		public DockAreaPane Current { get { return (DockAreaPane)((System.Collections.IEnumerator)this).Current; } }
	}
	#endregion // DockAreaPaneEnumerator

}
