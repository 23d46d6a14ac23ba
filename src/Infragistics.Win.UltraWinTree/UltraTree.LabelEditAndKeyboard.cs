using System;
using System.Data;
using System.Drawing;
using System.Runtime.Serialization.Formatters;
using System.Collections;
using System.Collections.Specialized;
using System.ComponentModel; 
using Infragistics.Shared;
using Infragistics.Shared.Serialization;
using System.Drawing.Printing;
using System.Drawing.Design;
using Infragistics.Win;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinTree.Design;
using System.Windows.Forms;
using System.Security;
using System.Runtime.InteropServices;
using System.Globalization;
using System.Threading;

namespace Infragistics.Win.UltraWinTree
{
	/// <summary>
	/// A control for displaying data in a hierarchical view.
	/// </summary>
	[ToolboxBitmapAttribute(typeof(UltraTree))]
    [LicenseProvider(typeof(UltraLicenseProvider))]
	[UltraLicense("UltraTree")]
	[DefaultProperty("Nodes")]
	[Designer(typeof(UltraTreeDesigner))]
    [DefaultEvent("AfterSelect")]
	public partial class UltraTree : 
		UltraControlBase, 
		Infragistics.Shared.IUltraLicensedComponent,
		ISelectionManager,
		System.ComponentModel.ISupportInitialize,
		IScrollableControl,
        ISilentTextBoxOwner,
		IImageListProvider
    {
		#region Static Methods

		internal static bool CompareStrings( string string1, string string2, bool caseSensitive	)
		{
			if ( caseSensitive )
				return (0 == string.Compare( string1, string2, false, System.Globalization.CultureInfo.CurrentCulture ) );
			else
			{
				// CaseInsensitiveComparer created with no arguments uses the current thread
				// culture, the same culture the case-sensitive branch passes explicitly.
				System.Collections.CaseInsensitiveComparer comparer = new System.Collections.CaseInsensitiveComparer( );
				return (0 == comparer.Compare( string1, string2 ) );
			}
		}

		#endregion // Static Methods
		
		#region Shared methods, properties, fields
 
		#region IsNodeInFullView

		/// <summary>
		/// A node counts as fully in view only when its element exists and its top and bottom both
		/// fall inside the area not covered by the scrollbars. A partly visible node returns false.
		/// </summary>
		internal bool IsNodeInFullView( UltraTreeNode node )
		{
			if ( null == node )
				return false;


			if(this.UIElement == null) return false;

			TreeNodeUIElement treeNodeElement = this.UIElement.GetDescendant(typeof(TreeNodeUIElement), node ) as TreeNodeUIElement;

			if ( null == treeNodeElement )
				return false;

			if ( treeNodeElement.Rect.Top < this.ViewableArea.Top ||
				treeNodeElement.Rect.Bottom > this.ViewableArea.Bottom )
				return false;

			return true;
		}

		#endregion // IsNodeInFullView

		#region IsInputKey
		/// <summary>
		/// Wrapper for base IsInputKey
		/// </summary>
		/// <param name="keyData"></param>
		/// <returns></returns>
		protected override bool IsInputKey(System.Windows.Forms.Keys keyData)
		{
			// Test whether we have focus.
			if( !this.ContainsFocus ) 
				return false;

			// An editor that cannot take focus receives its keys through the tree, so the tree
			// must claim those keys as input keys, or the form would use them for navigation
			// first.
			UltraTreeNode node = this.ActiveNode;
			if (node != null && node.IsEditing)
			{
				// First, resolve the editor to use - prefer the editor from the override, if any.
				EmbeddableEditorBase editor = node.EditorResolved;					
				// Then, if an editor is set and the editor is in edit mode, and it doesn't support
				// 'cAllowFocus', and it doesn't have input focus, and it claims the key we've been offered,
				// then offer it to the editor.
				// Do not offer the key to the editor if the editor can receive focus, or has focus. In both cases,
				// the editor will receive the key in turn.
				if( editor != null && editor.IsInEditMode && !editor.CanFocus && 
					!editor.Focused && editor.IsInputKey(keyData))
					return true;
			}

			// If we don't have an editor or if we do have an editor but it didn't like the key, check with the tree's 
			// mapped key actions and the ActiveRow 
			if(this.KeyActionMappings.IsKeyMapped(keyData, (long)this.CurrentState))
					return true;

			return base.IsInputKey(keyData);
		}
		#endregion IsInputKey

		#region KeyActionMappings

		/// <summary>
		/// Gets key action mappings for this instance.
		/// </summary>
		[ Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) ]
		public TreeKeyActionMappings KeyActionMappings
		{
			get
			{
				// create collection if necessary
				//
				if ( null == this.keyActionMappings )
				{
					this.keyActionMappings = new TreeKeyActionMappings( );
				}

				return this.keyActionMappings;
			}
		}

		#endregion // KeyActionMappings

		#region CurrentState

