namespace Infragistics.Win.UltraWinTree
{
    using Microsoft.Win32;
    using System;
    using System.Runtime.Serialization;
    using System.Runtime.Serialization.Formatters;
    using System.Drawing;
	using System.IO;
	using System.Collections;
    using System.ComponentModel;
    using System.ComponentModel.Design;
    using System.Diagnostics.CodeAnalysis;


    using System.Drawing.Drawing2D;
    using System.Windows.Forms;

    using Infragistics.Shared;
    using Infragistics.Win;
	using Infragistics.Win.UltraWinScrollBar;

	using Infragistics.Win.TextControls;
    using Infragistics.Win.TextControls.Design;
    using Infragistics.Win.EmbeddableEditors.Design;
    using Infragistics.Win.Design;



	#region UltraTree Class



    /// <summary>
	/// UltraTree class
	/// </summary>
    public partial class UltraTree : UltraControlBase, Infragistics.Shared.IUltraLicensedComponent, ISelectionManager, ISupportInitialize, IScrollableControl, ISilentTextBoxOwner, IImageListProvider
	{
		#region Private Members

		#region Event Keys

		private static readonly object EVENT_AFTERACTIVATE = new object( );
		private static readonly object EVENT_AFTERCHECK = new object( );
		private static readonly object EVENT_AFTERCOLLAPSE = new object( );
		private static readonly object EVENT_AFTEREXPAND = new object( );
		private static readonly object EVENT_AFTERLABELEDIT = new object( );
		private static readonly object EVENT_AFTERSELECT = new object( );
		private static readonly object EVENT_BEFOREACTIVATE = new object( );
		private static readonly object EVENT_AFTERDELETE = new object( );
		private static readonly object EVENT_BEFOREDELETE = new object( );
		private static readonly object EVENT_BEFORECHECK = new object( );
		private static readonly object EVENT_BEFORECOLLAPSE = new object( );
		private static readonly object EVENT_BEFORELABELEDIT = new object( );
		private static readonly object EVENT_BEFOREEXPAND = new object( );
		private static readonly object EVENT_BEFORESELECT = new object( );
		private static readonly object EVENT_SELECTIONDRAGSTART = new object( );
		private static readonly object EVENT_VALIDATELABELEDIT = new object( );
		private static readonly object EVENT_SCROLL = new object( );
		private static readonly object EVENT_BEFORECUT = new object( );
		private static readonly object EVENT_BEFORECOPY = new object( );
		private static readonly object EVENT_BEFOREPASTE = new object( );
		private static readonly object EVENT_AFTERCUT = new object( );
		private static readonly object EVENT_AFTERCOPY = new object( );
		private static readonly object EVENT_AFTERPASTE = new object( );
		private static readonly object EVENT_PASTEERROR = new object( );

		#endregion // Event Keys

		static private int nextHandle = 0;      

		#endregion // Private Members

		#region Private Properties

		#region AllowCopyResolved

		internal bool AllowCopyResolved
		{
			get
			{
				if ( this.HasOverride && 
					this.overrideObj.ShouldSerializeAllowCopy( ) )
				{
					if ( this.overrideObj.AllowCopy == DefaultableBoolean.True )
						return true;

					return false;
				}

				return false;
			}
		}

		#endregion // AllowCopyResolved

		#region AllowCutResolved

		internal bool AllowCutResolved
		{
			get
			{
				if ( this.HasOverride && 
					this.overrideObj.ShouldSerializeAllowCut( ) )
				{
					if ( this.overrideObj.AllowCut == DefaultableBoolean.True )
						return true;

					return false;
				}

				return false;
			}
		}

		#endregion // AllowCutResolved

		#region AllowPasteResolved

		internal bool AllowPasteResolved
		{
			get
			{
				if ( this.HasOverride && 
					this.overrideObj.ShouldSerializeAllowPaste( ) )
				{
					if ( this.overrideObj.AllowPaste == DefaultableBoolean.True )
						return true;

					return false;
				}

				return false;
			}
		}

		#endregion // AllowPasteResolved

		#endregion // Private Properties

		#region Methods

		#region Internal Methods

		#region OnEditor_AfterExitEditMode

		internal void OnEditor_AfterExitEditMode( object sender, System.EventArgs e )
		{
            EmbeddableEditorBase editor = sender as EmbeddableEditorBase;

			if ( null != editor )
				this.UnHookFromEditorEvents( editor );

			if ( null != this.ActiveNode )
			{
				this.ActiveNode.RecalcSize = true;

				UIElement nui = this.ActiveNode.UIElement;
				if ( null != nui )
					nui.Parent.DirtyChildElements( true );

				this.FireEvent( TreeEventIds.AfterLabelEdit, new NodeEventArgs( this.ActiveNode ) );
			}
		}

		#endregion // OnEditor_AfterExitEditMode

		#region HookupDeserializedObjects

