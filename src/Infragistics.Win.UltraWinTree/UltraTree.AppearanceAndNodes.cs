#region Using directives

using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Collections;
using System.Drawing;
using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Shared.Serialization;
using Design = Infragistics.Win.UltraWinTree.Design;
using TreeSerializationBinder = Infragistics.Win.UltraWinTree.Serialization.Binder;
using TreeSerialization = Infragistics.Win.UltraWinTree.Serialization;
using Infragistics.Win.Design;
using Infragistics.Win.UltraWinTree;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using Infragistics.Win.UltraWinScrollBar;

#endregion Using directives


namespace Infragistics.Win.UltraWinTree
{
	/// <summary>
	/// A tree-based control that displays data in a hierarchical structure. The root nodes can be either displayed or hidden based on the RootNodesDisplayStyle property.
	/// </summary>
	public partial class UltraTree : UltraControlBase, IUltraLicensedComponent, ISelectionManager, ISupportInitialize, IScrollableControl, ISilentTextBoxOwner, IImageListProvider
	{
		/// <summary>
		/// Invoked when a propChange notification is received from a subobject. Must be
		/// supressed by the derived control.
		/// </summary>
		/// <remarks>
		/// <p  class="body">The IProperyChangeInfo objects maintain a trace back chain, so it is
		/// possible to obtain the original notification object that occurred in
		/// the chain of child objects and have the option to consume it. If the
		/// message is not consumed then a new PropChangeInfo will be forwarded to the
		/// parent. In addition to the new PropChangedInfo all child objects are
		/// given the chance to handle the notification.</p>
		/// </remarks>
		/// <param name="propChangeInfo">PropChangeInfo object that encapsulates
		/// all notifications relating to a given change on a sub object. In addition
		/// to the original PropChangedInfo all the parents in the chain are given
		/// the chance to affect the notification.</param>
		protected void OnSubObjectPropChanged( PropChangeInfo propChangeInfo )
		{
			// Notifications that arrive during BeginInit/EndInit are dropped entirely, so nothing
			// is re-sorted, re-measured or forwarded while the designer is loading property
			// values.
			if ( this.initializing )
				return;

			// If the triggering propId is some property id that affects the node sizing then
			// bump the metrics version.
			//
			if ( propChangeInfo.PropId is PropertyIds )
			{
				// The cast is guarded by the "is PropertyIds" test above, so prop ids from other
				// enumerations fall through to the source checks below without being measured.
				PropertyIds propId = (PropertyIds)propChangeInfo.PropId;

				switch ( propId )
				{
					case PropertyIds.ItemHeight:
					case PropertyIds.ActiveNodeAppearance:
					case PropertyIds.ExpandedNodeAppearance:
					case PropertyIds.HotTrackingNodeAppearance:
					case PropertyIds.NodeAppearance:
					case PropertyIds.SelectedNodeAppearance:
					case PropertyIds.BorderStyleNode:
					case PropertyIds.LeftImages:
					case PropertyIds.NodeStyle:
					case PropertyIds.ReserveCheckBoxSpace:
					case PropertyIds.ReserveImageSpace:
					case PropertyIds.ImageSize:
					case PropertyIds.ShowExpansionIndicator:
					case PropertyIds.Editor:
					case PropertyIds.MaxLabelWidth:
					case PropertyIds.MaxLabelHeight:
					case PropertyIds.Multiline:
					case PropertyIds.UseEditor:
					case PropertyIds.ShowEditorButtons:
						// SSP 8/16/03 UWT2379
						// Reset the metrics as well.
						//
						// ----------------------------------------------------------------
						this.BumpMetricsVersion( );
						// ----------------------------------------------------------------
						break;
                        
					// These are not required to be handled for this windows tree control
					// but hooked them up anyway.
					//
					case PropertyIds.SortComparer:
					// Sort and SortComparer changes re-sort the whole tree here.
					// OnSortCriteriaChanged does nothing unless SortResolved is Ascending or
					// Descending.
					case PropertyIds.Sort:
						this.OnSortCriteriaChanged( );
						break;

					// MBS 4/6/05 - NAS 5.2 Row Layout
					// If the combined multicell image sizes changed, be sure to re-verify
					// the sizes.
					case PropertyIds.RightImages:
						// RightImages only bumps the metrics version. It is not in the list above
						// because it is handled as its own case here.
						this.BumpMetricsVersion();
						break;
                }
			}
                    
			// Notifications from the Override object
			//
			if ( propChangeInfo.Source == this.overrideObj )
			{
				// Once a notification is matched to its source it is forwarded under a single
				// parent prop id and the method returns. The order of these checks decides which
				// id wins when more than one could match.
				this.NotifyPropChange( (PropertyIds)PropertyIds.Override, propChangeInfo );
				return;
			}

			// Notifications from the Appearance object
			//
			if ( null != this.appearanceHolder && this.appearanceHolder.HasAppearance &&
				propChangeInfo.Source == this.appearanceHolder.RootAppearance )
			{
				// The holder is checked for null and HasAppearance first so that reading
				// RootAppearance never forces an appearance into existence just to compare it.
				this.NotifyPropChange( (PropertyIds)PropertyIds.Appearance, propChangeInfo );
				return;
			}
			// ---------------------------------------------------------------------------

			#region Appearance Collection

			if ( propChangeInfo.Source == this.appearances )
			{
				// Make the appearances changes notify with Appearances prop id.
				//
				this.NotifyPropChange( PropertyIds.Appearances, propChangeInfo );
				return;
			}

			#endregion // Appearance Collection

			#region Nodes

			else if ( propChangeInfo.Source == this.nodes )
			{
				// Notifications from the Nodes collection
				//
				this.NotifyPropChange( (PropertyIds)PropertyIds.Nodes, propChangeInfo );
				return;
			}

			#endregion Nodes

			#region NodeLevelOverrides

			else if ( propChangeInfo.Source == this.nodeLevelOverrides )
			{
				// Only the innermost trigger that came from an Override object is inspected.
				// Notifications from the collection itself, with no Override trigger, are only
				// forwarded.
				PropChangeInfo pci = propChangeInfo.Trigger;
				if ( null != pci && pci.Source is Override )
				{
					// This cast assumes any Override raises PropertyIds. A trigger carrying
					// another enumeration would throw InvalidCastException here.
					PropertyIds pid = (PropertyIds)pci.PropId;
					switch ( pid )
					{
						case PropertyIds.ItemHeight:
						case PropertyIds.ActiveNodeAppearance:
						case PropertyIds.ExpandedNodeAppearance:
						case PropertyIds.HotTrackingNodeAppearance:
						case PropertyIds.NodeAppearance:
						case PropertyIds.SelectedNodeAppearance:
						case PropertyIds.BorderStyleNode:
						case PropertyIds.NodeStyle:
						case PropertyIds.ReserveCheckBoxSpace:
						case PropertyIds.ReserveImageSpace:
						// SSP 8/10/03 UWT2768 - Row Layout Functionality
						// Added ImageSize property.
						// 
						case PropertyIds.ImageSize:
						case PropertyIds.ShowExpansionIndicator:
						case PropertyIds.Editor:
						case PropertyIds.MaxLabelWidth:
						case PropertyIds.MaxLabelHeight:
						case PropertyIds.Multiline:
						case PropertyIds.UseEditor:
						case PropertyIds.ShowEditorButtons:
							// SSP 8/16/03 UWT2379
							// Reset the metrics as well.
							//
							// ----------------------------------------------------------------
							this.BumpMetricsVersion( );
							// ----------------------------------------------------------------
							((UIElement)this.UIElement).DirtyChildElements( );
							// Unlike the tree-level case above, a per-level change also dirties
							// the child elements, because the level's nodes must be re-laid out
							// and not just re-measured.
							break;
                        
						// SSP 6/30/05 BR04338
						// Need to re-sort the children when the comparer is set.
						// 
						case PropertyIds.SortComparer:
						case PropertyIds.Sort:
							// SSP 5/24/06 BR12726
							// We should call OnSortCriteriaChanged only if the Nodes collection is
							// not empty. Otherwise this will cause an stack overflow in cases when we
							// resolve the sorting within RefreshNodesSort function (below) and then
							// it calls OnSubObjectPropChanged.
							// 
							if ( null != this.nodes && this.nodes.Count > 0 )
								this.OnSortCriteriaChanged( );

							// The Count guard stops a recursion. RefreshNodesSort can resolve
							// sorting, and that can raise a notification back into this method, so
							// re-sorting an empty root collection would loop until the stack
							// overflows.
							break;
					}
				}

				// Forwarded after any metrics or sort work above, so listeners of
				// NodeLevelOverrides see the already updated state.
				this.NotifyPropChange( (PropertyIds)PropertyIds.NodeLevelOverrides, propChangeInfo );
				return;
			}

			#endregion NodeLevelOverrides

            // SSP 10/2/02 UWT604 UWT566
			// "ScrollBarLook" property notifications were overriden by the one below. Hence
			// put in an if block to make this fix.
			// 
			if ( propChangeInfo.Source == this.scrollbarLook )
			{
				// Checked separately from the sources above; otherwise a scrollbar look change
				// would go unforwarded.
				this.NotifyPropChange( PropertyIds.ScrollBarLook, propChangeInfo );
				return;
			}
		}