		/// <summary>
		/// Returns the current tree state.
		/// </summary>
		/// <remarks>
		/// <seealso cref="UltraTreeState"/>
		/// </remarks>
		[ Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) ]
		public UltraTreeState CurrentState
		{
			// Bits build up a flags value that key action mappings are matched against. For
			// example, an expanded active node with children under a parent yields
			// FirstExpandedNode, ItemNotHidden, NoSubExpandedNodes and HasSubNodes.
			get
			{
				// Build up the state, using a new bit every time we find
				// a special case. As we build up the state, remember to
				// || with what we've got already.
				//
				int newState = 0;

				// If the ActiveNode is null, all bits are off so the state is 
				// simply None.
				//
				if ( null == this.ActiveNode )
				{
					// AllowPaste will depend on the override. Therefore the state
					// will be 0 which the keystrokes won't be able to map to.
					// Therefore, we are going to check specifically...before
					// returning.
					if ( this.nodes != null )
					{
						if( this.nodes.HasOverride && this.nodes.Override.ShouldSerializeAllowPaste() )
						{
							if ( DefaultableBoolean.True == this.nodes.Override.AllowPaste )
								newState |= (int)UltraTreeState.AllowPaste;
						}
						else if ( this.AllowPasteResolved )
							newState |= (int)UltraTreeState.AllowPaste;
					}
					return (UltraTreeState)newState;
				}

				if ( this.ActiveNode.IsEditing )
					newState |= (int)UltraTreeState.IsEditing;

				bool hasNodes = this.ActiveNode.HasNodes;

				if ( this.ActiveNode.Expanded )
				{
					if ( hasNodes )
						newState |= (int)UltraTreeState.FirstExpandedNode;
				}
					

				if ( null != this.ActiveNode.Parent )
					newState |= (int)UltraTreeState.ItemNotHidden;

				if ( 0 == this.ActiveNode.VisibleIndex )
					newState |= (int)UltraTreeState.FirstNode;

				if ( hasNodes && !this.ActiveNode.Expanded )
					newState |= (int)UltraTreeState.FirstChildNode;

				if ( !this.ActiveNode.Expanded && 
					ShowExpansionIndicator.CheckOnExpand == this.ActiveNode.ShowExpansionIndicatorResolved )
					newState |= (int)UltraTreeState.FirstChildNode;

				if ( !hasNodes || this.ActiveNode.Expanded )
					newState |= (int)UltraTreeState.NoSubExpandedNodes;

				if ( hasNodes )
					newState |= (int)UltraTreeState.HasSubNodes;


				if ( this.ActiveNode.IsStyleCheckBox )
					newState |= (int)UltraTreeState.IsStyleCheckBox;

				if ( this.ActiveNode.IsStyleOptionButton )
					newState |= (int)UltraTreeState.IsStyleOptionButton;

				if ( this.ActiveNode.AllowPasteResolved )
					newState |= (int)UltraTreeState.AllowPaste;

				// Check if any of the selected Nodes can be cut or copied
				//
				if ( null != this.selectedNodes )
				{
					// Copy and cut are each allowed when at least one selected node permits them.
					// Each loop stops at the first match.
					int count = this.selectedNodes.Count;

					for ( int i = 0; i < count; i++ )
					{
						if ( this.selectedNodes[i].AllowCopyResolved )
						{
							newState |= (int)UltraTreeState.AllowCopy;
							break;
						}
					}
					for ( int i = 0; i < count; i++ )
					{
						if ( this.selectedNodes[i].AllowCutResolved )
						{
							newState |= (int)UltraTreeState.AllowCut;
							break;
						}
					}

				}

				return (UltraTreeState)newState;
			}
		}
		#endregion // CurrentState

		#region GetNodeFromPoint

		/// <summary>
		/// Returns the node at the specified point.
		/// </summary>
		/// <param name="X">The X client coordinate to test.</param>
		/// <param name="Y">The Y client coordinate to test.</param>
		/// <returns>The node at the specified point or null no node was found.</returns>
		public UltraTreeNode GetNodeFromPoint( int X, int Y )
		{
			return this.GetNodeFromPoint( new System.Drawing.Point( X, Y ) );
		}

		/// <summary>
		/// Returns the node at the specified point.
		/// </summary>
		/// <param name="pt">The client point to test.</param>
		/// <returns>The node at the specified point or null no node was found.</returns>
		public UltraTreeNode GetNodeFromPoint( System.Drawing.Point pt )
		{
			// GetContext with true searches the element and its ancestors, so points on
			// sub-elements such as text or images still resolve to their node.
			UIElement element = this.UIElement.ElementFromPoint( pt );
			
			if ( null != element )
			{
				UltraTreeNode node = (UltraTreeNode)element.GetContext( typeof( UltraTreeNode ), true );
				
				return node;
			}

			return null;
		}

		#endregion // GetNodeFromPoint

		#region GetNodeCount
		
		/// <summary>
		/// Returns count of nodes.
		/// </summary>
		/// <param name="includeSubTrees">True to include sub-trees.</param>
		public int GetNodeCount( bool includeSubTrees )
		{
			// Reading Nodes first ensures the collection exists before the loop reads the field
			// directly.
			int count = this.Nodes.Count;

			if ( !includeSubTrees )
				return count;

			// recursively enum nodes and add their counts
			//
			for ( int i = 0; i < this.nodes.Count; i ++ )
			{
				// Each child count includes that child's own descendants, so the total covers
				// every level below the root nodes.
				count += this.nodes[i].GetNodeCount( true );
			}
			
			return count;
		}

		#endregion // GetNodeCount

		#region BeginEdit
		internal bool BeginEdit( UltraTreeNode node )
		{
			return this.BeginEdit( node, false );
		}

		internal bool BeginEdit( UltraTreeNode node, bool ignoreLabelEdit )
		{
			return this.BeginEdit( node, ignoreLabelEdit, true );
		}

		internal bool BeginEdit( UltraTreeNode node, bool ignoreLabelEdit, bool callEnterEditMode )
		{
			// When label editing is not allowed, the built-in edit box is also deactivated, so a
			// leftover active edit box cannot later make EndEdit take the edit-box path.
			if ( !ignoreLabelEdit && false == node.LabelEditResolved )
			{
				this.LabelEditNode.Active = false;
				return false;
			}

			// If this is re-entered from inside a BeforeLabelEdit handler, it reports success
			// without starting a second edit.
			if( this.EventManager.InProgress( TreeEventIds.BeforeLabelEdit ) ) 
			{
				return true;
			}

			if ( node != this.ActiveNode )
			{
				// Activation can be refused, for example when a handler cancels the change. The
				// check below detects that, and editing is then abandoned.
				this.ActiveNode = node;

				if ( node != this.ActiveNode )
					return false;
			}

			// Does the editor support editing a string?
			EmbeddableEditorBase editor = node.EditorResolved;
			// Node text is a string, so an editor that cannot edit strings cannot be used for the
			// label.
			if( editor != null && !editor.CanEditType( typeof( string ) ) )
				return false;

			// Saved before BeforeLabelEdit fires. EndEdit compares against this value to decide
			// whether ValidateLabelEdit must fire at all.
			this.oldLabelEditText = node.Text;

			this.inBeginEdit = true;

			try 
			{	// fire before
				CancelableNodeEventArgs busBeforeLabelEdit = 
					new CancelableNodeEventArgs( this.ActiveNode );
				this.FireEvent( TreeEventIds.BeforeLabelEdit, busBeforeLabelEdit );

				if( busBeforeLabelEdit.Cancel ) 
				{
					oldLabelEditText = null;

					return false;
				}

				// The editor should not open on a form that is not active, for example when a
				// handler showed a dialog that took activation. Note that this return, and the
				// later ones, happen after BeforeLabelEdit has already fired.
				if ( !Utilities.IsControlOnActiveForm( this ) )
					return false;

				// Editing needs the selection to hold only the edited node. The selection is
				// cleared, or reduced to this node when it was already part of it.
				if ( this.SelectedNodes.Count > 1 || 
					 this.SelectedNodes.Count == 1 && this.SelectedNodes[0] != node )
				{
					SelectedNodesCollection newCollection = new SelectedNodesCollection( true );
					if ( this.SelectedNodes.Contains( node ) )
						newCollection.InternalAdd( node );

					this.SelectNewSelection( newCollection );
				}

				this.ActiveNode.BringIntoView();

				this.UIElement.VerifyChildElements( true );

				// Make the node is in edit mode before checking for an embedded editor
				// or the normal type editor.
				this.ActiveNode.InternalSetEditing( true );

				UIElement nodeElement = ActiveNode.UIElement;

				if( nodeElement == null )
					return false;

                // The size and text rectangle are reset so the node is measured again in its
                // editing layout before the editor element is looked up.
                this.ActiveNode.RecalcSize = true;
                this.ActiveNode.TextRectangle = Rectangle.Empty;
                nodeElement.Parent.DirtyChildElements(true);
                nodeElement.Parent.VerifyChildElements(true);
				
				// If we have an editor, then use the EnterEditMode/ExitEditMode functionality.
				// Otherwise use the standard normal type editor.
				// Do not explicitly include the ImageTextEditorUIElement here since we don't need
				// full hit-testing functionality, since we know exactly which element we want.
				EmbeddableUIElementBase textEditElement;
				
				if( editor != null ) 
				{	
					// Obtain a refernence to the node's editor element.
					textEditElement = nodeElement.GetDescendant( typeof ( EmbeddableUIElementBase ) )	as EmbeddableUIElementBase;
					if( textEditElement == null ) 
					{
						return false;
					}

					// Hook into the editor's events.
					this.HookIntoEditorEvents( editor );
					
					// Callers pass false when edit mode is entered elsewhere. Only the editor's
					// event hooks are set up here.
					if( callEnterEditMode )
					{
						// enter edit mode
						editor.EnterEditMode( textEditElement );
    					
						// verify that the EnterEditMode worked
						if( !editor.IsInEditMode ) 
						{
							return false;
						}

                        // Entering edit mode can change the node's size, so the layout is rebuilt
                        // a second time.
                        this.ActiveNode.RecalcSize = true;
                        nodeElement.Parent.DirtyChildElements(true);
                        nodeElement.Parent.VerifyChildElements(true);
                    }

				}
				// No editor in EditMode. Do what we have always done.
				else
				{
				
					// move our embedded node to the right position
				
					this.LabelEditNode.SetupEdit( node );
                    this.LabelEditNode.Show(true);

				}

				return true;
			}
			finally
			{
				// Cleared in finally so InBeginEdit cannot stay true after an early return or an
				// exception.
				this.inBeginEdit = false;
			}
		}

		internal bool InBeginEdit { get { return this.inBeginEdit; } }
		internal bool InEndEdit { get { return this.inEndEdit; } }
		#endregion // BeginEdit
        
		#region EndEdit

		internal void EndEdit( UltraTreeNode node, bool cancel )
		{
			this.EndEdit( node, cancel, true );
		}
		internal void EndEdit( UltraTreeNode node, bool cancel, bool callExitEditMode )
		{
			// Prevents re-entry while validation or after-edit handlers are running. A message box
			// shown in a handler can cause the Enter key to be processed again and call back in
			// here.
			if ( this.EventManager.InProgress( TreeEventIds.ValidateLabelEdit ) ||
					this.EventManager.InProgress( TreeEventIds.AfterLabelEdit ) )
			{
				// The event procedures/delegates that do a message box. And 
				// hitting the return key is processed more than once. So, 
				// it's easiest to just return if we're in one of the 
				// delicate events.
				return;
			}

			this.inEndEdit = true;
            
			try
			{
				// if we are in edit mode then hide it

				if ( this.LabelEditNode.Active )
				{
					// ValidateLabelEdit fires only when the text changed and the edit was not
					// cancelled. The handler may replace the text, and it may cancel to leave the
					// node text unchanged.
					if ( !cancel && this.LabelEditNode.Text != this.oldLabelEditText )
					{
						// fire validate
						ValidateLabelEditEventArgs busValidateEdit = 
							new ValidateLabelEditEventArgs( this.LabelEditNode.Text, 
														this.oldLabelEditText, 
														node );

						this.FireEvent( TreeEventIds.ValidateLabelEdit, busValidateEdit );

						if ( !busValidateEdit.Cancel )
							node.Text = busValidateEdit.LabelEditText;
					}

					// hide the editbox control
					this.LabelEditNode.Show( false );
				}
				else
				{
					// Editor has undergone edit mode.
					// Grab it from the node.
					EmbeddableEditorBase editor = node.EditorResolved;
					// Make sure we're really in edit mode, otherwise do nothing.
					if( editor != null && editor.IsInEditMode && editor.ElementBeingEdited.OwnerContext == node ) 
					{	
						if( !cancel && editor.IsValid )
						{
							// In the majority of cases where the user presses enter or moves 
							// off the cell, the value in the editor will have just been retrieved by the cell, 
							// and validation will have occured as we leave edit mode. In this case we should never
							// need to do any "retrieving" here.
							//
							// It is the case that some controls may never validate, or that the editor in becoming
							// invalid and the variants of validators that can cause a control to be invalid at
							// any time, which would cause the below code to get the value back, and take the value
							// from the editor in the case of Cancel = false.

							// Extract the edit text from the editor.
							bool decipher = true;
							string currentCellText;								
							if( editor.IsValid )
							{
								currentCellText = editor.DataValueToText( editor.Value, this.EditorOwner, node );
							}
							else 
							{
								// Don't try to change the value since it isn't currently valid.
								currentCellText = editor.CurrentEditText;
								decipher = false;
							}

							if( currentCellText != this.oldLabelEditText ) 
							{
								// fire validate
								ValidateLabelEditEventArgs busValidateEdit = 
									new ValidateLabelEditEventArgs( currentCellText, this.oldLabelEditText, node );

								this.FireEvent( TreeEventIds.ValidateLabelEdit, busValidateEdit );

								// We might need to set the cancel parameter down further to the editor.
								cancel = busValidateEdit.Cancel;

								if( !cancel ) 
								{	
									// Check to see if the event handler changed the text since this event is 
									// sometimes used to convert input to uppase.
									if( currentCellText != busValidateEdit.LabelEditText ) 
									{	
										// Turn off decipher to keep the invalid value until we determine that
										// we can make it valid.
										decipher = true;
										// Assigning the handler's replacement text can throw when
										// the editor cannot convert it. In that case the node text
										// is left unchanged.
										try 
										{
											// Put new results into the editor.
											editor.Value = busValidateEdit.LabelEditText;
										}
										catch 
										{
											decipher = false;
										}
									}

									// Get value from editor.
									if( decipher && editor.IsValid )
									{
										node.Text = editor.DataValueToText( editor.Value, this.EditorOwner, node );
									}
								}
							}
						}

						if( callExitEditMode ) 
						{
							// Then we need to exit the edit mode and hide the element.
							editor.ExitEditMode( cancel, false );
						}
					}
				}
				
				// Cleared before AfterLabelEdit fires, so any edit started from the handler begins
				// with a fresh original text.
				this.oldLabelEditText = null;

				// then fire off the event

				if ( this.LabelEditNode.Active )
				{
					NodeEventArgs busEdit = new NodeEventArgs( this.ActiveNode );
					this.FireEvent( TreeEventIds.AfterLabelEdit, busEdit );
				}

                if (null != this.ActiveNode)
                    this.ActiveNode.ClearIsEditingFlag();

                if (null != this.ActiveNode)
                    this.ActiveNode.RecalcSize = true;


				if ( this.LabelEditNode.Active )
				{
					if ( this.ActiveNode.MultilineCached )
						this.ActiveNode.RecalcSize = true;

					this.LabelEditNode.Active = false;
				}
			}
			finally
			{
                //Only refresh the elements if there is a UIElement
                if (this.UIElement != null)
                {
                    // Runs in finally so the layout is refreshed even if a validation handler
                    // throws.
                    this.UIElement.DirtyChildElements(false);
                    this.UIElement.VerifyChildElements(true);
                }

				this.inEndEdit = false;
			}
		}
		#endregion // EndEdit

		#region LabelEdit Event Handlers

		internal void LabelEdit_KeyDown( object sender, System.Windows.Forms.KeyEventArgs e )
		{
			// Raises the tree's own key events for keys typed in the built-in edit box, so
			// handlers on the tree still see them.
			base.OnKeyDown(e);

			// The key code is compared, so Escape with modifier keys held also cancels. Enter is
			// tested the same way, and it commits.
			if ( Keys.Escape == e.KeyCode )
			{
				this.ActiveNode.EndEdit( true );	
			}
			else if ( Keys.Return == (e.KeyData) ||
					Keys.Enter == e.KeyCode )
				{
					this.ActiveNode.EndEdit( false );
				}
		}

		internal void LabelEdit_KeyUp( object sender, System.Windows.Forms.KeyEventArgs e )
		{
			base.OnKeyUp(e);
		}

		internal void LabelEdit_KeyPress( object sender, System.Windows.Forms.KeyPressEventArgs e )
		{
			base.OnKeyPress(e);
		}

		#endregion // LabelEdit Event Handlers

		#region NextHandle

		internal int NextHandle
		{
			get
			{
				// Locks on the type object because the counter is static and shared by every tree
				// instance, so two trees can never hand out the same value. The first value
				// returned is one more than the counter's starting value.
				Monitor.Enter( typeof( UltraTree ) );

				try
				{
					UltraTree.nextHandle ++;
					return UltraTree.nextHandle;
				}
				finally
				{
					Monitor.Exit( typeof( UltraTree ) );
				}
			}
		}

		#endregion // NextHandle

		#region ViewableArea

		internal Rectangle ViewableArea
		{
			get
			{
				// this is what you can see within the client area
				Rectangle clientRect = ((IScrollableControl)this).RectInsideBorders;

				// The scrollbar sizes are subtracted so a node hidden behind a scrollbar does not
				// count as visible.
				clientRect.Height -= this.ScrollbarControl.HScrollRect.Height;
				clientRect.Width  -= this.ScrollbarControl.VScrollRect.Width;

				return clientRect;
			}
		}

		#endregion // ViewableArea

        #region DisplayRectangle

		/// <summary>
		/// Returns the display rectangle.
		/// Note: read only.
		/// </summary>
		[LocalizedCategory("LC_Data")]
		[LocalizedDescription("LD_UltraTree_P_DisplayRectangle")]
		public override System.Drawing.Rectangle DisplayRectangle
		{
			get 
			{
                // An empty rectangle is returned until the node client area element has been
                // created.
                NodeClientAreaUIElement nodeClientAreaElement = ((UIElement)ControlUIElement).GetDescendant(typeof(NodeClientAreaUIElement)  ) as NodeClientAreaUIElement;

				if ( null == nodeClientAreaElement )
					return	new Rectangle(0,0,0,0);

                return nodeClientAreaElement.Rect;
			}
		}

		#endregion //DisplayRectangle

		#region LabelEdit_LostFocus

		internal void LabelEdit_LostFocus( object sender, System.EventArgs e )
		{
			if ( this.ActiveNode.IsEditing )
				this.ActiveNode.EndEdit( false );
    
		}
		#endregion // LabelEdit_LostFocus

		#region LabelEditResolved

		internal bool LabelEditResolved
		{
			get
			{
				if ( this.HasOverride && 
					 this.overrideObj.ShouldSerializeLabelEdit() )
				{
					if ( this.overrideObj.LabelEdit == DefaultableBoolean.True )
						return true;
					else
						return false;
				}

				return false;
			}
		}

		#endregion // LabelEditResolved

		#region AddNodeKey, RemoveNodeKey, TreeNodeKeys

		internal void AddNodeKey( UltraTreeNode node, bool addChildKeys )
		{
			// add the node to our hash
			//
			if ( null != node.Key && node.Key.Length > 0 )
				this.TreeNodeKeys.Add( node.Key, node );

			// handle any children that may be loaded
			//
			if ( addChildKeys )
			{
				if ( node.HasNodes )
				{
					foreach( UltraTreeNode childNode in node.Nodes )
					{
						this.AddNodeKey( childNode, true);
					}
				}
			}
		}
		internal void RemoveNodeKey( UltraTreeNode node, bool removeChildKeys )
		{
			// remove the node from our hash
			//
			if ( null != node.Key && node.Key.Length > 0 )
				this.TreeNodeKeys.Remove( node.Key );

			// handle any children that may be loaded
			//
			if ( removeChildKeys )
			{
				if ( node.HasNodes )
				{
					foreach( UltraTreeNode childNode in node.Nodes )
					{
						this.RemoveNodeKey( childNode, true);
					}
				}
			}
		}

		internal System.Collections.Specialized.HybridDictionary TreeNodeKeys
		{
			get
			{
				if ( null == this.treeNodeKeys )
					this.treeNodeKeys = new HybridDictionary();

				return this.treeNodeKeys;
			}
		}

		/// <summary>
		/// Null or empty keys are always accepted, since they are never stored.
		/// </summary>
		internal void ValidateKeyDoesNotExist( string key )
		{
			if ( null == this.treeNodeKeys )
				return;

			if ( null == key || key.Length < 1 )
				return;


			if ( this.treeNodeKeys.Contains( key ) )
				throw new ArgumentException( SR.GetString("LE_ArgumentException_28", key ) );
		}

		#endregion // AddNodeKey, RemoveNodeKey, TreeNodeKeys 

        #region ShowExpansionIndicatorResolved

        internal ShowExpansionIndicator ShowExpansionIndicatorResolved
        {
            get
            {
                if (this.HasOverride &&
                     this.overrideObj.ShouldSerializeShowExpansionIndicator())
                {
                    return this.overrideObj.ShowExpansionIndicator;
                }

                return ShowExpansionIndicator.CheckOnDisplay;
            }
        }

        #endregion // ShowExpansionIndicatorResolved

		#region HotTrackingResolved

		internal bool HotTrackingResolved
		{
			get
			{
				if ( this.HasOverride && 
					this.overrideObj.ShouldSerializeHotTracking() )
				{
					if ( this.overrideObj.HotTracking == DefaultableBoolean.True )
						return true;
					else
						return false;
				}

				return false;
			}
		}
		#endregion // HotTrackingResolved

		#region AllowDeleteResolved

		internal bool AllowDeleteResolved
		{
			get
			{
				if ( this.HasOverride && 
					this.overrideObj.ShouldSerializeAllowDelete() )
				{
					if ( this.overrideObj.AllowDelete == DefaultableBoolean.True )
						return true;
					else
						return false;
				}

				return false;
			}
		}
		#endregion // AllowDeleteResolved

		#region NodeDoubleClickActionResolved

		internal NodeDoubleClickAction NodeDoubleClickActionResolved
		{
			get
			{
				if ( this.HasOverride && 
					this.overrideObj.ShouldSerializeNodeDoubleClickAction() )
				{
					return this.overrideObj.NodeDoubleClickAction;
				}

				return NodeDoubleClickAction.ToggleExpansion;
			}
		}

		#endregion NodeDoubleClickActionResolved

		#region AllowAutoDragExpandResolved

		internal AllowAutoDragExpand AllowAutoDragExpandResolved
		{
			get
			{
				if ( this.HasOverride && 
					this.overrideObj.ShouldSerializeAllowAutoDragExpand() )
				{
					return this.overrideObj.AllowAutoDragExpand;
				}

				return AllowAutoDragExpand.ExpandOnDragHover;
			}
		}

		#endregion AllowAutoDragExpandResolved	

		#region DrawImageBackgroundResolved

		internal DefaultableBoolean DrawImageBackgroundResolved
		{
			get
			{
				if ( this.HasOverride && 
					this.overrideObj.ShouldSerializeDrawImageBackground() )
				{
					return this.overrideObj.DrawImageBackground;
				}

				return DefaultableBoolean.False;
			}
		}

		#endregion DrawImageBackgroundResolved

		#region TipStyleNodeResolved

		internal TipStyleNode TipStyleNodeResolved
		{
			get
			{
				if ( this.HasOverride && 
					this.overrideObj.ShouldSerializeTipStyleNode() )
				{
					return this.overrideObj.TipStyleNode;
				}

				return TipStyleNode.Show;
			}
		}
		#endregion // TipStyleNodeResolved
		
		#region GetNodeByKey

		/// <summary>
		/// Returns the node that was last created / loaded with the specified node key.
		/// </summary>
		/// <param name="key">Node key to find.</param>
		/// <returns>Either the node or null if no node was found.</returns>
		public UltraTreeNode GetNodeByKey( string key )
		{
			if ( null == this.treeNodeKeys )
				return null;

			// The dictionary returns null for a key that is not present.
			return(UltraTreeNode) this.treeNodeKeys[ key ];
		}

		#endregion // GetNodeByKey

		#region ImagePadding

		/// <summary>
		/// Returns or sets padding (space) around image. If the padding is set and
		/// the size of the image is larger than the default size then the size of 
		/// the image will be the sum of the padding and the size of the image.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraTree_P_ImagePadding")]
		public int ImagePadding
		{
			get
			{
				return this.imagePadding;
			}

			set
			{
				if	(value != this.imagePadding)
				{
					imagePadding = value;
					this.BumpMetricsVersion();
					NotifyPropChange( PropertyIds.ImagePadding);
				}
			}
		}


		/// <summary>
		/// Determines if the property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeImagePadding( )
		{
			// The default padding is 3. Reset and ShouldSerialize must agree on this value.
			return (this.ImagePadding != 3);
		}

		/// <summary>
		/// Resets property from user input.
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		public void ResetImagePadding( )
		{
			this.ImagePadding = 3;
			NotifyPropChange( PropertyIds.ImagePadding);
		}


		#endregion // ImagePadding

		#region InternalDeleteNodesHelper
		
		internal void InternalDeleteNodesHelper( SelectedNodesCollection nodes )
		{
			// The replacement active node is worked out before anything is removed. It relies on
			// IsMarkedForDeletion, which reads the current selection and parent chain, and both
			// change once nodes are removed. It is computed even when nothing ends up deleted, but
			// it is only applied after a removal.
			UltraTreeNode newActiveNode = this.GetNewActiveNodeAfterDeletion( this.ActiveNode );

			if ( this.hideSelection )
				this.Invalidate( );

			if ( null == nodes  || nodes.Count < 1 )
				return;

			// Always true here. The event args report that the deletion came from the selection.
			bool fromSelected = true;  // We don't support deleting nodes via the API.


			ArrayList deleteNodes = new ArrayList( 5 );
			int i;
			// Nodes whose AllowDeleteResolved is false are dropped silently. If none remain, no
			// BeforeDelete event fires and no prompt is shown.
			for ( i = 0; i < nodes.Count; i ++ )
			{
				if ( nodes[i].AllowDeleteResolved )
					deleteNodes.Add( nodes[i] );
			}

			if ( deleteNodes.Count < 1 )
				return;


			BeforeNodesDeletedEventArgs e = new BeforeNodesDeletedEventArgs((UltraTreeNode[])deleteNodes.ToArray(typeof(UltraTreeNode)), fromSelected);
			this.FireEvent(TreeEventIds.BeforeDelete, e);


			if (e.Cancel)
				return;

			// The BeforeDelete handler can turn off the confirmation prompt. Any answer other than
			// Yes aborts the deletion with no nodes removed.
			if (e.DisplayPromptMsg)
			{
				string msg;				
				msg = SR.GetString("BeforeNodesDeletedMessage", deleteNodes.Count);
				DialogResult dr = System.Windows.Forms.MessageBox.Show(msg, SR.GetString("BeforeNodesDeletedTitle"), MessageBoxButtons.YesNo, MessageBoxIcon.Question);

				if (dr != DialogResult.Yes)
					return;
			}

			// Removal runs from the last collected node back to the first. The list keeps the
			// order of the selected collection, so nodes are removed in the reverse of that order.
			for (i = deleteNodes.Count-1; i >= 0; --i) 
			{			
				((UltraTreeNode)deleteNodes[i]).Remove();
			}	

			// If the active node was not marked, the helper returned it unchanged, so this
			// assignment keeps the same node.
			if ( null != newActiveNode )
				this.ActiveNode = newActiveNode;

			this.FireEvent( TreeEventIds.AfterDelete, EventArgs.Empty );

			// Child elements are dirtied so the removed nodes' elements are rebuilt on the next
			// layout pass.
			this.UIElement.DirtyChildElements( );
		}

		#endregion // HandleDeleteKeyOnSelected
		
		#region GetNewActiveNodeAfterDeletion
		
		/// <summary>
		/// Fallback order is the node itself, then the next activateable sibling, then the previous
		/// one, then the same search starting at the parent. It returns null when it climbs past a
		/// root whose siblings are all marked. For example, with siblings A, B and C, if B and C
		/// are selected and B is active, the next sibling C is marked, so A is returned.
		/// </summary>
		internal UltraTreeNode GetNewActiveNodeAfterDeletion( UltraTreeNode node )
		{
			// Keeps the starting node so the previous-sibling and parent steps begin from it and
			// not from the node the next-sibling step reached.
			UltraTreeNode clone = node;

			if ( null == node )
				return null;

			// Is the given node still there?
			if ( !this.IsMarkedForDeletion( node ) )
				return node;

			// Is the next sibling node still there?
			//
			node = node.GetActivateableSibling( NodePosition.Next ) ;
			if ( null != node && !this.IsMarkedForDeletion( node ) )
				return node;

			// Is the previous sibling node still there?
			//
			node				= clone;
			node				= node.GetActivateableSibling( NodePosition.Previous ) ;
			
			if ( null != node && !this.IsMarkedForDeletion( node ) )
				return node;

			// What about the parent?
			//
			node				= clone;
			node				= node.Parent;

			return GetNewActiveNodeAfterDeletion( node );
		}
		#endregion // GetNewActiveNodeAfterDeletion

		#region IsMarkedForDeletion
		
		/// <summary>
		/// A node counts as marked when it is in the selection itself, or when any ancestor is
		/// selected, because removing an ancestor takes its whole subtree with it.
		/// </summary>
		internal bool IsMarkedForDeletion( UltraTreeNode node )
		{
			foreach ( UltraTreeNode n in this.SelectedNodes )
			{
				if ( node == n )
					return true;
			}

			while ( null != node )
			{
				// The loop walks up from the parent, not from the node, so the node's own Selected
				// flag is not read here. Selection membership is covered by the loop above.
				node = node.Parent;
				if ( null != node && node.Selected )
					return true;
			}
			return false;
		}

		#endregion // IsMarkedForDeletion

		#region AllowKeyboardSearch

		/// <summary>
		/// Returns or set whether the user can search by keyboard (when the tree has focus).
		/// </summary>
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LD_Ultratree_P_AllowKeyboardSearch")]
		public bool AllowKeyboardSearch
		{
			get
			{
				return this.allowKeyboardSearch;
			}

			set
			{
				this.allowKeyboardSearch = value;
				NotifyPropChange( PropertyIds.AllowKeyboardSearch );
			}
		}

		/// <summary>
		/// Determines if the property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeAllowKeyboardSearch( )
		{
			return( false == this.allowKeyboardSearch );
		}

		/// <summary>
		/// Resets property from user input.
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		public void ResetAllowKeyboardSearch( )
		{
			this.allowKeyboardSearch = true;
		}

		#endregion // AllowKeyBoardSearch

		#region AllowAutoDragScrolling

		/// <summary>
		/// Gets/sets if the tree should auto scroll while dragging items.
		/// </summary>
		[ LocalizedDescription("LD_Ultratree_P_AllowAutoDragScrolling") ]
		[ LocalizedCategory("LC_Behavior") ]
		public bool AllowAutoDragScrolling
		{
			get
			{
				return this.allowAutoDragScrolling;
			}

			set
			{
				this.allowAutoDragScrolling = value;
				this.NotifyPropChange( PropertyIds.AllowAutoDragScrolling );
			}
		}

		/// <summary>
		/// Returns true if the property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeAllowAutoDragScrolling()
		{
			return !this.allowAutoDragScrolling;
		}

		/// <summary>
		/// Resets the property to its default value.
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		public void ResetAllowAutoDragScrolling()
		{
			this.allowAutoDragScrolling = true;
		}

		#endregion // AllowAutoDragScrolling

		#region AutoDragExpandDelay

		/// <summary>
		/// Resets the AutoDragExpandDelay property
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		public void ResetAutoDragExpandDelay()
		{
			this.autoDragExpandDelay = UltraTree.AUTO_DRAG_HOVER_INTERVAL_DEFAULT; 
		}

		/// <summary>
		/// Returns or sets amount of time (in milliseconds) the mouse will hover over a collapsed node before 
		/// that node is expanded because of a drag operation.
		/// </summary>
		[ LocalizedDescription("LD_UltraTree_P_AutoDragDelay") ]
		[ LocalizedCategory("LC_Appearance") ]
		public int AutoDragExpandDelay
		{
			get
			{
				return this.autoDragExpandDelay;
			}
			set
			{
				if(value != this.autoDragExpandDelay)
				{
					// Zero is allowed. Only negative delays are rejected, and setting the current
					// value again skips validation.
					if(value < 0)
						throw new ArgumentException( SR.GetString("LE_ArgumentException_33") );

					this.autoDragExpandDelay = value;

					this.NotifyPropChange(PropertyIds.AutoDragExpandDelay);
				}
			}
		}

		/// <summary>
		/// Determines when we need to serialize the property.
		/// </summary>
		protected bool ShouldSerializeAutoDragExpandDelay()
		{
			return this.autoDragExpandDelay != UltraTree.AUTO_DRAG_HOVER_INTERVAL_DEFAULT;
		}
		
		#endregion AutoDragExpandDelay

		#region FullRowSelect

		/// <summary>
		/// Returns or sets whether the node uses the entire width of the tree (true), or only the text width (false).
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraTree_P_FullRowSelect")]
		public bool FullRowSelect
		{
			get
			{
				return this.fullRowSelect;
			}


			set
			{
				if ( value != this.fullRowSelect )
				{
					this.fullRowSelect = value;
					NotifyPropChange( PropertyIds.FullRowSelect);
					this.BumpMetricsVersion();
					((UIElement)this.ControlUIElement).DirtyChildElements();
				}
			}
		}

		/// <summary>
		/// Determines if the property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeFullRowSelect( )
		{
			bool defaultVal = true;

			return this.fullRowSelect == defaultVal;
		}

		/// <summary>
		/// Resets property from user input.
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		public void ResetFullRowSelect( )
		{
			this.fullRowSelect = false;
		}


		#endregion // FullRowSelect

		#region ImageTransparentColor
		
		/// <summary>
		/// Returns or sets the transparent color for images in nodes or in the tree. (default - transparent).
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraTree_P_ImageTransparentColor")]
		public System.Drawing.Color ImageTransparentColor
		{
			get
			{
				return this.imageTransparentColor;
			}

			set
			{
				if  ( value != imageTransparentColor )
				{
					imageTransparentColor = value;
					NotifyPropChange( PropertyIds.ImageTransparentColor);
				}
			}
		}

		/// <summary>
		/// Determines if the property needs to be serialized.
		/// </summary>
		protected internal bool ShouldSerializeImageTransparentColor()
		{
			return imageTransparentColor != Color.Transparent;
		}

		/// <summary>
		/// Resets property from user input.
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		public void ResetImageTransparentColor( )
		{
			this.ImageTransparentColor = Color.Transparent;
		}

		#endregion // ImageTransparentColor

        #region MouseEnterElement/MouseLeaveElement event support

		/// <summary>
		/// Called when the mouse pointer enters an element.
		/// </summary>
		/// <param name="e">A <see cref="T:Infragistics.Win.UIElementEventArgs"/> that contains the event data.</param>
		protected override void OnMouseEnterElement(UIElementEventArgs e)
		{
			// If we get a MouseEnterElement and MouseLeaveElement
			// for the node we are showing the tip for then we aren't
			// currently showing the editor
			if(this.showingTipForNode == null)
			{
				// Tooltips are not shown while a node is being edited, and only one tooltip is
				// tracked at a time.
				if(this.ActiveNode==null || !this.ActiveNode.IsEditing)
				{
					// Use the NodeSelectableAreaUIElement to determine the Node
					UIElement element1 = e.Element;

					if (element1 is NodeTextUIElement || element1 is EmbeddableUIElementBase)
					{
						NodeSelectableAreaUIElement nodeElem = element1.GetAncestor(typeof(NodeSelectableAreaUIElement)) as NodeSelectableAreaUIElement;

                        if ( nodeElem != null && nodeElem.Node != null )
						{
							UltraTreeNode node = nodeElem.Node;

							// Show the ToolTip if the TipStyleNodeResolved is not Hide.
							// Call ShowTooltipIfNeeded which will handle whether or not the tip
							// is to be shown based on whether it is truncated
							if(node.TipStyleNodeResolved != TipStyleNode.Hide && node.ShowTooltipIfNeeded())
								this.showingTipForNode = node;
						}
					}
					
				}
			}

		    
			// Element enter and leave events are passed on to the base only when the event manager
			// allows them.
			if (!this.EventManager.CanFireEvent(TreeEventIds.MouseEnterElement))
				return;

			base.OnMouseEnterElement (e);	
		}

		/// <summary>
		/// Called when the mouse pointer leaves an element.
		/// </summary>
		/// <param name="e">A <see cref="T:Infragistics.Win.UIElementEventArgs"/> that contains the event data.</param>
		protected override void OnMouseLeaveElement(UIElementEventArgs e)
		{
			// If we get a MouseEnterElement and MouseLeaveElement
			// for the node we are showing the tip for then we aren't
			// currently showing the editor
			if(this.showingTipForNode != null)
			{
				if(this.ActiveNode==null || !this.ActiveNode.IsEditing)
				{
					// Use the NodeSelectableAreaUIElement to determine the Node
					UIElement element1 = e.Element;

					if (element1 is NodeTextUIElement || element1 is EmbeddableUIElementBase)
					{
						// Don't need to determine if this is the right Node since we
						// only allow one Tip at a time, so if we are leaving a NodeTextUIElement
						// or EmbeddableElement then hide the Tip.
						this.showingTipForNode = null;
						this.ToolTip.Hide();
					}
				}
			}

		    
			if (!this.EventManager.CanFireEvent(TreeEventIds.MouseLeaveElement))
				return;

			base.OnMouseLeaveElement (e);	
		}


		#endregion // MouseEnterElement/MouseLeaveElement event support

		#region IsInputChar
		/// <summary>
		/// Is the char one that the control processes.
		/// </summary>
		/// <param name="charCode">Char to check.</param>
		/// <returns>True if the character is a input char and not a navigation character.</returns>
		protected override bool IsInputChar(char charCode)
		{
			// Characters typed with the Alt key held down are not input characters.
			//
			if ( ( Control.ModifierKeys & Keys.Alt ) == Keys.Alt )
				return false;

			return true;
		}
		#endregion // IsInputChar
        
		#region _On_KeyPress, _On_KeyDown, _On_KeyUp

		#region OnKeyPress

		/// <summary>
		/// Preprocesses keypresses.
		/// </summary>
		/// <param name="e">Event arguments</param>
		protected override void OnKeyPress( System.Windows.Forms.KeyPressEventArgs e)
		{
			// Give embedded editor a chance to do keypress stuff
			//
			base.OnKeyPress (e);

			if (e.Handled)
				return;

			UltraTreeNode node = this.ActiveNode;
			if (node != null && node.IsEditing)
			{
				EmbeddableEditorBase editor = node.EditorResolved;					
				// An editor that cannot take focus gets its key presses forwarded through the
				// editor owner. Marking the event handled keeps the key out of the keyboard search
				// below.
				if( editor != null && editor.IsInEditMode && !editor.CanFocus && !editor.Focused )
				{
					this.EditorOwner.RaiseKeyPress(e);
					e.Handled = true;
				}
			}


			if ( null != this.ActiveNode && 
				 !this.ActiveNode.IsEditing &&
				 this.allowKeyboardSearch )
			{
				// concatenate this keypress
				this.keyboardSearchString += e.KeyChar.ToString( );
		
				// find this string
				node = this.FindNodeFromActiveNode( this.keyboardSearchString );

				// if key, text of first child is different from 2 char long of activenode 
				// than active node will be changed. Small fix.
				int searchLength = this.keyboardSearchString.Length;
				bool changeActiveNode = true;
				// If the match shares the typed prefix with the current active node, ignoring
				// case, the active node stays. This keeps a later keystroke from jumping away from
				// a node that still matches.
				if (node != null && searchLength > 1
					&& searchLength <= node.Text.Length && searchLength <= this.ActiveNode.Text.Length)
				{
					string nodeText = node.Text.Substring(0, searchLength).ToLower(CultureInfo.CurrentCulture);
					string activeNodeText = this.ActiveNode.Text.Substring(0, searchLength).ToLower(CultureInfo.CurrentCulture);
					if (nodeText == activeNodeText)
						changeActiveNode = false;
				}

				if ( null != node )
				{
					if(changeActiveNode)
					{
						// Pass in false for nExtendSelectionTo and nToggleSelection
						this.SelectNode( node, false, false );

						// call function of scroll active cell into view
						this.ScrollNodeIntoView( node, true );
					}
				}

				// The timer is created and wired only once, and it is reused afterwards.
				if ( null == this.keyboardTimer )
				{
					// Create a new node based timer
					//
					this.keyboardTimer = Infragistics.Win.UltraWinTree.Utilities.CreateTimer();

					//Set the interval
					this.keyboardTimer.Enabled  = false;
					this.keyboardTimer.Interval = KEYBOARD_SEARCH_INTERVAL;
					
					// wire the hittest timer event
					//
					this.keyboardTimerTickHandler = new System.EventHandler( this.OnKeyboardTimerTick );
					this.keyboardTimer.Tick += this.keyboardTimerTickHandler;

					// start the timer
					//
					this.keyboardTimer.Enabled = true;
				}
			}
		}

		#endregion // OnKeyPress

		#region OnKeyDown

		/// <summary>
		/// Preprocesses keydowns.
		/// </summary>
		/// <param name="e">Event parameters.</param>
		protected override void OnKeyDown(System.Windows.Forms.KeyEventArgs e)
		{
			// Give embedded editor a chance to do keydown stuff
			//
			base.OnKeyDown (e);

			if (e.Handled)
				return;

			UltraTreeNode node = this.ActiveNode;
			if (node != null && node.IsEditing)
			{
				EmbeddableEditorBase editor = node.EditorResolved;					
				if( editor != null && editor.IsInEditMode && !editor.CanFocus && !editor.Focused && editor.IsInputKey(e.KeyData) )
				{
					this.EditorOwner.RaiseKeyDown(e);
					e.Handled = true;
				}
			}
		}
		#endregion // OnKeyDown

		#region OnKeyUp

		/// <summary>
		/// Preprocesses keyups.
		/// </summary>
		/// <param name="e">Event parameters.</param>
		protected override void OnKeyUp(System.Windows.Forms.KeyEventArgs e)
		{
			// Give embedded editor a chance to do keyUp stuff
			//
			base.OnKeyUp (e);

			if (e.Handled)
				return;

			UltraTreeNode node = this.ActiveNode;
			if (node != null && node.IsEditing)
			{
				EmbeddableEditorBase editor = node.EditorResolved;					
				if( editor != null && editor.IsInEditMode && !editor.CanFocus && !editor.Focused && editor.IsInputKey(e.KeyData) )
				{
					this.EditorOwner.RaiseKeyUp(e);
					e.Handled = true;
				}
			}
		}
		#endregion // OnKeyUp
		#endregion // _On_KeyPress, _On_KeyDown, _On_KeyUp

		#endregion // Shared methods, properties, fields
	}
}