		private void HookupDeserializedObjects( ) 
		{
			if ( null != this.appearanceHolder )
				this.appearanceHolder.Collection = this.Appearances;
			
			if ( null != this.nodeLevelOverrides )
				this.nodeLevelOverrides.InitControl( this );

			if (this.scrollbarLook != null )
				this.scrollbarLook.InitializeAppearances( this.Appearances );

			if ( null != this.overrideObj )
				this.overrideObj.InitControl( this );


			if ( null != this.nodes )
			{
				this.nodes.InitControl( this );

				// recreate the treeKeys collection
				UltraTreeNode treeNode;
				NodeEnumerator enumer = this.nodes.GetEnumerator();
				while (enumer.MoveNext())
				{
					treeNode = enumer.Current;
					this.AddNodeKey( treeNode, true );
				}
			}
		}

		#endregion // HookupDeserializedObjects

		#region InitializeFrom

		private void InitializeFrom( UltraTreeStreamer streamer )
		{
			this.allowAutoDragScrolling = streamer.allowAutoDragScrolling;

			this.allowKeyboardSearch = streamer.allowKeyboardSearch;

			if ( null != this.appearances )
				this.appearances.SubObjectPropChanged -= this.SubObjectPropChangeHandler; 
			
			this.appearances = streamer.appearances;

			if ( null != streamer.appearances)
			{
                appearances.Initialize((IImageListProvider)this);
                this.appearances.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			}
				
			if ( null != this.appearanceHolder )
				this.appearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler; 
			
			this.appearanceHolder = streamer.appearanceHolder;

			if ( null != streamer.appearanceHolder )
				this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;

			this.autoDragExpandDelay =streamer.autoDragExpandDelay;

			this.borderStyle = streamer.borderStyle;			
			this.expansionIndicatorColor = streamer.expansionIndicatorColor;
			this.fullRowSelect = streamer.fullRowSelect;
			this.hideSelection = streamer.hideSelection;

			this.imagePadding = streamer.imagePadding;

			this.imageTransparentColor = streamer.imageTransparentColor;
			this.indent = streamer.indent;
			this.leftImagesSize = streamer.leftImagesSize;
			this.nodeConnectorColor = streamer.nodeConnectorColor;
			this.nodeConnectorStyle = streamer.nodeConnectorStyle;			

			if ( null != this.nodeLevelOverrides )
				this.nodeLevelOverrides.SubObjectPropChanged -= this.SubObjectPropChangeHandler; 
			
			this.nodeLevelOverrides = streamer.nodeLevelOverrides;
			
			if ( null != streamer.nodeLevelOverrides )
				this.nodeLevelOverrides.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			
			if ( null != this.nodes )
				this.nodes.SubObjectPropChanged -= this.SubObjectPropChangeHandler; 
			
			this.nodes = streamer.nodes;
			
			if ( null != streamer.nodes )
				this.nodes.SubObjectPropChanged += this.SubObjectPropChangeHandler;
          			
			if ( null != this.overrideObj )
				this.overrideObj.SubObjectPropChanged -= this.SubObjectPropChangeHandler; 
			
			this.overrideObj = streamer.overrideObj;
			
			if ( null != streamer.overrideObj )
				this.overrideObj.SubObjectPropChanged += this.SubObjectPropChangeHandler;

			this.pathSeparator = streamer.pathSeparator;
			this.rightImagesSize = streamer.rightImagesSize;
			this.scrollable = streamer.scrollable;

			if ( null != this.scrollbarLook )
				this.scrollbarLook.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
			
			this.scrollbarLook = streamer.scrollbarLook;

			if ( null != streamer.scrollbarLook )
				this.scrollbarLook.SubObjectPropChanged += this.SubObjectPropChangeHandler;
            
			this.showLines = streamer.showLines;
			this.showRootLines = streamer.showRootLines;
		}

		#endregion // InitializeFrom

		#region IsDeserializing

		internal bool IsDeserializing
		{
			get
			{
				return this.isDeserializing;
			}
		}

		#endregion // IsDeserializing

		#region LoadFromBinary

		/// <summary>
		/// This function loads the layout from a file. 
		/// Note : However, the nodes are not touched and remain intact.
		/// </summary>
		public void LoadFromBinary( Stream stream )
		{
			this.LoadHelper( stream, true );
		}

		/// <summary>
		/// This function loads the layout from a file. 
		/// Note : However, the nodes are not touched and remain intact.
		/// </summary>
		public void LoadFromBinary( String filename )
		{
			FileStream stream = new FileStream( filename,
				System.IO.FileMode.Open, System.IO.FileAccess.Read );

			try
			{
				this.LoadHelper( stream, true );
			}
			finally
			{
				stream.Close( );
			}
		}

		#endregion // LoadFromBinary	
	
		#region LoadFromXml

