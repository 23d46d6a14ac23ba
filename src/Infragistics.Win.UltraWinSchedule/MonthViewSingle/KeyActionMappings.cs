/*
 * Builds the single-month view's default keyboard map and a matching table of which control states
 * allow each action. LoadDefaultMappings adds seventeen key mappings in a fixed order. Each
 * mapping ties a key to an action and lists the states and modifier keys that must be absent or
 * present. CreateActionStateMappingsCollection returns seventeen state rules, one per action, that
 * give each action's blocking and required states without a key. The indexer and GetEnumerator run
 * VerifyMappingsAreLoaded before touching the list, so reading or enumerating a new collection
 * goes through the load step first, and the nested enumerator only casts the base enumerator's
 * items to KeyActionMapping.
 */
using System;
using System.Windows.Forms;

using Infragistics.Win.UltraWinSchedule;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinSchedule.MonthViewSingle
{
    #region KeyActionMappings Class

    /// <summary>
    /// Represents a collection of <see cref="KeyActionMapping"/> instances.
    /// </summary>
    public class KeyActionMappings : KeyActionMappingsBase
    {
        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="KeyActionMappings"/> class.
        /// </summary>
        public KeyActionMappings() : base(75) 
        {
        }

        #endregion // Constructor

        #region Methods

        #region Public

        /// <summary>
        /// Loads the default key-action mappings for an <see cref="UltraMonthViewSingle"/> control.
        /// </summary>
        public override void LoadDefaultMappings()
        {
            // Each entry reads: key, action, state that blocks it, state that must be present,
            // modifiers that block it, modifiers that must be held.
            KeyActionMapping[] defaultMappings = new KeyActionMapping[] {
                new KeyActionMapping( 
                        Keys.Right,
                        UltraMonthViewSingleAction.NextDay,
                        UltraMonthViewSingleState.ActivityInEditMode,
                        UltraMonthViewSingleState.Day | UltraMonthViewSingleState.NextDayIsInMinMaxRange,
                        SpecialKeys.Alt,
                        SpecialKeys.None
                ),
                new KeyActionMapping( 
                        Keys.Left,
                        UltraMonthViewSingleAction.PreviousDay,
                        UltraMonthViewSingleState.ActivityInEditMode,
                        UltraMonthViewSingleState.Day | UltraMonthViewSingleState.PreviousDayIsInMinMaxRange,
                        SpecialKeys.Alt,
                        SpecialKeys.None
                ),
                new KeyActionMapping( 
                        Keys.Up,
                        UltraMonthViewSingleAction.SameDayOfWeekInPreviousWeek,
                        UltraMonthViewSingleState.ActivityInEditMode,
                        UltraMonthViewSingleState.Day,
                        SpecialKeys.Alt,
                        SpecialKeys.None
                ),
                new KeyActionMapping( 
                        Keys.Down,
                        UltraMonthViewSingleAction.SameDayOfWeekInNextWeek,
                        UltraMonthViewSingleState.ActivityInEditMode,
                        UltraMonthViewSingleState.Day,
                        SpecialKeys.Alt,
                        SpecialKeys.None
                ),
                new KeyActionMapping( 
                        Keys.Home,
                        UltraMonthViewSingleAction.FirstDayInWeek,
                        UltraMonthViewSingleState.ActivityInEditMode | UltraMonthViewSingleState.DayFirstInWeek,
                        UltraMonthViewSingleState.Day,
                        SpecialKeys.Alt,
                        SpecialKeys.None
                ),
                new KeyActionMapping( 
                        Keys.End,
                        UltraMonthViewSingleAction.LastDayInWeek,
                        UltraMonthViewSingleState.ActivityInEditMode,
                        UltraMonthViewSingleState.Day,
                        SpecialKeys.Alt,
                        SpecialKeys.None
                ),
                new KeyActionMapping( 
                        Keys.PageUp,
                        UltraMonthViewSingleAction.ScrollUpByLargeChange,
                        UltraMonthViewSingleState.ActivityInEditMode,
                        UltraMonthViewSingleState.Day,
                        SpecialKeys.Alt,
                        SpecialKeys.None
                ),
                new KeyActionMapping( 
                        Keys.PageDown,
                        UltraMonthViewSingleAction.ScrollDownByLargeChange,
                        UltraMonthViewSingleState.ActivityInEditMode,
                        UltraMonthViewSingleState.Day,
                        SpecialKeys.Alt,
                        SpecialKeys.None
                ),
                new KeyActionMapping( 
                        Keys.Tab,
                        UltraMonthViewSingleAction.NextActivityByTab,
                        UltraMonthViewSingleState.None,
                        UltraMonthViewSingleState.Day,
                        SpecialKeys.Alt | SpecialKeys.Shift,
                        SpecialKeys.None
                ),
                new KeyActionMapping( 
                        Keys.Tab,
                        UltraMonthViewSingleAction.PreviousActivityByTab,
                        UltraMonthViewSingleState.None,
                        UltraMonthViewSingleState.Day,
                        SpecialKeys.Alt,
                        SpecialKeys.Shift
                ),
                new KeyActionMapping( 
                        Keys.Space,
                        UltraMonthViewSingleAction.ToggleDaySelection,
                        UltraMonthViewSingleState.ActivityInEditMode,
                        UltraMonthViewSingleState.Day,
                        SpecialKeys.Alt | SpecialKeys.Shift,
                        SpecialKeys.Ctrl
                ),
                new KeyActionMapping( 
                        Keys.F2,
                        UltraMonthViewSingleAction.EnterEditMode,
                        UltraMonthViewSingleState.ActivityInEditMode | UltraMonthViewSingleState.ActivityIsLocked,
                        UltraMonthViewSingleState.Day,
                        SpecialKeys.Alt | SpecialKeys.Ctrl | SpecialKeys.Shift,
                        SpecialKeys.None
                ),
                new KeyActionMapping( 
                        Keys.Escape,
                        UltraMonthViewSingleAction.ExitEditModeAndCancelChanges,
                        UltraMonthViewSingleState.None,
                        UltraMonthViewSingleState.ActivityInEditMode,
                        SpecialKeys.Alt | SpecialKeys.Ctrl | SpecialKeys.Shift,
                        SpecialKeys.None
                ),
                new KeyActionMapping( 
                        Keys.Enter,
                        UltraMonthViewSingleAction.DisplayAppointmentDialog,
                        UltraMonthViewSingleState.ActivityInEditMode | UltraMonthViewSingleState.PivotItemIsDay,
                        UltraMonthViewSingleState.PivotItemIsActivity | UltraMonthViewSingleState.SelectedAppointments | UltraMonthViewSingleState.AutoAppointmentDialogEnabled,
                        SpecialKeys.Alt | SpecialKeys.Ctrl | SpecialKeys.Shift,
                        SpecialKeys.None
                ),
                new KeyActionMapping( 
                        Keys.Enter,
                        UltraMonthViewSingleAction.ExitEditModeAndSaveChanges,
                        UltraMonthViewSingleState.NoteInEditMode,
                        UltraMonthViewSingleState.ActivityInEditMode,
                        SpecialKeys.Alt | SpecialKeys.Ctrl | SpecialKeys.Shift,
                        SpecialKeys.None
                ),
                new KeyActionMapping( 
                        Keys.Enter,
                        UltraMonthViewSingleAction.AddNewAppointment,
                        UltraMonthViewSingleState.ActivityInEditMode,
                        UltraMonthViewSingleState.Day | UltraMonthViewSingleState.NoSelectedActivities,
                        SpecialKeys.Alt | SpecialKeys.Ctrl | SpecialKeys.Shift,
                        SpecialKeys.None
                ),
                new KeyActionMapping( 
                        Keys.Delete,
                        UltraMonthViewSingleAction.RemoveSelectedActivities,
                        UltraMonthViewSingleState.ActivityInEditMode | UltraMonthViewSingleState.PivotItemIsDay,
                        UltraMonthViewSingleState.PivotItemIsActivity,
                        SpecialKeys.Alt | SpecialKeys.Ctrl | SpecialKeys.Shift,
                        SpecialKeys.None
                )
            };

            // Order is kept, so among mappings for the same key the earlier one is found first
            // when several could match.
            foreach (KeyActionMapping mapping in defaultMappings) 
                this.Add(mapping);

        }

        #endregion // Public

        #endregion // Methods

        #region Properties

        #region Public

        /// <summary>
        /// Gets or sets the specified <see cref="KeyActionMapping"/> instance.
        /// </summary>
        /// <param name="index">Requested position in the collection.</param>
        /// <returns>Value at the requested position in the collection.</returns>
        public KeyActionMapping this[ int index ] 
        {
            // Both accessors run the load check before using the index, so an index that is valid
            // for the default set can be read or written on a collection that no caller has filled
            // yet.
            get
            {
                // Mappings load on first access, so a freshly constructed collection already holds
                // the defaults when read.
                this.VerifyMappingsAreLoaded();
                // GetItem yields an untyped item from the base collection. The cast gives callers
                // a KeyActionMapping and throws InvalidCastException if some other type is stored
                // at that position.
                return (KeyActionMapping)this.GetItem(index);
            }
            
            // In a collection holding only the defaults, indexes follow the order of
            // LoadDefaultMappings. Index 0 is Right, 8 and 9 are the two Tab entries, 13 to 15 are
            // the three Enter entries for the appointment dialog, saving an edit and adding an
            // appointment, and 16 is Delete.
            set
            {
                // Loading first means the write replaces a default entry at that position; on a
                // list that had not been loaded, the same index could be out of range.
                this.VerifyMappingsAreLoaded();
                // The entry is replaced in place, so the count stays the same and the entry keeps
                // both its position and its place among the other mappings for the same key.
                this.List[ index ] = value;
            }
        }

        /// <summary>
        /// Returns an enumerator for this collection.
        /// </summary>
        /// <returns>An instance of a KeyActionMappingEnumerator class.</returns>
        public KeyActionMappingEnumerator GetEnumerator()
        {
            // The same load check as in the indexer, so a foreach over a new collection visits the
            // default mappings in the order they were added.
            this.VerifyMappingsAreLoaded();
            // Because this method returns the typed enumerator, a C# foreach binds to it and
            // receives KeyActionMapping values through the typed Current, so the caller needs no
            // cast.
            return new KeyActionMappingEnumerator( this );
        }

        /// <summary>
        /// Copies the contents of this collection to the specified one-dimensional array.
        /// </summary>
        /// <param name="array">One-dimensional array to which the contents of the collection will
        /// be copied. The array must have zero-based indexing and must be big enough to accommodate
        /// the entire collection.</param>
        /// <param name="index">The zero-based index in this collection at which copying should begin.</param>
        public void CopyTo( KeyActionMapping[] array, int index )
        {
            // The typed parameter narrows the target to a KeyActionMapping array. The copying
            // itself, and any bounds or size checks on array and index, are left to the base
            // implementation.
            base.CopyTo( array, index );
        }
        #endregion // Public

        #region Protected

        /// <summary>
        /// Creates a new collection of ActionStateMapping instances.
        /// </summary>
        /// <returns>An instance of an ActionStateMappingsCollection.</returns>
        protected override ActionStateMappingsCollection CreateActionStateMappingsCollection()
        {
            // Each action's states here must agree with its key mapping; the arrow actions include
            // the MinMaxRange flags, so they are allowed only within range whatever key triggers them.
            ActionStateMapping[] mappings = new ActionStateMapping[] {
                new ActionStateMapping( UltraMonthViewSingleAction.NextDay, (long)UltraMonthViewSingleState.ActivityInEditMode, (long)(UltraMonthViewSingleState.Day | UltraMonthViewSingleState.NextDayIsInMinMaxRange)),
                new ActionStateMapping( UltraMonthViewSingleAction.PreviousDay, (long)UltraMonthViewSingleState.ActivityInEditMode, (long)(UltraMonthViewSingleState.Day | UltraMonthViewSingleState.PreviousDayIsInMinMaxRange)),
                new ActionStateMapping( UltraMonthViewSingleAction.SameDayOfWeekInPreviousWeek, (long)UltraMonthViewSingleState.ActivityInEditMode, (long)(UltraMonthViewSingleState.Day)),
                new ActionStateMapping( UltraMonthViewSingleAction.SameDayOfWeekInNextWeek, (long)UltraMonthViewSingleState.ActivityInEditMode, (long)(UltraMonthViewSingleState.Day)),
                new ActionStateMapping( UltraMonthViewSingleAction.FirstDayInWeek, (long)(UltraMonthViewSingleState.ActivityInEditMode | UltraMonthViewSingleState.DayFirstInWeek), (long)(UltraMonthViewSingleState.Day)),
                new ActionStateMapping( UltraMonthViewSingleAction.LastDayInWeek, (long)UltraMonthViewSingleState.ActivityInEditMode, (long)(UltraMonthViewSingleState.Day)),
                new ActionStateMapping( UltraMonthViewSingleAction.ScrollUpByLargeChange, (long)UltraMonthViewSingleState.ActivityInEditMode, (long)(UltraMonthViewSingleState.Day)),
                new ActionStateMapping( UltraMonthViewSingleAction.ScrollDownByLargeChange, (long)UltraMonthViewSingleState.ActivityInEditMode, (long)(UltraMonthViewSingleState.Day)),
                new ActionStateMapping( UltraMonthViewSingleAction.NextActivityByTab, (long)(UltraMonthViewSingleState.None), (long)(UltraMonthViewSingleState.Day)),
                new ActionStateMapping( UltraMonthViewSingleAction.PreviousActivityByTab, (long)(UltraMonthViewSingleState.None), (long)(UltraMonthViewSingleState.Day)),
                new ActionStateMapping( UltraMonthViewSingleAction.ToggleDaySelection, (long)UltraMonthViewSingleState.ActivityInEditMode, (long)(UltraMonthViewSingleState.Day)),
                new ActionStateMapping( UltraMonthViewSingleAction.EnterEditMode, (long)UltraMonthViewSingleState.ActivityInEditMode | (long)UltraMonthViewSingleState.ActivityIsLocked, (long)(UltraMonthViewSingleState.Day)),
                new ActionStateMapping( UltraMonthViewSingleAction.ExitEditModeAndCancelChanges, (long)(UltraMonthViewSingleState.None), (long)UltraMonthViewSingleState.ActivityInEditMode),
                new ActionStateMapping( UltraMonthViewSingleAction.DisplayAppointmentDialog, (long)UltraMonthViewSingleState.ActivityInEditMode | (long)UltraMonthViewSingleState.PivotItemIsDay, (long)(UltraMonthViewSingleState.PivotItemIsActivity | UltraMonthViewSingleState.SelectedAppointments | UltraMonthViewSingleState.AutoAppointmentDialogEnabled)),
                new ActionStateMapping( UltraMonthViewSingleAction.ExitEditModeAndSaveChanges, (long)(UltraMonthViewSingleState.None), (long)UltraMonthViewSingleState.ActivityInEditMode),
                new ActionStateMapping( UltraMonthViewSingleAction.AddNewAppointment, (long)UltraMonthViewSingleState.ActivityInEditMode, (long)(UltraMonthViewSingleState.Day | UltraMonthViewSingleState.NoSelectedActivities)),
                new ActionStateMapping( UltraMonthViewSingleAction.RemoveSelectedActivities, (long)UltraMonthViewSingleState.ActivityInEditMode | (long)UltraMonthViewSingleState.PivotItemIsDay, (long)(UltraMonthViewSingleState.PivotItemIsActivity))
            };

            // Each rule lists the action, the states that block it and the states it needs. For
            // Enter this decides among three candidates. With an activity in edit mode,
            // DisplayAppointmentDialog and AddNewAppointment are blocked, while
            // ExitEditModeAndSaveChanges requires that state. With a day as pivot and nothing
            // selected, only AddNewAppointment can apply, since PivotItemIsDay blocks the dialog.
            // The Tab actions block no state, so tabbing still works in edit mode, and
            // FirstDayInWeek is blocked when DayFirstInWeek is set.
            return new ActionStateMappingsCollection( mappings );
        }

        #endregion // Protected

        #endregion // Properties

        #region KeyActionMappingEnumerator Class

        /// <summary>
        /// Type-specific enumerator.
        /// </summary>
        public class KeyActionMappingEnumerator : DisposableObjectEnumeratorBase
        {
            #region Constructor

            /// <summary>
            /// Initializes a new instance of the <see cref="KeyActionMappingEnumerator"/> class.
            /// </summary>
            /// <param name="mappings">KeyActionMappings collection to enumerate.</param>
            public KeyActionMappingEnumerator( KeyActionMappings mappings) : base( mappings )
            {
            }

            #endregion // Constructor

            #region Properties

            #region Public

            /// <summary>
            /// Gets the current KeyActionMapping element.
            /// </summary>
            public KeyActionMapping Current 
            { 
                // As with any IEnumerator, Current is meaningful only after MoveNext has returned
                // true and before MoveNext returns false.
                get 
                { 
                    // The cast to the non-generic IEnumerator reaches the base enumerator's
                    // Current. The result is then cast, so an item that is not a KeyActionMapping
                    // throws InvalidCastException here.
                    return (KeyActionMapping)((System.Collections.IEnumerator)this).Current; 
                } 
            }

            #endregion // Public

            #endregion // Properties
        
        }

        #endregion // KeyActionMappingEnumerator Class
    }

    #endregion // KeyActionMappings Class
}