		#region OnPropertyChanged

		// SSP 8/7/03 UWT2766
		// Overrode OnPropertyChanged method. We simply need to mark the element as dirty as with
		// hardly any exceptions, the element needs to be re-created in response to property
		// changes.
		//
		/// <summary>
		/// OnPropertyChanged.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnPropertyChanged( PropertyChangedEventArgs e )
		{
			// Before the handle exists, or while initializing, no element state is touched. The
			// change still reaches the base class and its listeners.
			if ( this.Created && ! this.initializing )
			{
				if ( e.ChangeInfo.Source == this 
					// SSP 11/7/05 BR07129
					// Added an overload of the base's OnPropertyChanged which takes in
					// PropertyIds enumeration.
					// 
					&& e.ChangeInfo.PropId is PropertyIds )
				{
					// Only changes raised by the control itself with a PropertyIds id reach this
					// switch. Changes from sub-objects, or with other id types, take the else
					// branch and just dirty the children.
					PropertyIds propId = (PropertyIds)e.ChangeInfo.PropId;					
										
					// These are the ones that refresh sizes of non-visible managers. Any other prop
					// ids that cause this need to be added here.
					//
					switch ( propId )
					{
						case PropertyIds.ActiveNodeAppearance:
						case PropertyIds.ExpandedNodeAppearance:
						case PropertyIds.HotTrackingNodeAppearance:
						case PropertyIds.NodeAppearance:
						case PropertyIds.SelectedNodeAppearance:
						case PropertyIds.Appearance:
							// Bump the metrics version for the appearance properties that
							// affect the metrics so the manager gets resynchronized.
							//
							PropChangeInfo propTrigger = e.ChangeInfo.Trigger;
							// Only some appearance sub-properties bump the metrics version. Any
							// other appearance change only dirties the visible nodes manager and
							// the elements.
							if ( null != propTrigger && propTrigger.PropId is AppearancePropIds )
							{
								AppearancePropIds appPropId = (AppearancePropIds)propTrigger.PropId;
								switch ( appPropId )
								{
									case (AppearancePropIds)4:
									case (AppearancePropIds)7:
									case (AppearancePropIds)9:
										this.BumpMetricsVersion( );
										break;
								}
							}
							// ---------------------------------------------------------------------------

							this.VisibleNodesManager.IsDirty = true;

							// SSP 5/25/05 - NAS 5.2 Cell Spacing
							// 
							((UIElement)this.UIElement).DirtyChildElements( true );
							break;

						// AS 6/6/05 BR04231
						// LabelEdit is used in the UI.
						//
						case PropertyIds.LabelEdit:

						// SSP 7/2/03 UWT2398
						// PathSeparator property changes shouldn't affect the metrics of the
						// nodes.
						//
						case PropertyIds.PathSeparator:
							// LabelEdit and PathSeparator deliberately do no layout work, because
							// neither changes node size or placement.
							break;

						// TopNode changes need no dirtying here, since scrolling code that sets
						// TopNode updates the scroll position itself.
						case PropertyIds.TopNode:
							break;

						// SSP 7/2/03 UWT2335
						// HideSelection property affects the appearance. Refresh the control
						// when it changes.
						//
						case PropertyIds.HideSelection:
							((UIElement)this.UIElement).Invalidate( );
							break;

						// SSP 6/24/05 - NAS 5.3 Scrollbar Look
						// 
						// ------------------------------------------------------------
						case PropertyIds.BorderStyle:
						// Any property not listed falls back to a full refresh of visible nodes
						// and child elements. A new property only needs its own case if it can
						// skip that work.
						default:
							this.VisibleNodesManager.IsDirty = true;
							// SSP 5/25/05 - NAS 5.2 Cell Spacing
							// 
							((UIElement)this.UIElement).DirtyChildElements( true );
							break;
						// ------------------------------------------------------------
					}
				}
				else
				{
					((UIElement)this.UIElement).DirtyChildElements( true );
				}
			}

			// The base is always called, even while initializing or before the handle exists, so
			// PropertyChanged listeners are never skipped.
			base.OnPropertyChanged( e );
		}