		/// <summary>
		/// This function loads the layout from an Xml stream. 
		/// Note : However, the nodes are not touched and remain intact.
		/// </summary>
		public void LoadFromXml( Stream stream )
		{
			this.LoadHelper( stream, false ); 
		}

		/// <summary>
		/// This function loads the layout from an Xml file. 
		/// Note : However, the nodes are not touched and remain intact.
		/// </summary>
		public void LoadFromXml( String filename )
		{				
			FileStream stream = new FileStream( filename,
				System.IO.FileMode.Open, System.IO.FileAccess.Read );

			try
			{
				this.LoadHelper( stream, false );
			}
			finally
			{
				stream.Close( );
			}
		}

		#endregion // LoadFromXml

		#region LoadHelper

		private void LoadHelper( Stream stream, bool loadAsBinary )
		{
            UltraTreeStreamer streamer = null;
			IFormatter formatter = null;

			// End edit before loading the layout.
			//
			if ( null != this.ActiveNode && this.ActiveNode.IsEditing )
				this.EndEdit( this.ActiveNode, false );

			try
			{
				this.isDeserializing = true;

				// deserialize the tree into a streamer
				//
				if ( loadAsBinary )
				{
					System.Runtime.Serialization.Formatters.Binary.BinaryFormatter tbinary = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
					tbinary.AssemblyFormat = FormatterAssemblyStyle.Simple;
					formatter = tbinary;
				}
				else
				{
					System.Runtime.Serialization.Formatters.Soap.SoapFormatter tsoap = new System.Runtime.Serialization.Formatters.Soap.SoapFormatter();
					tsoap.AssemblyFormat = FormatterAssemblyStyle.Simple;
					formatter = tsoap;
				}

				// A layout saved by an older version, particularly one serialized in binary,
				// cannot be deserialized; throw a detailed exception in that case.
				//
				formatter.Binder = new Infragistics.Win.UltraWinTree.Serialization.Binder( ); 
				
				try
				{
					streamer = formatter.Deserialize( stream ) as UltraTreeStreamer;
				}
				catch ( System.Exception e )
				{
					throw new ApplicationException( Infragistics.Shared.SR.GetString("LE_V2_Exception_42"), e );
				}

				// reset properties that will not be serialized.
				//
				this.selectedNodes = null;
				this.topNode = null;
				this.ActiveNode = null;

				if ( null != streamer )
				{
					// clear the node keys
					//
					if ( null != this.treeNodeKeys )
						this.treeNodeKeys.Clear( );

					// reset all the stuff to default state
					//
					this.Reset( false );

					// load the settings now
					this.InitializeFrom( streamer );
				}

				this.HookupDeserializedObjects();

				// lots of things could have changed, so dirty those flags on the uielements
				//
				this.VisibleNodesManager.IsDirty = true;
				this.ControlUIElement.DirtyChildElements( true );

				if ( this.DesignMode )
					this.NotifyDesignEnvironmentOfChange();
			}
			finally
			{
				this.isDeserializing = false;
			}
		}

		#endregion // LoadHelper

		#region Reset

		internal void Reset( bool resetImagelist )
		{
            this.ResetActiveNode();

			this.ResetBorderStyle();

			this.ResetHideSelection();
			
			if ( resetImagelist )
				this.ResetImageList();

			this.ResetLeftImagesSize();
			this.ResetRightImagesSize();
			this.ResetIndent();
			this.ResetNextNodeIndex();
			this.ResetNodeLevelOverrides();
			this.ResetOverride();
			this.ResetPathSeparator();
			this.ResetScrollable();
            
			this.ResetSelectionStrategyFilter();
			this.ResetShowLines();
			this.ResetShowRootLines();

			this.ResetScrollBarLook();

			this.ResetAllowKeyboardSearch();

			this.ResetAllowAutoDragScrolling();
			this.ResetAutoDragExpandDelay( );

			// Reset Appearance related stuff.
			//
			this.ResetAppearance(); // appearance
			this.ResetAppearances();
		}

		#endregion // Reset

		#region SaveAsBinary

		/// <summary>
		///  saves the layout to a stream. 
		/// Note : However, the nodes are not stored.
		/// </summary>
		public void SaveAsBinary( System.IO.Stream stream )
		{
			this.SaveHelper( stream, true );
		}


		/// <summary>
		/// Saves the layout to a file. 
		/// Note : However, the nodes are not stored.
		/// </summary>
		public void SaveAsBinary( String filename )
		{
			FileStream stream = new FileStream(filename, 
				System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write);
		
			try
			{
				SaveHelper( stream, true );
			}
			finally
			{
				stream.Close( );
			}
		}

		#endregion // SaveAsBinary

		#region SaveAsXml

		/// <summary>
		/// Saves the layout to an Xml stream. 
		/// Note : However, the nodes are not stored.
		/// </summary>
		public void SaveAsXml( System.IO.Stream stream )
		{
			this.SaveHelper( stream, false );
		}

