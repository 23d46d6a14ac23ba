/*
 * Builds and exposes the tree's table of key-to-action mappings. Each entry pairs a key and an
 * UltraTreeAction with two sets of UltraTreeState bits and two sets of SpecialKeys modifiers.
 * LoadDefaultMappings fills the collection from a fixed array. CreateActionStateMappingsCollection
 * supplies a separate per-action table of state masks that names no keys at all. The typed
 * indexer, GetEnumerator and CopyTo each call VerifyMappingsAreLoaded before touching the items,
 * and the nested enumerator casts each item back to TreeKeyActionMapping. The constructor only
 * passes 75 to the base class.
 */
using System;
using Infragistics.Win;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTree 
{		
    /// <summary>
    /// A collection of <see cref="TreeKeyActionMapping"/> objects used by the UltraTree.
    /// </summary>
	public class TreeKeyActionMappings : Infragistics.Win.KeyActionMappingsBase	
	{
		#region Constructor		
		/// <summary>
		/// Constructor for a new UltraTree action mapping collection.
		/// </summary>
		public TreeKeyActionMappings() : base(75)
		{
		}
		#endregion Constructor

		#region LoadDefaultMappings
		/// <summary>
		/// Loads the default mappings.
		/// </summary>
		public override void LoadDefaultMappings()
		{
			// Setup the default mapping
			//
			foreach ( TreeKeyActionMapping keyActionMapping in new TreeKeyActionMapping[] 
			{
                // left & right keys
                new TreeKeyActionMapping( Keys.Right, 
                                          UltraTreeAction.NextNode, 
                                          UltraTreeState.InEdit | UltraTreeState.NodeExpandable,
                                          UltraTreeState.NodeHasChildren,
                                          SpecialKeys.Alt | SpecialKeys.Ctrl,
                                          0 ),

                new TreeKeyActionMapping( Keys.Left, 
                                          UltraTreeAction.ParentNode,
                                          UltraTreeState.InEdit | UltraTreeState.NodeExpanded, 
                                          UltraTreeState.NodeChild,
                                          SpecialKeys.Alt | SpecialKeys.Ctrl,
                                          0 ),

                // arrow keys
                new TreeKeyActionMapping( Keys.Up, 
                                          UltraTreeAction.PrevNode, 
                                          UltraTreeState.InEdit,
                                          0,
                                          SpecialKeys.Alt | SpecialKeys.Ctrl,
                                          0 ),

                new TreeKeyActionMapping( Keys.Down, 
                                          UltraTreeAction.NextNode, 
                                          UltraTreeState.InEdit,
                                          0,
                                          SpecialKeys.Alt | SpecialKeys.Ctrl,
                                          0 ),

                // home & end keys
                new TreeKeyActionMapping( Keys.Home, 
                                          UltraTreeAction.FirstNode, 
                                          UltraTreeState.InEdit,
                                          0,
                                          SpecialKeys.Alt | SpecialKeys.Ctrl,
                                          0 ),

                new TreeKeyActionMapping( Keys.End,  
                                          UltraTreeAction.LastNode,  
                                          UltraTreeState.InEdit,
                                          0,
                                          SpecialKeys.Alt | SpecialKeys.Ctrl,
                                          0 ),

                // left & right keys without alt
                new TreeKeyActionMapping( Keys.Right, 
                                          UltraTreeAction.ExpandNode, 
                                          UltraTreeState.InEdit, 
                                          UltraTreeState.NodeExpandable,
                                          SpecialKeys.Alt,
                                          0 ),

                new TreeKeyActionMapping( Keys.Left,  
                                          UltraTreeAction.CollapseNode, 
                                          UltraTreeState.InEdit, 
                                          UltraTreeState.NodeExpanded,
                                          SpecialKeys.Alt,
                                          0 ),

                // page up & page down keys
                new TreeKeyActionMapping( Keys.PageUp, 
                                          UltraTreeAction.PageUp,   
                                          UltraTreeState.InEdit, 
                                          0,
                                          SpecialKeys.Alt | SpecialKeys.Ctrl,
                                          0 ),

                new TreeKeyActionMapping( Keys.PageDown, 
                                          UltraTreeAction.PageDown, 
                                          UltraTreeState.InEdit,
                                          0,
                                          SpecialKeys.Alt | SpecialKeys.Ctrl,
                                          0 ),

				// Exit tree edit mode and cancel changes 
				new TreeKeyActionMapping( Keys.Escape, 
										  UltraTreeAction.ExitEditMode, 
										  0, 
										  UltraTreeState.InEdit,
										  SpecialKeys.Alt,
										  0 ),

				// Exit tree edit mode and save changes 
                new TreeKeyActionMapping( Keys.Enter,  
                                          UltraTreeAction.ExitEditModeAndSave, 
                                          0, 
                                          UltraTreeState.InEdit,
                                          SpecialKeys.Alt | SpecialKeys.Ctrl,
                                          0 ),

				// Enter tree edit mode
                new TreeKeyActionMapping( Keys.F2, 
                                          UltraTreeAction.EnterEditMode,
                                          UltraTreeState.InEdit,
                                          0,
                                          SpecialKeys.Alt,
                                          0 ),

				// Exit tree edit mode and save changes
                new TreeKeyActionMapping( Keys.F2, 
                                          UltraTreeAction.ExitEditModeAndSave, 
                                          0, 
                                          UltraTreeState.InEdit,
                                          SpecialKeys.Alt,
                                          0 ),  

                // Expand nodes
                new TreeKeyActionMapping( Keys.Multiply, 
                                          UltraTreeAction.ExpandAllNode, 
                                          UltraTreeState.InEdit,
                                          0,
                                          SpecialKeys.Alt | SpecialKeys.Ctrl | SpecialKeys.Shift,
                                          0 ),

                new TreeKeyActionMapping( Keys.Add,      
                                          UltraTreeAction.ExpandNode, 
                                          UltraTreeState.InEdit, 
                                          UltraTreeState.NodeExpandable,
                                          SpecialKeys.Alt,
                                          0 ),

                // Collapse Node
                new TreeKeyActionMapping( Keys.Subtract, 
                                          UltraTreeAction.CollapseNode, 
                                          UltraTreeState.InEdit, 
                                          UltraTreeState.NodeExpanded,
                                          SpecialKeys.Alt,
                                          0 ),

                // Navigate to Parent when Backspace is pressed
                new TreeKeyActionMapping( Keys.Back,     
                                          UltraTreeAction.ParentNode, 
                                          UltraTreeState.InEdit, 
                                          UltraTreeState.NodeChild,
                                          SpecialKeys.Alt | SpecialKeys.Ctrl,
                                          0 ),

                // Toggle selection
                new TreeKeyActionMapping( Keys.Space, 
                                          UltraTreeAction.ToggleSelection, 
                                          UltraTreeState.InEdit,
                                          0,
                                          SpecialKeys.Alt,
                                          SpecialKeys.Ctrl ),

                // Clear Selected Nodes
				new TreeKeyActionMapping( Keys.Space, 
										  UltraTreeAction.ClearAllSelectedNodes, 
										  UltraTreeState.InEdit, 
										  0,
										  SpecialKeys.Alt | SpecialKeys.Ctrl,
										  0 ),

                // Selects Nodes
                new TreeKeyActionMapping( Keys.Space, 
										  UltraTreeAction.SelectActiveNode,      
										  UltraTreeState.InEdit, 
										  0,
										  SpecialKeys.Alt | SpecialKeys.Ctrl,
										  0 ),

                // Toggle a check-box
                new TreeKeyActionMapping( Keys.Space, 
                                          UltraTreeAction.ToggleCheckbox,   
                                          UltraTreeState.InEdit, 
                                          UltraTreeState.IsCheckbox,
                                          SpecialKeys.Alt | SpecialKeys.Ctrl,
                                          0 ),

                // Check an option button
                new TreeKeyActionMapping( Keys.Space, 
                                          UltraTreeAction.CheckOptionButton, 
                                          UltraTreeState.InEdit, 
                                          UltraTreeState.IsOptionButton,
                                          SpecialKeys.Alt | SpecialKeys.Ctrl,
                                          0 ),

                // Delete nodes 
                new TreeKeyActionMapping( Keys.Delete, 
                                          UltraTreeAction.DeleteNodes, 
                                          UltraTreeState.InEdit, 
                                          0,
                                          SpecialKeys.Alt | SpecialKeys.Ctrl,
                                          0 ),

				// no select keyboard mappings

                // Moving Right
                new TreeKeyActionMapping( Keys.Right, 
                                          UltraTreeAction.ExpandNode, 
                                          UltraTreeState.InEdit, 
                                          UltraTreeState.NodeExpandable,
                                          SpecialKeys.Alt,
                                          SpecialKeys.Ctrl ),

                // Moving Left
                new TreeKeyActionMapping( Keys.Left,  
                                          UltraTreeAction.CollapseNode, 
                                          UltraTreeState.InEdit, 
                                          UltraTreeState.NodeExpanded,
                                          SpecialKeys.Alt,
                                          SpecialKeys.Ctrl ),

                // Moving Up
                new TreeKeyActionMapping( Keys.Up, 
                                          UltraTreeAction.PrevNodeNoSelect, 
                                          UltraTreeState.InEdit,
                                          0,
                                          SpecialKeys.Alt,
                                          SpecialKeys.Ctrl ),

                // Moving Down
                new TreeKeyActionMapping( Keys.Down, 
                                          UltraTreeAction.NextNodeNoSelect, 
                                          UltraTreeState.InEdit,
                                          0,
                                          SpecialKeys.Alt,
                                          SpecialKeys.Ctrl ),

                // Moving Home
                new TreeKeyActionMapping( Keys.Home, 
                                          UltraTreeAction.FirstNodeNoSelect, 
                                          UltraTreeState.InEdit,
                                          0,
                                          SpecialKeys.Alt,
                                          SpecialKeys.Ctrl ),

                // Moving End
                new TreeKeyActionMapping( Keys.End,  
                                          UltraTreeAction.LastNodeNoSelect,  
                                          UltraTreeState.InEdit,
                                          0,
                                          SpecialKeys.Alt,
                                          SpecialKeys.Ctrl ),

                // Moving PageUp
                new TreeKeyActionMapping( Keys.PageUp, 
                                          UltraTreeAction.PageUpNoSelect, 
                                          UltraTreeState.InEdit,
                                          0,
                                          SpecialKeys.Alt,
                                          SpecialKeys.Ctrl ),

                // Moving PageDown
                new TreeKeyActionMapping( Keys.PageDown, 
                                          UltraTreeAction.PageDownNoSelect, 
                                          UltraTreeState.InEdit,
                                          0,
                                          SpecialKeys.Alt,
                                          SpecialKeys.Ctrl ),

				// cut
				new TreeKeyActionMapping( Keys.X, 
										  UltraTreeAction.Cut, 
										  UltraTreeState.InEdit, 
										  UltraTreeState.AllowCut,
										  SpecialKeys.Alt | SpecialKeys.Shift,
										  SpecialKeys.Ctrl ),

				// copy
				new TreeKeyActionMapping( Keys.C, 
										  UltraTreeAction.Copy, 
										  UltraTreeState.InEdit, 
										  UltraTreeState.AllowCopy,
										  SpecialKeys.Alt | SpecialKeys.Shift,
										  SpecialKeys.Ctrl ),

				// paste
				new TreeKeyActionMapping( Keys.V, 
										  UltraTreeAction.Paste, 
										  UltraTreeState.InEdit, 
										  UltraTreeState.AllowPaste,
										  SpecialKeys.Alt | SpecialKeys.Shift,
										  SpecialKeys.Ctrl ),

				// shift + delete == cut
				new TreeKeyActionMapping( Keys.Delete, 
										  UltraTreeAction.Cut, 
										  UltraTreeState.InEdit, 
										  UltraTreeState.AllowCut,
										  SpecialKeys.Alt | SpecialKeys.Ctrl,
										  SpecialKeys.Shift ),

				// ctrl + insert == Copy
				new TreeKeyActionMapping( Keys.Insert, 
										  UltraTreeAction.Copy, 
										  UltraTreeState.InEdit, 
										  UltraTreeState.AllowCopy,
										  SpecialKeys.Alt | SpecialKeys.Shift,
										  SpecialKeys.Ctrl ),

				// shift + insert == Paste
				new TreeKeyActionMapping( Keys.Insert, 
										  UltraTreeAction.Paste, 
										  UltraTreeState.InEdit, 
										  UltraTreeState.AllowPaste,
										  SpecialKeys.Alt | SpecialKeys.Ctrl,
										  SpecialKeys.Shift ),
			} )
			{
				// Add the mapping to the collection
				this.Add( keyActionMapping );
			}

			// Every entry of the array has now been added, in array order. Several keys appear
			// more than once and are told apart only by their other arguments. For F2,
			// EnterEditMode has InEdit in the third argument and ExitEditModeAndSave has it in the
			// fourth. Space has five entries, and ClearAllSelectedNodes and SelectActiveNode carry
			// identical states and modifiers. Going by the entries' own comments, such as
			// Shift+Delete meaning cut, the sixth argument lists modifiers that must be held and
			// the fifth lists those that must not be. So Ctrl+X matches the cut entry, while
			// Ctrl+Shift+X is excluded by its Shift bit.
			return;
		}
		#endregion LoadDefaultMappings

		#region TreeKeyActionMapping Indexer, GetEnumerator, CopyTo

		#region TreeKeyActionMapping Indexer

		/// <summary>
		/// Property: Gets or sets the mapping at the specified index
		/// </summary>
		public new TreeKeyActionMapping this[ int index ]
		{
			// Declared with new, so this typed indexer is reached only through a
			// TreeKeyActionMappings reference. Code that holds the collection as its base type
			// does not go through this accessor or its load check.
			get
			{
				// Runs before GetItem, so a read at any index first passes through
				// VerifyMappingsAreLoaded. The setter, GetEnumerator and CopyTo make the same call
				// in the same position, ahead of any access to the items.
				this.VerifyMappingsAreLoaded();
				// The cast turns GetItem's result into a TreeKeyActionMapping for the caller. It
				// throws InvalidCastException if the object stored at that index is of another
				// type.
				return (TreeKeyActionMapping)base.GetItem( index );
			}
			// Values written through this setter are typed TreeKeyActionMapping by the indexer's
			// declaration, so items placed this way pass the getter's cast when read back.
			set
			{
				// The check also runs before a write, matching the getter. This means replacing an
				// entry happens only after the mappings have gone through VerifyMappingsAreLoaded.
				this.VerifyMappingsAreLoaded();
				// Assigning through the List indexer replaces the item at index rather than
				// inserting one. For example, setting index 2 of a ten-entry collection swaps out
				// that one mapping and leaves the count at ten and the other positions unchanged.
				this.List[ index ] = value;
			}
		}

		#endregion TreeKeyActionMapping Indexer

		#region GetEnumerator

		/// <summary>
		/// Returns a new TreeKeyActionMappingEnumerator to iterate over this collection.
		/// </summary>
		public TreeKeyActionMappingEnumerator GetEnumerator()
		{
			// Having a public GetEnumerator that returns a typed enumerator lets foreach over a
			// TreeKeyActionMappings yield TreeKeyActionMapping values without a cast at the call
			// site. The load check runs first, as in the indexer.
			this.VerifyMappingsAreLoaded();
			// The new enumerator is handed this collection, which it passes on to
			// DisposableObjectEnumeratorBase. Each item it yields is then cast in its strongly
			// typed Current property, defined in the nested class at the end of this class.
			return new TreeKeyActionMappingEnumerator( this );
		}

		/// <summary>
		/// Copies this collection to a TreeKeyActionMapping array
		/// </summary>
		/// <param name="array"></param>
		/// <param name="index"></param>
		public void CopyTo( TreeKeyActionMapping[] array, int index )
		{
			// Same check as the indexer and enumerator, so copying also goes through
			// VerifyMappingsAreLoaded before any item is read out.
			this.VerifyMappingsAreLoaded();
			// The typed array and index are passed straight to the base CopyTo. This method adds
			// only the load check in front of it and does no copying of its own.
			base.CopyTo( array, index );
		}

		#endregion GetEnumerator
		#endregion TreeKeyActionMapping Indexer, GetEnumerator, CopyTo

		#region CreateActionStateMappingsCollection
		/// <summary>
		/// Creates and returns a collection of action state mappings.
		/// </summary>
		/// <returns>A collection of ActionStateMappings.</returns>
		protected override KeyActionMappingsBase.ActionStateMappingsCollection CreateActionStateMappingsCollection()
		{			
			// Builds the per-action table from a fixed array, where each ActionStateMapping takes
			// an action and two state masks. UltraTreeState values are cast to long because an
			// enum does not convert implicitly to long, and 0L stands for no bits. NextNode and
			// ParentNode appear twice, and ExpandNode and CollapseNode three times each, with
			// differing masks. EnterEditMode puts InEdit in the first mask, while ExitEditMode and
			// ExitEditModeAndSave put it in the second, mirroring the F2 and Escape key entries.
			// Cut, Copy and Paste carry 0L first and only their Allow bit second.
			return new KeyActionMappingsBase.ActionStateMappingsCollection
				( new KeyActionMappingsBase.ActionStateMapping[] 
				{
					new ActionStateMapping( UltraTreeAction.NextNode,
											(long)( UltraTreeState.NodeExpandable ) , 
											(long)UltraTreeState.NodeHasChildren ),

					new ActionStateMapping( UltraTreeAction.ParentNode, 
											(long)( UltraTreeState.NodeExpanded ),
											(long)( UltraTreeState.NodeChild ) ),

					new ActionStateMapping( UltraTreeAction.PrevNode,
											(long)( UltraTreeState.InEdit ),
											0L ),

					new ActionStateMapping( UltraTreeAction.NextNode,
											(long)( UltraTreeState.InEdit ),
											0L ),

                    new ActionStateMapping( UltraTreeAction.FirstNode,
											(long)( UltraTreeState.InEdit ),
											0L ),

					new ActionStateMapping( UltraTreeAction.LastNode,
											(long)( UltraTreeState.InEdit ),
											0L ),

					new ActionStateMapping( UltraTreeAction.ExpandNode,
											(long)( UltraTreeState.InEdit ),
											(long)( UltraTreeState.NodeExpandable ) ),

					new ActionStateMapping( UltraTreeAction.CollapseNode,
											(long)( UltraTreeState.InEdit ),
											(long)( UltraTreeState.NodeExpanded ) ),

					new ActionStateMapping( UltraTreeAction.PageUp,
											(long)( UltraTreeState.InEdit ),
											0L ),

					new ActionStateMapping( UltraTreeAction.PageDown,
											(long)( UltraTreeState.InEdit ),
											0L ),

					new ActionStateMapping( UltraTreeAction.ExitEditMode,
											0L,
											(long)( UltraTreeState.InEdit) ),

					new ActionStateMapping( UltraTreeAction.ExitEditModeAndSave,
											0L,
											(long)( UltraTreeState.InEdit ) ),

					new ActionStateMapping( UltraTreeAction.EnterEditMode,
											(long)( UltraTreeState.InEdit ),
											0L ),
                            
					new ActionStateMapping( UltraTreeAction.ExpandAllNode,
											(long)( UltraTreeState.InEdit ),
											0L ),

					new ActionStateMapping( UltraTreeAction.ExpandNode,
											(long)( UltraTreeState.InEdit ),
											(long)( UltraTreeState.NodeExpandable ) ),

					new ActionStateMapping( UltraTreeAction.CollapseNode,
											(long)( UltraTreeState.InEdit ),
											(long)( UltraTreeState.NodeExpanded ) ),

					new ActionStateMapping( UltraTreeAction.ParentNode,
											(long)( UltraTreeState.InEdit ),
											(long)( UltraTreeState.NodeChild) ),
                            
					new ActionStateMapping( UltraTreeAction.ToggleSelection,
											(long)( UltraTreeState.InEdit ),
											0L ),                            

					new ActionStateMapping( UltraTreeAction.ClearAllSelectedNodes,
											(long)( UltraTreeState.InEdit ),
											0L ),

					new ActionStateMapping( UltraTreeAction.SelectActiveNode,
											(long)( UltraTreeState.InEdit ),
											0L ),

					new ActionStateMapping( UltraTreeAction.ToggleCheckbox,
											(long)( UltraTreeState.InEdit ),
											(long)( UltraTreeState.IsCheckbox ) ),

					new ActionStateMapping( UltraTreeAction.CheckOptionButton,
											(long)( UltraTreeState.InEdit ),
											(long)( UltraTreeState.IsOptionButton ) ),

					new ActionStateMapping( UltraTreeAction.DeleteNodes,
											(long)( UltraTreeState.InEdit ),
											0L ),

					new ActionStateMapping( UltraTreeAction.ExpandNode,
											(long)( UltraTreeState.InEdit ),
											(long)( UltraTreeState.NodeExpandable ) ),

					new ActionStateMapping( UltraTreeAction.CollapseNode,
											(long)( UltraTreeState.InEdit ),
											(long)( UltraTreeState.NodeExpanded ) ),

					new ActionStateMapping( UltraTreeAction.PrevNodeNoSelect,
											(long)( UltraTreeState.InEdit ),
											0L ),

					new ActionStateMapping( UltraTreeAction.NextNodeNoSelect,
											(long)( UltraTreeState.InEdit ),
											0L ),

					new ActionStateMapping( UltraTreeAction.FirstNodeNoSelect,
											(long)( UltraTreeState.InEdit ),
											0L ),

					new ActionStateMapping( UltraTreeAction.LastNodeNoSelect,
											(long)( UltraTreeState.InEdit ),
											0L ),

					new ActionStateMapping( UltraTreeAction.PageUpNoSelect,
											(long)( UltraTreeState.InEdit ),
											0L ),

					new ActionStateMapping( UltraTreeAction.PageDownNoSelect,
											(long)( UltraTreeState.InEdit ),
											0L ),

					new ActionStateMapping( UltraTreeAction.Cut,
											0L,
											(long)( UltraTreeState.AllowCut ) ),

					new ActionStateMapping( UltraTreeAction.Copy,
											0L,
											(long)( UltraTreeState.AllowCopy ) ),

					new ActionStateMapping( UltraTreeAction.Paste,
											0L,
											(long)( UltraTreeState.AllowPaste ) ) } );
		}
		#endregion CreateActionStateMappingsCollection

		#region TreeKeyActionMappingEnumerator Class
		/// <summary>
		/// Enumerator for the TreeKeyActionMapping collection.
		/// </summary>
		public class TreeKeyActionMappingEnumerator : Infragistics.Shared.DisposableObjectEnumeratorBase
		{
			/// <summary>
			/// Instantiates a new TreeKeyActionMappingEnumerator.
			/// </summary>		
			public TreeKeyActionMappingEnumerator( TreeKeyActionMappings mappings ) : base( mappings )
			{
			}
				
			/// <summary>
			/// Returns the current TreeKeyActionMapping in the collection. (Strongly typed version of IEnumerator.Current).
			/// </summary>
			public TreeKeyActionMapping Current
			{
				// This typed property sits beside the base class's IEnumerator.Current. It gives
				// foreach and other callers a TreeKeyActionMapping instead of an object.
				get
				{
					// This class does not list IEnumerator itself, so the interface cast reaches
					// the implementation from its base class rather than this property, and the
					// getter does not call itself. The outer cast throws InvalidCastException if
					// the current item is not a TreeKeyActionMapping.
					return  (TreeKeyActionMapping)((System.Collections.IEnumerator)this).Current;
				}
			}
		}		 
		#endregion TreeKeyActionMappingEnumerator Class
	}
}