		#endregion // OnPropertyChanged

		/// <summary>
		/// The scroll state is reset after re-sorting because the old scroll position pointed into
		/// the old node order: TopNode moves to the first root node, and the active node is
		/// scrolled back into view.
		/// </summary>
		private void OnSortCriteriaChanged( )
		{
			if ( SortType.Ascending == this.SortResolved || SortType.Descending == this.SortResolved )
			{
				// Just touch this property to ensure its been resolved. 
				// 
				int valOrigin = this.VScrollOriginOffSet;

				// Recursive, so every level under the root collection is re-sorted, not just the
				// root nodes.
				this.RefreshNodesSort( this.Nodes, true );

				// Reset the top node
				//
				if ( this.Nodes.Count > 0 )
					this.TopNode = this.Nodes[0];

				// Reset the scoll-pos.
				//
				if ( !this.AllVisibleNodesAreInView && null != this.ActiveNode )
				{
					// The vertical scroll is zeroed first so that ScrollNodeIntoView looks for the
					// node from the top of the newly sorted list.
					this.ScrollbarControl.VerticalScroll.Value = 0;
					this.ScrollNodeIntoView( this.ActiveNode, false );
				}

				// Dirty the element
				//
				((UIElement)this.UIElement).DirtyChildElements( true );
			}
		}

		#region RefreshSort
		
		/// <summary>
		/// Refreshes sort of the nodes in the control from the root nodes.
		/// </summary>
		public void RefreshSort( )
		{
			this.RefreshSort( this.Nodes, true );
		}

		/// <summary>
		/// Refresh sort from the specified nodes collection down to all its leaf nodes.
		/// </summary>
		/// <param name="nodes">Specifies the nodes collection to re-sort.</param>
		public void RefreshSort( TreeNodesCollection nodes )
		{
			this.RefreshSort( nodes, true );
		}

		/// <summary>
		/// Re-sorts the specified nodes collection. If the recursive parameter is set to true then the nodes are resorted all the way to the leaf nodes.
		/// </summary>
		/// <param name="nodes">Specifies the nodes collection to re-sort.</param>
		/// <param name="recursive">Specifies whether to re-sort all the nodes including the child nodes.</param>
		public void RefreshSort( TreeNodesCollection nodes, bool recursive )
		{
			this.RefreshNodesSort( nodes, recursive );
		}

		/// <summary>
		/// Refreshes sort of the nodes at the specified level.
		/// </summary>
		/// <param name="level">Specifies the level for which to re-sort.</param>
		public void RefreshSort( int level )
		{
			this.RefreshNodesSort( this.Nodes, level );

			// The root collection's Control can be null in principle, so the element is only
			// dirtied when both links exist.
			if ( null != this.nodes.Control &&
				null != this.nodes.Control.UIElement )
				this.nodes.Control.UIElement.DirtyChildElements( true );
		}

		/// <summary>
		/// Collections whose SortResolved is None keep their order but are still descended into, so
		/// sorted grandchildren under an unsorted parent are re-sorted anyway.
		/// </summary>
		private void RefreshNodesSort( TreeNodesCollection nodes, bool recursive )
		{
			if ( nodes.SortResolved != SortType.None )
				nodes.ApplySort( );

			if ( !recursive )
			{
				// In the non-recursive path this dereferences nodes.Control.UIElement without the
				// null checks used at the end of the method, so it assumes the collection is
				// attached to a control.
				nodes.Control.UIElement.DirtyChildElements( true );
				return;
			}

			for ( int i = 0; i < nodes.Count; i++ )
			{
				if ( nodes[i].HasNodes )
					this.RefreshNodesSort( nodes[i].Nodes, recursive );
			}

			if ( null != nodes.Control && null != nodes.Control.UIElement )
				nodes.Control.UIElement.DirtyChildElements( true );
		}

		/// <summary>
		/// Every node in a collection shares one level, so nodes[0].Level stands for the whole
		/// collection. The walk still goes below the target level, though it finds nothing more to
		/// sort there.
		/// </summary>
		private void RefreshNodesSort( TreeNodesCollection nodes, int level )
		{
			// If the child nodes collection is empty return without doing anything
			if ( 0 == nodes.Count )
				return;

			// If the nodes at this level match the one that we're looking for
			// then re-sort it
			if ( nodes[0].Level == level && nodes.SortResolved != SortType.None )
				nodes.ApplySort( );

			for ( int i = 0; i < nodes.Count; i++ )
			{
				if ( nodes[i].HasNodes )
					this.RefreshNodesSort( nodes[i].Nodes, level );
			}
		}
		#endregion RefreshSort

		#region OnPaint
	
		/// <summary>
		/// Raises the Paint event
		/// </summary>
		protected override void OnPaint(PaintEventArgs pe)
		{
			base.OnPaint (pe);
		}

		#endregion OnPaint

		#region ControlUIElement

		// SSP 5/17/06 BR12605
		// 
		/// <summary>
		/// Returns the UIElement. This is an override of ControlUIElementBase which returns the main UIElement.
		/// </summary>
		protected override ControlUIElementBase ControlUIElement
		{
			get
			{
				return this.UIElement;
			}
		}

		#endregion // ControlUIElement

		#region UI Props

		#region UIElement