		/// <summary>
		/// Saves the layout to an Xml file. 
		/// Note : However, the nodes are not stored.
		/// </summary>
		public void SaveAsXml( String filename )
		{
			FileStream stream = new FileStream(filename, 
				System.IO.FileMode.Create, System.IO.FileAccess.Write );

			try
			{
				this.SaveHelper( stream, false );
			}
			finally
			{
				stream.Close( );
			}
		}

		#endregion // SaveAsXml

		#region SaveHelper

		private void SaveHelper( System.IO.Stream stream, bool saveAsBinary )
		{
            UltraTreeStreamer streamer = new UltraTreeStreamer( this ); 
            
			// serialize the UltraTree
			StreamingContext context = new StreamingContext(
				StreamingContextStates.Persistence,
				streamer );
			
			if ( saveAsBinary )
			{
				System.Runtime.Serialization.Formatters.Binary.BinaryFormatter formatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter(null, context);
				formatter.AssemblyFormat = FormatterAssemblyStyle.Simple;

				// Wrap the serialization in a try-catch in case something goes wrong. For example,
				// a non-serializable object could be on some subobject held by the UltraTree
				//
				try
				{
					formatter.Serialize( stream, streamer );
				}
				catch ( System.Exception e )
				{
					throw new ApplicationException( Infragistics.Shared.SR.GetString("LE_V2_Exception_43"), e );
				}
			}
			else
			{
				System.Runtime.Serialization.Formatters.Soap.SoapFormatter formatter = new System.Runtime.Serialization.Formatters.Soap.SoapFormatter(null, context);
				formatter.AssemblyFormat = FormatterAssemblyStyle.Simple;

				// Wrap the serialization in a try-catch in case something goes wrong. For example,
				// a non-serializable object could be on some subobject held by the UltraTree
				//
				try
				{
					formatter.Serialize( stream, streamer );
				}
				catch ( System.Exception e )
				{
					throw new ApplicationException( Infragistics.Shared.SR.GetString("LE_V2_Exception_43"), e );
				}
			}
		}

		#endregion // SaveHelper

		#region CopySelectedNodes
		
		/// <summary>
		/// Copies the selected nodes to the clipboard.
		/// </summary>
		/// <returns>True if the copy operation succeeded and false otherwise. If an exception is thrown while copying, then this method throws an exception.</returns>
		/// <remarks>
		/// <seealso cref="CutSelectedNodes"/> <seealso cref="PasteNodes()"/>
		/// </remarks>
		public bool CopySelectedNodes( ) 
		{
			return this.CopySelectedNodesHelper( true, false );
		}

		private bool CopySelectedNodesHelper( bool allowExceptions, bool honorAllowCopy )
		{
			if ( null == this.selectedNodes || this.selectedNodes.Count < 1 )
				return false;

			ArrayList nodes = new ArrayList( 5 );
			for ( int i = 0; i < this.selectedNodes.Count; i++ )
			{
				if ( ! honorAllowCopy || this.selectedNodes[i].AllowCopyResolved )
					nodes.Add( this.selectedNodes[i] );
			}

			if ( 0 == nodes.Count )
				return false;

			SelectedNodesCollection nodesToCut = new SelectedNodesCollection( true );
			nodesToCut.AddNodes( nodes );
			nodesToCut.SortByPosition( );

			// Fire BeforeCopy event.
			BeforeCopyEventArgs e = new BeforeCopyEventArgs( nodesToCut );
			this.FireEvent( Infragistics.Win.UltraWinTree.TreeEventIds.BeforeCopy, e );
			if ( e.Cancel )
				return false;

			bool retVal = false;

			try
			{
				retVal = nodesToCut.CopyToClipboard( );
			}
			catch
			{
				if ( allowExceptions ) 
					throw;
			}

			this.FireEvent( TreeEventIds.AfterCopy, new AfterCopyEventArgs( nodesToCut ) );

			return retVal;
		}

		#endregion // CopySelectedNodes

		#region CutSelectedNodes

		/// <summary>
		/// Cuts the selected nodes to the clipboard.
		/// </summary>
		/// <returns>True if the cut operation succeeded and false otherwise. If an exception is thrown while cutting, then this method throws an exception.</returns>
		/// <remarks>
		/// <seealso cref="CopySelectedNodes"/> <seealso cref="PasteNodes()"/>
		/// </remarks>
		public bool CutSelectedNodes( ) 
		{
			return this.CutSelectedNodesHelper( true, false );
		}

		private bool CutSelectedNodesHelper( bool allowExceptions, bool honorAllowCut )
		{
			if ( null == this.selectedNodes || this.selectedNodes.Count < 1 )
				return false;

			ArrayList nodes = new ArrayList( 5 );
			for ( int i = 0; i < this.selectedNodes.Count; i++ )
			{
				if ( ! honorAllowCut || this.selectedNodes[i].AllowCutResolved )
					nodes.Add( this.selectedNodes[i] );
			}

			if ( 0 == nodes.Count )
				return false;

			SelectedNodesCollection nodesToCut = new SelectedNodesCollection( true );
			nodesToCut.AddNodes( nodes );
			nodesToCut.SortByPosition( );

			// Fire BeforeCut event.
			BeforeCutEventArgs e = new BeforeCutEventArgs( nodesToCut );
			this.FireEvent( Infragistics.Win.UltraWinTree.TreeEventIds.BeforeCut, e );
			if ( e.Cancel )
				return false;

			bool retVal = false;

			try
			{
				retVal = nodesToCut.CutToClipboard( );
			}
			catch
			{
				if ( allowExceptions ) 
					throw;
			}

			this.FireEvent( TreeEventIds.AfterCut, new AfterCutEventArgs( nodesToCut ) );

			return retVal;
		}

		#endregion // CutSelectedNodes

		#region PasteNodes

		/// <summary>
		/// Pastes the nodes from the clipboard.
		/// </summary>
		/// <returns>True if the paste operation succeeded and false otherwise. If an exception is thrown while cutting, then this method throws an exception.</returns>
		/// <remarks>
		/// <seealso cref="CutSelectedNodes"/> <seealso cref="CopySelectedNodes()"/>
		/// </remarks>
		public bool PasteNodes( )
		{
			return this.PasteNodes( this.ActiveNode );
		}

		/// <summary>
		/// Pastes the nodes from the clipboard.
		/// </summary>
		/// <param name="parentNode">UltraTree Node to paste the nodes to.</param>
		/// <returns>True if the paste operation succeeded and false otherwise. If an exception is thrown while cutting, then this method throws an exception.</returns>
		/// <remarks>
		/// <seealso cref="CutSelectedNodes"/> <seealso cref="CopySelectedNodes()"/>
		/// </remarks>
		public bool PasteNodes( UltraTreeNode parentNode )
		{
			return this.PasteNodes( parentNode, this.GetNodeCollectionNextIndex( parentNode ) );
		}

		private int GetNodeCollectionNextIndex( UltraTreeNode parentNode )
		{
			if ( null == parentNode )
				return this.Nodes.Count;

			if ( ! parentNode.HasNodes )
				return 0;

			return parentNode.Nodes.Count;
		}

		/// <summary>
		/// Pastes the nodes from the clipboard.
		/// </summary>
		/// <param name="parentNode">UltraTree Node to paste the nodes to.</param>
		/// <param name="index">Index of the node to insert the pasted nodes at.</param>
		/// <returns>True if the paste operation succeeded and false otherwise. If an exception is thrown while cutting, then this method throws an exception.</returns>
		/// <remarks>
		/// <seealso cref="CutSelectedNodes"/> <seealso cref="CopySelectedNodes()"/>
		/// </remarks>
		public bool PasteNodes( UltraTreeNode parentNode, int index )
		{
			if ( null != parentNode && parentNode.Control != this )
				throw new ArgumentException( Infragistics.Shared.SR.GetString("LE_V3_Exception_46") );

			SelectedNodesCollection pastedNodes = new SelectedNodesCollection( true );

			Exception exception = null;

			try
			{
				TreeNodesCollection sourceNodes = null;
				try
				{
					IDataObject clipboardData = Clipboard.GetDataObject( );
					if ( null != clipboardData )
					{
						if ( clipboardData.GetDataPresent( typeof( TreeNodesCollection) ) )
						{
							sourceNodes = clipboardData.GetData( typeof( TreeNodesCollection) ) as TreeNodesCollection;
							if ( null != sourceNodes )
							{
								pastedNodes.InternalAddRange( sourceNodes.All );
								pastedNodes.Tag = sourceNodes.Tag;
							}
						}
					}
				}
				catch ( Exception ex )
				{
					exception = ex;
					return false;
				}

				BeforePasteEventArgs before = new BeforePasteEventArgs( pastedNodes, parentNode, index );
				this.FireEvent( TreeEventIds.BeforePaste, before );
				if ( before.Cancel )
					return false;
				parentNode = before.ParentNode;
				index = before.Index;

				try
				{
					// If there are any nodes with keys in the nodes in the clipboard and the destination
					// collection already has such a node, then throw an exception so we don't paste those
					// nodes. Just call the ValidateChildKeysDontExist to validate and it'll throw an exception.
					//
					TreeNodesCollection.ValidateChildKeysDontExist( sourceNodes, this );

					TreeNodesCollection nodes;

					if ( null != parentNode )
						nodes = parentNode.Nodes;
					else
						nodes = this.Nodes;

					if ( null != sourceNodes )
						nodes.PasteNodes( index, sourceNodes.All );
				}
				catch ( Exception ex )
				{
					exception = ex;
					return false;
				}

				AfterPasteEventArgs e = new AfterPasteEventArgs( pastedNodes );
				this.FireEvent( TreeEventIds.AfterPaste, e );

				// If the user has not asked that we not select pasted nodes de-select all nodes
				// and select the pasted nodes.
				//
				if ( e.SelectPastedNodes )
					this.SelectNewSelection( pastedNodes );

				return true;
			}
			finally
			{
				if ( null != exception )
				{
					PasteErrorEventArgs pasteError = new PasteErrorEventArgs( pastedNodes, exception );
					this.FireEvent( TreeEventIds.PasteError, pasteError );

					if ( pasteError.DisplayErrorMessage )
					{
						string message = Infragistics.Shared.SR.GetString( "PasteErrorMessage", exception.Message );
						string caption = Infragistics.Shared.SR.GetString( "PasteErrorMessageCaption" );

						MessageBox.Show( this, message, caption, MessageBoxButtons.OK, MessageBoxIcon.Error );
					}
				}
			}
		}