		/// <summary>
		/// Returns the main UIElement
		/// </summary>
		[ Browsable( false ), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public UltraTreeUIElement UIElement
		{
			get
			{
				// The element is created lazily on first access. Code that reads the "element"
				// field directly, such as SetActiveNode, relies on this getter having run first.
				if ( null == this.element )
					this.element = new UltraTreeUIElement( this );

				return this.element;
			}
		}

		#endregion UIElement

		#region BorderStyle Property

		// SSP 3/12/02 UWT54
		// Added BorderStyle property.
		//

		/// <summary>
		/// Specifies the border style for UltraTree.
		/// </summary>
		[ LocalizedDescription("LD_Ultratree_P_BorderStyle")]
		[ LocalizedCategory("LC_Appearance") ]
		public UIElementBorderStyle BorderStyle
		{
			get
			{
				return this.borderStyle;
			}

			set
			{
				if ( value != this.borderStyle )
				{
					// Verify the value
					//
					if ( !Enum.IsDefined( typeof(UIElementBorderStyle), value ) )
						throw new ArgumentException( SR.GetString("LE_ArgumentException_20") );

					this.borderStyle = value;
                   	
					// Refresh runs before the notification, so the new border is repainted even
					// while OnPropertyChanged skips work during initialization.
					this.Refresh( );

					this.NotifyPropChange( PropertyIds.BorderStyle );
				}
			}
		}

		// SSP 1/25/02 UWT48
		// Added ShouldSerialize method for BorderStyle property.
		//
		/// <summary>
		/// Indicates if the BorderStyle property is not the default value (UIElementBorderStyle.Default).
		/// </summary>
		/// <returns>true if property is not set to the default value.</returns>
		protected bool ShouldSerializeBorderStyle( )
		{
			return UIElementBorderStyle.Default != this.borderStyle;
		}

		/// <summary>
		/// Resets the BorderStyle property.
		/// </summary>
		[ EditorBrowsableAttribute(EditorBrowsableState.Advanced) ]
		public void ResetBorderStyle( )
		{		
			this.BorderStyle = UIElementBorderStyle.Default;
		}

		#endregion BorderStyle

		#endregion UI Props

		#region BackColor and ForeColor properties should not be used

		/// <summary>
		/// Not supported on UltraTree control.
		/// </summary>
		[ Browsable(false), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ), EditorBrowsable( EditorBrowsableState.Never ) ]
		public new System.Drawing.Color BackColor
		{
			get
			{
				return System.Drawing.Color.Empty;
			}
			set
			{
				throw new System.NotSupportedException( SR.GetString("LE_NotSupportedException_21") );
			}
		}

		/// <summary>
		/// Not supported on UltraTree control.
		/// </summary>
		[ Browsable(false), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ), EditorBrowsable( EditorBrowsableState.Never ) ]
		public new System.Drawing.Color ForeColor
		{
			get
			{
				return System.Drawing.Color.Empty;
			}
			set
			{
				throw new System.NotSupportedException( SR.GetString("LE_NotSupportedException_22") );
			}
		}