		/// <summary>
		/// Pastes the nodes from the clipboard.
		/// </summary>
		/// <param name="relativeNode">UltraTree Node relative to which to paste the nodes.</param>
		/// <param name="relativePosition">Indicates whether the nodes should be pasted before or after the <paramref name="relativeNode"/>.</param>
		/// <returns>True if the paste operation succeeded and false otherwise. If an exception is thrown while cutting, then this method throws an exception.</returns>
		/// <remarks>
		/// <seealso cref="CutSelectedNodes"/> <seealso cref="CopySelectedNodes()"/>
		/// </remarks>
		public bool PasteNodes( UltraTreeNode relativeNode, NodePosition relativePosition )
		{
			if ( null == relativeNode )
				throw new ArgumentNullException( Infragistics.Shared.SR.GetString("LE_V3_Exception_47") );
			if ( relativeNode.Control != this )
				throw new ArgumentException( Infragistics.Shared.SR.GetString("LE_V3_Exception_48") );

			int index = -1;
			switch ( relativePosition )
			{
				case NodePosition.First: 
					index = 0;
					break;
				case NodePosition.Last: 
					index = this.GetNodeCollectionNextIndex( relativeNode.Parent );
					break;
				case NodePosition.Next: 
					index = relativeNode.Index + 1;
					break;
				case NodePosition.Previous: 
					index = relativeNode.Index;
					break;
			}

			return this.PasteNodes( relativeNode.Parent, index );
		}

		#endregion // PasteNodes

		#region RefreshMetrics

		/// <summary>
		/// Recalculates the rendering areas for all currently visible constituent items, and redraws the control.
		/// </summary>
		/// <remarks>
		/// <p class="body">The <b>RefreshMetrics</b> method recalculates the rendering areas for all currently visible constituent items (for example, image, button, column header), and redraws the control. Use this method to force the control to immediately recalculate the layout of control elements, and redraw the display.</p>
		/// </remarks>
		[EditorBrowsable(EditorBrowsableState.Never), Browsable(false)]
			public void RefreshMetrics( ) 
		{
			this.BumpMetricsVersion( );

			if ( null != this.UIElement )
				this.UIElement.DirtyChildElements( true );
		}

		#endregion // RefreshMetrics

		#endregion // Internal Methods

		#endregion // Methods


		#region UltraTreeEditorOwner

		internal class UltraTreeEditorOwner : EmbeddableEditorOwnerBase
		{
			#region UltraTreeEditorOwner

			private UltraTree tree; 

			internal UltraTreeEditorOwner( UltraTree tree )
			{
				this.tree = tree;
			}

			#endregion // UltraTreeEditorOwner

			#region GetNode

			private UltraTreeNode GetNode( object ownerContext )
			{
				if ( ownerContext is UltraTreeNode )
					return ownerContext as UltraTreeNode;
				if ( ownerContext is ToolTip )
					return this.tree.showingTipForNode;
				return null;
			}

			#endregion // GetNode

			#region Base Class Method Overrides

			#region DrawAsActive

			public override DefaultableBoolean DrawAsActive( object ownerContext )
			{
				UltraTreeNode node = ownerContext as UltraTreeNode;
				if ( null != node )
				{
					if ( node == this.tree.ActiveNode )
						return DefaultableBoolean.True;

					
					return DefaultableBoolean.False;

				}

				return base.DrawAsActive( ownerContext );
			}

			#endregion // DrawAsActive

			#region GetControl

			public override System.Windows.Forms.Control GetControl( object ownerContext )
			{
				return this.tree; 
			}

			#endregion // GetControl

			#region GetValue

			public override object GetValue( object ownerContext )
			{
				UltraTreeNode node = this.GetNode( ownerContext );

				if ( null != node )
				{
					if ( ownerContext is ToolTip )
						return node.Text;

					return node.TextToRender;
				}

				return string.Empty;
			}

			#endregion // GetValue
			
			#region IsEnabled

			public override bool IsEnabled( object ownerContext )
			{
				UltraTreeNode node = this.GetNode( ownerContext );

				return null == node || node.EnabledResolved;
			}

			#endregion // IsEnabled

			#region IsHotTrackingEnabled

			public override bool IsHotTrackingEnabled( object ownerContext )
			{
				UltraTreeNode node = ownerContext as UltraTreeNode;

				if ( null != node )
				{
					// Don't apply the hottracking to the edit for the non-active node since it's
					// going to be show a different value.
					if ( null != this.tree.ActiveNode && this.tree.ActiveNode != node && this.tree.ActiveNode.IsEditing )
						return false;

					return true;
				}

				return false;
			}

			#endregion // IsHotTrackingEnabled

			#region ResolveAppearance

			public override bool ResolveAppearance( object ownerContext,
				ref AppearanceData appearance,
				ref AppearancePropFlags requestedProps,
				EmbeddableEditorArea area,
				bool hotTracking,
				string customArea )
			{
				if ( EmbeddableEditorArea.Text == area || EmbeddableEditorArea.DisplayText == area )
				{
					bool isEditing = false;

					UltraTreeNode node = this.GetNode( ownerContext );

					if ( null == node )
						return false;

					isEditing = node.IsEditing;

					if ( isEditing )
						node.ResolveLabelEditAppearance( ref appearance, ref requestedProps );
					else
						node.ResolveAppearance( ref appearance, ref requestedProps );
					
					// turn off some propflags - since we don't want to resolve them from the node's editor
					// and doing so will apply the same resolution to the image, leading to drawing artifacts
					//
					appearance.Image = null;
					requestedProps &= ~AppearancePropFlags.Image;
                    requestedProps &= ~AppearancePropFlags.ThemedElementAlpha;
                    requestedProps &= ~AppearancePropFlags.ImageHAlign;
					requestedProps &= ~AppearancePropFlags.ImageVAlign;

					if ( ownerContext is ToolTip )
					{
						// We are not passing the hover appearance here but we are passing the normal
						// appearance and so we have to specify that underline and strikeout are
						// not set in the appearance flags. This is because the tooltip will use the
						// hover appearance as well and underline and strikeout properties may be
						// set resulting in the tooltip text being underlined and strikeout.
						//
						appearance.FontData.Underline = DefaultableBoolean.False;
						appearance.FontData.Strikeout = DefaultableBoolean.False;
						requestedProps &= ~(AppearancePropFlags.FontUnderline);
						requestedProps &= ~(AppearancePropFlags.FontStrikeout);
					}

					return true;
				}

				return base.ResolveAppearance( ownerContext, ref appearance, ref requestedProps, area, hotTracking, customArea );
			}

			#endregion // ResolveAppearance

			#region ShouldDrawFocus

			public override bool ShouldDrawFocus( object ownerContext )
			{
				UltraTreeNode node = ownerContext as UltraTreeNode;
				return null != node && node.IsActive;
			}

			#endregion // ShouldDrawFocus
			
			#region IsMultiLine

			public override bool IsMultiLine( object ownerContext )
			{
				UltraTreeNode node = ownerContext as UltraTreeNode;
				return null == node || node.MultilineResolved;
			}

			#endregion // IsMultiLine

			#region IsReadOnly

			public override bool IsReadOnly( object ownerContext )
			{
				return false;
			}

			#endregion // IsReadOnly

			#region GetBorderStyle

			public override bool GetBorderStyle( object ownerContext, out UIElementBorderStyle borderStyle )
			{
				UltraTreeNode node = ownerContext as UltraTreeNode;
				if ( null == node || ! node.IsEditing )
				{
					borderStyle = UIElementBorderStyle.None;
					return true;
				}

				borderStyle = UIElementBorderStyle.Solid;
				return true;
			}

			#endregion // GetBorderStyle
			
			#region GetEditorContext

			public override object GetEditorContext( object ownerContext )
			{
				UltraTreeNode node = this.GetNode( ownerContext );

				if ( null != node )
					return node.EditorContext;

				return null;
			}

			#endregion // GetEditorContext

			#region GetExternalContext

			public override object GetExternalContext( object ownerContext )
			{
				return this.GetNode( ownerContext );
			}

			#endregion // GetExternalContext

			#region GetMaskInfo

			public override bool GetMaskInfo( object ownerContext,
				out string mask,
				out Infragistics.Win.UltraWinMaskedEdit.MaskMode dataMode,
				out Infragistics.Win.UltraWinMaskedEdit.MaskMode displayMode,
				out Infragistics.Win.UltraWinMaskedEdit.MaskMode clipMode )
			{
				bool retVal = base.GetMaskInfo( ownerContext, out mask, out dataMode, out displayMode, out clipMode );

				UltraTreeNode node = this.GetNode( ownerContext );

				// Prompt characters are only displayed while the node is in edit mode.
				// 
				// ------------------------------------------------
				if ( null != node && ! node.IsEditing )
				{
					switch ( displayMode )
					{
						case Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludePromptChars:
						case Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeBoth:
							displayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
							break;
					}
				}
				// ------------------------------------------------

				return retVal;
			}