		/// <summary>
		/// Not supported on UltraTree control.
		/// </summary>
		[ Browsable(false), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ), EditorBrowsable( EditorBrowsableState.Never ) ]
		public new string Text
		{
			get
			{
				return "";
			}
			set
			{
				throw new System.NotSupportedException( SR.GetString("LE_NotSupportedException_23") );
			}
		}
		
		/// <summary>
		/// Not supported on UltraTree control.
		/// </summary>
		[ Browsable(false), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )  , EditorBrowsable( EditorBrowsableState.Never )]
		public new Cursor Cursor
		{
			get
			{
				return null;
			}
			set
			{
				throw new System.NotSupportedException( SR.GetString("LE_NotSupportedException_24") );
			}
		}

		/// <summary>
		/// Overrides the rows element property to hide from design/intellisense
		/// </summary>
		[ Browsable(false) ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		public override Image BackgroundImage
		{
			get
			{
				return base.BackgroundImage;
			}
			set
			{
				base.BackgroundImage = value;
			}
		}



		#endregion BackColor and ForeColor properties should not be used

		#region Size
	
		/// <summary>
		/// When creating a new control using code, this property provides default height and width.
		/// </summary>
		[ Browsable(false), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ), EditorBrowsable( EditorBrowsableState.Never ) ]
		protected override System.Drawing.Size DefaultSize
		{
			get
			{
				// 121 by 97 pixels is the size a new control gets when created in code or dropped
				// on a form without an explicit size.
				return new System.Drawing.Size( 121, 97 );
			}
		}

		#endregion Size

		#region Appearance Related Methods 

		#region Appearance property

		/// <summary>
		/// The <b>Appearance</b> object associated with the tree.
		/// </summary>
		/// <remarks>
		/// <p>Idealy you would store your Appearance object(s) in the <b>Appearances</b> collection and 
		/// associate them with your tree via the Nodes's <b>Appearance</b> property; however, if you only 
		/// require a single appearance for a given tree, you can take advantage of this single Appearance 
		/// property to add one dedicated <b>Appearance</b> object. </p>
		/// <p>See <see cref="Infragistics.Win.AppearanceBase"/> help topic for more information on what 
		/// determines resolved Appearance values. </p>
		/// <p><b>Note: </b> Only the Appearance object accessed via this property (<b>Appearance</b>) is 
		/// serialized into code.</p>
		/// </remarks>
		/// <seealso cref="Appearances"/> <seealso cref="Infragistics.Win.AppearanceBase"/> <seealso cref="Infragistics.Win.Appearance"/> 
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		[ LocalizedDescription("LD_UltraTree_P_Appearance") ]
		[ LocalizedCategory("LC_Appearance") ]
		public AppearanceBase Appearance
		{
			get
			{
				if ( null == this.appearanceHolder )
				{
					this.appearanceHolder = new AppearanceHolder( );				
					
					// Hook into the prop change notifications of the appearance holder
					//
					this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				// Set the appearance collection on the holder
				//
				this.appearanceHolder.Collection = this.Appearances;

				return this.appearanceHolder.Appearance;
			}

			set
			{
				// A null value never takes this early exit, so assigning null always reaches the
				// holder and always raises a notification.
				if ( null != value && this.appearanceHolder != null && this.appearanceHolder.HasAppearance && value == this.appearanceHolder.Appearance )
					return;
				
				// Create a new holder if we don't have one already
				//
				if ( null == this.appearanceHolder )
				{
					this.appearanceHolder = new AppearanceHolder( );				

					// Hook into the prop change notifications of the appearance holder
					//
					this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}


				// Set the appearance collection on the holder
				//
				this.appearanceHolder.Collection = this.Appearances;

				// SSP 5/18/05 BR02642
				//
				this.appearanceHolder.Appearance = value;
				
				// Notify of the change
				//
				this.NotifyPropChange( (PropertyIds)PropertyIds.Appearance );
			}
		}

		#endregion Appearance property

		#region  Appearances Property

		// SSP 2/12/02
		// Changed the designer serialization visibility to content to indicate that it must be
		// deserialized as an AppearancesCollection, and not an IList.
		//
		/// <summary>
		/// Provides access to the AppearancesCollection object
		/// </summary>
		/// <remarks>
		/// <p>Using Appearance objects from the Appearances collection gives you greater flexibility in that each Appearance object
		/// is stored in an object heirarchy that allows you to define one Appearance value at a higher level (background color for Bands at the Grid level) 
		/// and then override this color (by specifying a background color) at a lower level (background color for Column(s) under the Band) without
		/// having to specify a background color value at the lowest level (at the Cells level). </p>
		/// <p>See <see cref="Infragistics.Win.AppearanceBase"/> help topic for more information on what
		/// determines resolved Appearance values. </p>
		/// </remarks>
		/// <seealso cref="Appearance"/> <seealso cref="Infragistics.Win.AppearanceBase"/> <seealso cref="Infragistics.Win.AppearancesCollection"/> <seealso cref="Infragistics.Win.Appearance"/> 		
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Content ) ]
		[ LocalizedDescription("LD_UltraTree_P_Appearances") ]
		[ LocalizedCategory("LC_Appearance") ]
		public AppearancesCollection Appearances
		{
			get
			{
				// Lazily create the Appearance collection if not already present.
				//
				if ( null == this.appearances )
				{
					// The control passes itself as the image list provider, so image indices in
					// these appearances resolve against this tree's ImageList.
					this.appearances = new AppearancesCollection( (IImageListProvider)this );

					// monitor all subobject proper change notifications & 
					// hook into collection's ListChanged event
					//
					this.appearances.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.appearances;
			}
		}

		#endregion  Appearances Property

		#region HasAppearance Property

		/// <summary>
		/// Indicates if an AppearanceObject was instantiated via the Appearance property
		/// </summary>
		/// <remarks>
		/// <p>Using Appearance objects from the Appearances collection gives you greater flexibility in that each Appearance object
		/// is stored in an object heirarchy that allows you to define one Appearance value at a higher level (background color for Bands at the Grid level) 
		/// and then override this color (by specifying a background color) at a lower level (background color for Column(s) under the Band) without
		/// having to specify a background color value at the lowest level (at the Cells level). </p>
		/// <p>See <see cref="Infragistics.Win.AppearanceBase"/> help topic for more information on what
		/// determines resolved Appearance values. </p>
		/// </remarks>		
		/// <seealso cref="Appearance"/> <seealso cref="Appearances"/> <seealso cref="Infragistics.Win.AppearanceBase"/> <seealso cref="Infragistics.Win.Appearance"/> 
		[ Browsable(false), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public bool HasAppearance
		{
			get
			{
				return null != this.appearanceHolder && this.appearanceHolder.HasAppearance;
			}
		}

		#endregion HasAppearance Property

		#region ShouldSerializeAppearance / ResetAppearance
		/// <summary>
		/// Indicates if the Appearance property should be persisted.
		/// </summary>
		[ EditorBrowsableAttribute(EditorBrowsableState.Advanced) ]
		public bool ShouldSerializeAppearance( )
		{
			// HasAppearance is tested first, so the holder is never dereferenced when it is null.
			return this.HasAppearance && this.appearanceHolder.ShouldSerialize( );
		}

		/// <summary>
		/// Resets the Appearance property to defaults.
		/// </summary>
		[ EditorBrowsableAttribute(EditorBrowsableState.Advanced) ]
		public void ResetAppearance( )
		{
			if ( this.HasAppearance )
			{
				this.appearanceHolder.Reset( );
				this.NotifyPropChange( (PropertyIds)PropertyIds.Appearance );
			}
		}

		#endregion ShouldSerializeAppearance / ResetAppearance

		#region ResolveAppearance

		/// <summary>
		/// Resolves the appearance based on the control's appearance
		/// </summary>
		/// <param name="appData"></param>
		/// <param name="requestedProps"></param>
		internal void ResolveAppearance( ref AppearanceData appData, ref AppearancePropFlags requestedProps )
		{
			// Whatever the tree-level appearance does not set is filled below with system-colour
			// and alignment defaults. Each default clears its bit from requestedProps so that
			// later resolvers skip it.
			if ( this.HasAppearance )
				this.appearanceHolder.Appearance.MergeData( ref appData, ref requestedProps );

			// Now fixup the default values.
			//
			// Back color 
			//
			if ( 0 != ( AppearancePropFlags.BackColor & requestedProps ) &&
				!appData.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
			{
				appData.BackColor = System.Drawing.SystemColors.Window;
				requestedProps &= ~ AppearancePropFlags.BackColor;
			}

			// Fix the border color if control has no border
			//
			if ( 0 != ( AppearancePropFlags.BorderColor & requestedProps ) &&
				! appData.HasPropertyBeenSet( AppearancePropFlags.BorderColor ) )
			{
				appData.BorderColor = System.Drawing.SystemColors.WindowFrame;
				requestedProps   &= ~AppearancePropFlags.BorderColor;
			}

			//	BF 12/23/02	NAS 2.2 EmbeddableUIElement
			//
			if ( 0 != ( AppearancePropFlags.BorderColor2 & requestedProps ) &&
				! appData.HasPropertyBeenSet( AppearancePropFlags.BorderColor2 ) )
			{
				// Defaults the second border colour and clears its bit.
				appData.BorderColor2 = System.Drawing.SystemColors.WindowText;
				requestedProps      &= ~AppearancePropFlags.BorderColor2;
			}

			//	BF 12/18/02	NAS 2.2 EmbeddableUIElement
			//
			if ( 0 != ( AppearancePropFlags.BorderColor3DBase & requestedProps ) &&
				! appData.HasPropertyBeenSet( AppearancePropFlags.BorderColor3DBase ) )
			{
				appData.BorderColor3DBase = System.Drawing.SystemColors.Control;
				requestedProps            &= ~AppearancePropFlags.BorderColor3DBase;
			}

			// Text halign
			//
			if ( 0 != ( AppearancePropFlags.TextHAlign & requestedProps ) &&
				! appData.HasPropertyBeenSet( AppearancePropFlags.TextHAlign ) )
			{
				appData.TextHAlign = HAlign.Left;
				requestedProps      &= ~AppearancePropFlags.TextHAlign;
			}

			// Text valign
			//
			if ( 0 != ( AppearancePropFlags.TextVAlign & requestedProps ) &&
				! appData.HasPropertyBeenSet( AppearancePropFlags.TextVAlign ) )
			{
				appData.TextVAlign = VAlign.Middle;
				requestedProps      &= ~AppearancePropFlags.TextVAlign;
			}

			// Image halign
			//
			if ( 0 != ( AppearancePropFlags.ImageHAlign & requestedProps ) &&
				! appData.HasPropertyBeenSet( AppearancePropFlags.ImageHAlign ) )
			{
				appData.ImageHAlign = HAlign.Left;
				requestedProps      &= ~AppearancePropFlags.ImageHAlign;
			}

			// Image valign
			//
			if ( 0 != ( AppearancePropFlags.ImageVAlign & requestedProps ) &&
				! appData.HasPropertyBeenSet( AppearancePropFlags.ImageVAlign ) )
			{
				appData.ImageVAlign = VAlign.Middle;
				requestedProps      &= ~AppearancePropFlags.ImageVAlign;
			}
        }

		#endregion ResolveAppearance

		#region ShouldSerializeAppearances / ResetAppearances

		/// <summary>
		/// Indicates if the Appearances collection should be persisted.
		/// </summary>
		[ EditorBrowsableAttribute(EditorBrowsableState.Advanced) ]
		protected bool ShouldSerializeAppearances( )
		{
			if ( null != this.appearances && this.appearances.Count > 0 )
				return true;

			return false;
		}

		/// <summary>
		/// Resets the Appearances property to defaults.
		/// </summary>
		[ EditorBrowsableAttribute(EditorBrowsableState.Advanced) ]
		public void ResetAppearances( )
		{			
			if ( null != this.appearances )
				this.appearances.Clear( );
		}

		#endregion ShouldSerializeAppearances / ResetAppearances

		#endregion Appearance Related Methods

		#region Node Related Methods

		#region Nodes

		/// <summary>
		/// Returns the TreeNodesCollection which stores all the tree node objects.
		/// </summary>
		/// <remarks>
		/// <p class="body">In addition to the <b>Nodes</b> collection, additional
		/// flexibility is offered via the <see cref="Override"/> object.</p>
		/// </remarks>
		[ LocalizedDescription("LD_UltraTree_P_Nodes") ]
		[ LocalizedCategory("LC_Appearance") ]
		[ Editor( typeof(TreeNodeEditor), typeof(System.Drawing.Design.UITypeEditor) ) ]
		[ DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Content) ]
		public TreeNodesCollection Nodes
		{
			get
			{
				if ( this.nodes == null )
				{
					this.nodes = new TreeNodesCollection( this, (UltraTreeNode)null );

					// hook into the new collection to monitor for any
					// sub-object propchange notifications
					//
					((SubObjectBase)this.nodes).SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.nodes;
			}
			set
			{
				if ( value != this.nodes )
				{
					// JJD 12/18/01
					// Make sure to clone the incoming collection so that we don't save
					// off a reference to something that later goes out of scope.
					//
					TreeNodesCollection newNodes;

					// Clone all collections that already have an owner
					//
					if ( ((TreeNodesCollection)value).Control != null && (((TreeNodesCollection)value).Control != this) )
						
						newNodes = Infragistics.Shared.DisposableObject.CloneSerializableObject( (System.Runtime.Serialization.ISerializable)value, 
							new Infragistics.Win.UltraWinTree.Serialization.Binder() ) as TreeNodesCollection;
					else
						newNodes = (TreeNodesCollection)value;

					// The handler is unhooked from the old collection before it is replaced, so
					// the old nodes stop forwarding notifications into this tree.
					if ( this.nodes != null )
						((SubObjectBase)this.Nodes).SubObjectPropChanged -= this.SubObjectPropChangeHandler;
					
					this.nodes = newNodes;

					if ( this.nodes != null )
					{
						((SubObjectBase)this.Nodes).SubObjectPropChanged += this.SubObjectPropChangeHandler;
						
						// set the new collection's control
						// so that cloned rows can see if they are sorted
						//
						nodes.InitControl( this );
					}

					this.NotifyPropChange( (PropertyIds)PropertyIds.Nodes );
				}
			}
		}

		#endregion Nodes

		#region ShouldSerializeNodes / ResetNodes

		/// <summary>
		/// Indicates if the Nodes collection should be persisted.
		/// </summary>
		[ EditorBrowsableAttribute(EditorBrowsableState.Advanced) ]
		public bool ShouldSerializeNodes( )
		{
			return null != this.nodes && this.nodes.ShouldSerialize( );
		}

		/// <summary>
		/// Resets the Nodes collection to defaults.
		/// </summary>
		[ EditorBrowsableAttribute(EditorBrowsableState.Advanced) ]
		public void ResetNodes( )
		{
			if ( this.nodes != null )
			{
				this.nodes.Clear( );
				// SSP 2/19/02 UWT118
				// Added UIElement property to runtime API.
				//
				if ( null != this.element )
					this.element.DirtyChildElements( );

				NotifyPropChange( (PropertyIds)PropertyIds.Nodes );
			}
		}

		#endregion ShouldSerializeNodes / ResetNodes

		#region GetNextNodeIndexAndIncrement
		
		/// <summary>
		/// Hands out a running counter. Each call returns the current value and then advances it,
		/// so values are unique until the int wraps around.
		/// </summary>
		internal int GetNextNodeIndexAndIncrement( )
		{
			int tempIndex = this.nextNodeIndex;

			this.nextNodeIndex++;

			return tempIndex;
		}

		#endregion GetNextNodeIndexAndIncrement

		#region ActiveNode

		/// <summary>
		/// Returns the currently active node.
		/// </summary>
		/// <value>Returns the current active node.</value>
		[ DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden) ]
		[ Browsable( false ) ]
		public UltraTreeNode ActiveNode
		{
			// With no explicit active node, the first root node is reported. This means ActiveNode
			// can be non-null while the "activeNode" field is still null.
			get
			{
				// If there is no activenode and there are nodes in the collection
				// then return the first node in the collection.
				//
				if ( null == this.activeNode && this.Nodes.Count > 0 )
					return this.nodes[0];

				return this.activeNode;
			}
			set
			{
				// SetActiveNode returns true only when BeforeActivate was cancelled, so the change
				// notification is raised only when it returns false and the active node changed.
				UltraTreeNode prevActiveNode = this.activeNode;
				if ( !this.SetActiveNode( value ) && prevActiveNode != this.activeNode )
				{
					this.NotifyPropChange( PropertyIds.ActiveNode );
				}
			}
		}


		/// <summary>
		/// Sets the active node.
		/// </summary>
		/// <param name="node">Specifies the node to make the active node.</param>
		/// <returns>True if the activation was cancelled and false otherwise</returns>
		internal bool SetActiveNode( UltraTreeNode node )
		{
			// throw an exception if the node is not null and is not in this tree
			//
			if ( null != node && node.Control != this )
				throw new ArgumentException( SR.GetString("LER_Exception_InvalidActiveNode") );

			// If the node is being set to null or is a disabled node then return false
			//
			if ( null != node && !node.EnabledResolved )
				return false;
			
			// DNA 9/19 If the old and the new node are the same return false
			//
			if ( this.activeNode == node )
				return false;

			// AS 10/7/02
			// Modified the way we fire the before/after activate events to be consistent with grid.
			//
			CancelableNodeEventArgs beforeActivateArgs = new CancelableNodeEventArgs( node );
			// BeforeActivate fires before any state changes and before any open editor is
			// committed, so cancelling leaves both the old node and its editor untouched.
			this.FireEvent( TreeEventIds.BeforeActivate, beforeActivateArgs );

			// if canceled, don't activate the node
			if ( beforeActivateArgs.Cancel )
				return true;

			// JDN 11/16/04 Commit the Column EditorControl	
			if ( null != this.activeNode && this.activeNode.IsEditing )	
                this.activeNode.EndEdit( false );					

			// This reads the getter, not the field. That value has already been overwritten when
			// it is read, so oldNode is the node just being assigned, or the first root node when
			// null is assigned.
			UltraTreeNode oldNode = this.ActiveNode;

			// then, set it to the new active node
			//
			this.activeNode = node;

			// DNA 11/14/02 - UWT392
			// Make sure the element is dirtied if the appearance style has changed (band header change boolean added)
			//

			// Before the change?
			bool hasActiveNodeAppearanceBeforeChange = null != oldNode &&
				oldNode.HasActiveNodeAppearance;

			// After the change?
			bool hasActiveNodeAppearanceAfterChange  = null != this.activeNode &&
				this.activeNode.HasActiveNodeAppearance;



			// Check to see if the node had different appearance than the current active node appererance
			// (which is stored in the Appearance object holder. In this case dirty the element...
			//
			// Node before and new node after can have different appearance fromat due to active node appereance
			//
			if ( hasActiveNodeAppearanceAfterChange || hasActiveNodeAppearanceBeforeChange)
			{
				// SSP 5/17/06 - App Styling
				// 
				if ( hasActiveNodeAppearanceAfterChange )
					this.activeNode.RecalcSize = true;

				if ( hasActiveNodeAppearanceBeforeChange )
					oldNode.RecalcSize = true;

				// This uses the "element" field directly. It relies on the UIElement having been
				// created already, or it throws NullReferenceException.
				this.element.DirtyChildElements( true );
			}

			// Fire post change event
			//
			// AS 10/7/02 
			// Modified the way we fire the before/after activate events to be consistent with grid.
			//
			NodeEventArgs afterActivateArgs = new NodeEventArgs( node );
			this.FireEvent( TreeEventIds.AfterActivate, afterActivateArgs );

			return false;
		}
		#endregion ActiveNode

		#region ScrollToNode
		
		internal void ScrollNodeIntoView( UltraTreeNode node, bool includeHorizontal )
		{
			if ( null == node )
				return;

			// If there are no visible nodes (happens in something like huge tree stress test app)
			// then return. If the node's VisibleIndex is < 0 then return as well (which means the
			// node hasn't been reset because RecalcVisibleIndex has not been called since the
			// nodes has been collapsed).
			// 
			if ( this.VisibleNodesArray.Count <= 0 || node.VisibleIndex < 0 )
				return;

			// If the node's already in view then set it to be visible else set
			// the node as the top node - which is what essentially happens 
			//
			bool isNodeInView = false;
			int top = this.ViewableArea.Top;
			UltraTreeNode visibleNode = null;

			// The walk starts at the current top visible row and adds row heights until one would
			// pass the viewable bottom. A node that is only partly visible counts as out of view
			// and becomes the new TopNode.
			for ( int i = this.ScrollbarControl.VScrollPosition; i < this.VisibleNodesArray.Count; i++ )
			{
				visibleNode = this.VisibleNodesArray[i] as UltraTreeNode;

				top += visibleNode.ItemHeightResolvedWithSpacing;

				if ( top > this.ViewableArea.Bottom )
					break;

				if ( visibleNode == node )
				{
					isNodeInView = true;
					break;
				}
			}

			if ( !isNodeInView )
				this.TopNode = node;

			// AS 5/29/02
			// We don't need to do the rest of this code if we don't
			// want to scroll horizontally.
			//
			if ( !includeHorizontal )
				return;

			// if it's a root node then just set the value to 0
			//
			if ( node.Level == 0 )
			{
				this.ScrollbarControl.HScrollPosition = 0;
			}
			else
			{
				Rectangle viewRect  = this.ViewableArea;

				// Example: with Indent 20 and a top node that shows an expansion indicator, the
				// offset is 10 minus half of EXPANSION_INDICATOR_WIDTH.
				int extraOffset = this.Indent / 2;

				// if the topnode doesn't have an expansion indicator, the offset will be different
				// from if it had one
				//
				extraOffset -= this.TopNode.HasExpansionIndicator ? UltraTreeNode.EXPANSION_INDICATOR_WIDTH / 2 : 0;

				int vpos  = node.HorizontalPosition;

				int scrollLeftTo = node.OverallLeft + extraOffset;

				// in the event the node is wider than the area and goes past the area, set the pos to the 
				// left or close to it as possible
				//
				int scrollPos = Math.Min( scrollLeftTo, 
					this.ScrollbarControl.HorizontalScroll.Maximum );

				this.ScrollbarControl.HScrollPosition = scrollPos;
			}

			// Set the top node to be the ActiveNode's 
			//
			this.ScrollbarControl.VScrollPosition = null != this.TopNode ? this.TopNode.VisibleIndex : 0;
		}		

		#endregion ScrollToNode

		#region HotTrackingNode

		/// <summary>
		/// The node that the mouse is currently over.
		/// </summary>
		/// <value>Returns or sets the node associated with the current position of the mouse pointer.</value>
		[ DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden) ]
		[ Browsable( false ) ]
		public UltraTreeNode HotTrackingNode
		{
			get
			{
				return this.hotTrackingNode;
			}
			set	
			{
				this.SetHotTrackingNode( value );
			}
		}

		/// <summary>
		/// Unlike SetActiveNode, there is no event and no cancel here. The method always returns
		/// false, and it invalidates the control even when no appearance changed.
		/// </summary>
		internal bool SetHotTrackingNode( UltraTreeNode node )
		{
			// throw an exception if the node is not null and is not in this tree
			//
            if ( null != node && node.Control != this )
				throw new ArgumentException( SR.GetString("LER_Exception_InvalidHotTrackingNode") );

            // Return if the nodes are the same
			//
			if ( this.hotTrackingNode == node )
				return false;

			// Save the hottracking node while we set it to the new node
			//			
			UltraTreeNode oldNode = this.hotTrackingNode;

			// set the new one.
			//
			this.hotTrackingNode = node;

			bool hasHotTrackingNodeAppearanceBeforeChange = null != oldNode &&
				oldNode.HasHotTrackingNodeAppearance;

			bool hasHotTrackingNodeAppearanceAfterChange = null != this.hotTrackingNode &&
				this.hotTrackingNode.HasHotTrackingNodeAppearance;

			// If a hottracked node has an editor that shows its buttons when hot tracked then
			// the node needs to be refreshed as well.
			//
			if ( ! hasHotTrackingNodeAppearanceBeforeChange && null != oldNode && null != oldNode.EditorResolved )
			{
				// Hot-tracked editor buttons alter the drawing the same way a hot-tracking
				// appearance does, so such nodes are treated as having one.
				ShowEditorButtons sebVal = oldNode.ShowEditorButtonsResolved;
				if ( ShowEditorButtons.HotTracked == sebVal 
					|| ShowEditorButtons.ActiveAndHotTracked == sebVal )
					hasHotTrackingNodeAppearanceBeforeChange = true;
			}
				
			if ( ! hasHotTrackingNodeAppearanceAfterChange && null != this.hotTrackingNode && null != this.hotTrackingNode.EditorResolved )
			{
				ShowEditorButtons sebVal = this.hotTrackingNode.ShowEditorButtonsResolved;
				if ( ShowEditorButtons.HotTracked == sebVal 
					|| ShowEditorButtons.ActiveAndHotTracked == sebVal )
					hasHotTrackingNodeAppearanceAfterChange = true;
			}

			// If the node had an hottracking appearance or has hottracking afterward, we need
			// to dirty the node and redraw the control
			//
			if ( hasHotTrackingNodeAppearanceBeforeChange || hasHotTrackingNodeAppearanceAfterChange )
			{
				// SSP 5/17/06 - App Styling
				// 
				if ( hasHotTrackingNodeAppearanceAfterChange )
					this.hotTrackingNode.RecalcSize = true;

				if ( hasHotTrackingNodeAppearanceBeforeChange )
					oldNode.RecalcSize = true;

				// This uses the "element" field directly, so the UIElement must have been created
				// before hot tracking changes.
				this.element.DirtyChildElements( true );
			}
				
			this.Invalidate();
			
			return false;
		}

		#endregion HotTrackingNode

		#endregion Node Related Methods	

		#region ShouldSerialize/Reset Properties

		#region HideSelection

		/// <summary>
		/// Indicates if the HideSelection property should be persisted.
		/// </summary>
		[ EditorBrowsableAttribute(EditorBrowsableState.Advanced) ]
		public bool ShouldSerializeHideSelection( )
		{
			// HideSelection defaults to true. Only false is written to designer code.
			bool hideSelectionDefault = true;

			return ( hideSelectionDefault != this.hideSelection );
		}

		/// <summary>
		/// Resets the HideSelection property to defaults.
		/// </summary>
		[ EditorBrowsableAttribute(EditorBrowsableState.Advanced) ]
		public void ResetHideSelection( )
		{
			this.hideSelection = true;
		}

		#endregion HideSelection
	
		#region ImageList

		// SSP 8/23/02
		// Implemented the ShouldSerializeImageList property.
		//
		/// <summary>
		/// Indicates if the ImageList property should be persisted
		/// </summary>
		[ EditorBrowsableAttribute(EditorBrowsableState.Advanced) ]
		public bool ShouldSerializeImageList( )
		{
			return null != this.imageList;
		}

		// SSP 8/23/02
		// Implemented the ResetImageList property.
		//
		/// <summary>
		/// Resets ImageList property to defaults.
		/// </summary>
		[ EditorBrowsableAttribute(EditorBrowsableState.Advanced) ]
		public void ResetImageList( )
		{			
			// Reset clears the field directly and raises no change notification.
			this.imageList = null;
		}

		#endregion ImageList

		#endregion ShouldSerialize/Reset Properties
	}
}