			#endregion // GetMaskInfo

			#region EnterEditModeOnClick

			public override bool EnterEditModeOnClick( object ownerContext )
			{
				return false;
			}

			#endregion // EnterEditModeOnClick

			#region OnLeaveEditor

			public override void OnLeaveEditor( EmbeddableEditorBase editor )
			{
				if ( this.tree.InEndEdit )
					return;

				UltraTreeNode node = this.tree.ActiveNode;
				if ( null != node && node.IsEditing && editor == node.EditorResolved )
				{
					this.tree.EndEdit( node, false );
				}
			}

			#endregion // OnLeaveEditor

			#region OnEditorLostFocus
			public override void OnEditorLostFocus(EmbeddableEditorBase editor)
			{
				if ( this.tree.InEndEdit )
					return;

				UltraTreeNode node = this.tree.ActiveNode;
				if (null != node && node.IsEditing && editor == node.EditorResolved)
				{
					bool stayInEditMode = true;

					try
					{
						stayInEditMode = Utilities.IsActiveFormRelated( this.tree );
					}
					catch { }
					
					if ( ! stayInEditMode )
					{
						this.tree.EndEdit(node, false);
					}
				}
			}
			#endregion //OnEditorLostFocus

			#region OnEditorBeforeEnterEditMode

			protected override bool OnEditorBeforeEnterEditMode( EmbeddableEditorBase editor, EmbeddableUIElementBase element )
			{
				if ( ! this.tree.InBeginEdit )
				{
					TreeNodeUIElement nodeUIElem = element.GetAncestor( typeof( TreeNodeUIElement ) ) as TreeNodeUIElement;
					if ( null != nodeUIElem )
					{
						UltraTreeNode node = nodeUIElem.Node;
						if ( null != node && node.Control == this.tree )
							return this.tree.BeginEdit( nodeUIElem.Node, true, false );
					}
				}

				return true;
			}

			#endregion // OnEditorBeforeEnterEditMode

			#region OnEditorMouseDown

			public override void OnEditorMouseDown( EmbeddableUIElementBase embeddableElem, EmbeddableMouseDownEventArgs e )
			{
				e.EatMessage = false;
				e.NotifyParentElement = true;

				if ( null != embeddableElem )
				{
					UltraTreeNode node = embeddableElem.OwnerContext as UltraTreeNode;
					if ( e.IsButton && null != node )
					{
						this.tree.BeginEdit( node );
						e.NotifyParentElement = false;
					}
				}
			}

			#endregion // OnEditorMouseDown

			#region OnEditorMouseUp

			public override void OnEditorMouseUp( EmbeddableUIElementBase embeddableElem, EmbeddableMouseEventArgs e )
			{
				if ( null == embeddableElem )
					return;
			}

			#endregion // OnEditorMouseUp
			
			#region SetEditorContext

			public override void SetEditorContext( object ownerContext, object editorContext )
			{
				UltraTreeNode node = this.GetNode( ownerContext );

				if ( null != node )
					node.EditorContext = editorContext;
			}

			#endregion // SetEditorContext

			#region ShowHotkeyPrefix

			public override bool ShowHotkeyPrefix( object ownerContext )
			{
				return false;
			}

			#endregion // ShowHotkeyPrefix

			#region WrapText

			public override bool WrapText( object ownerContext )
			{
				UltraTreeNode node = ownerContext as UltraTreeNode;
				return null == node || node.MultilineResolved;
			}

			#endregion // WrapText

			#region UseDefaultEditorCursor

			public override bool UseDefaultEditorCursor( object ownerContext )
			{
				return false;
			}

			#endregion // UseDefaultEditorCursor

			#endregion // Base Class Method Overrides

			#region Base Class Overridden Property Implementations

			#region DesignMode

			public override bool DesignMode
			{
				get
				{
                    return this.tree.IsDesignMode; 
				}
			}

			#endregion // DesignMode
			
			#region GetEditor
			
			public override EmbeddableEditorBase GetEditor( object ownerContext )
			{
				UltraTreeNode node = this.GetNode( ownerContext );

				if ( null != node )
					return node.EditorResolved;

				return this.tree.EditorResolved;
			}

			#endregion // GetEditor

			#region GetEditorElement

			public override EmbeddableUIElementBase GetEditorElement( object ownerContext )
			{
				UIElement element = null;

				UltraTreeNode node = this.GetNode( ownerContext );

				if ( null != node )
					element = node.UIElement;

				if ( null == element )
					return null;

				return element.GetDescendant( typeof( EmbeddableUIElementBase ) ) as EmbeddableUIElementBase;
			}

			#endregion // GetEditorElement
			
			#endregion // Base Class Overridden Property Implementations
		}

		#endregion // UltraTreeEditorOwner
	}


	#endregion //UltraTree Class
}
