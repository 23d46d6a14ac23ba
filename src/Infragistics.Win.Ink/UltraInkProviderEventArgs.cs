namespace Infragistics.Win.Ink
{
	using System;
	using System.ComponentModel;	
	
	#region UltraInkProviderEventManager

	/// <summary>
	/// Class which holds information on which <see cref="UltraInkProvider"/> events are enabled or disabled.
	/// </summary>	
	public class UltraInkProviderEventManager : EventManagerBase
	{
		#region Constructor
		/// <summary>
		/// UltraInkProviderEventManager Constructor
		/// </summary>
		public UltraInkProviderEventManager( UltraInkProvider inkProvider )
			: base( (int)UltraInkProviderEventIds.EnumValuesCount )
		{
			this.inkProvider = inkProvider;
		}
		#endregion //Constructor
		
		#region Properties

		internal UltraInkProvider InkProvider
		{
			get
			{
				return this.inkProvider;
			}
		}


		#region AfterEventIndexes
		private int[] AfterEventIndexes
		{
			get
			{
				// The static table is filled lazily. Threads racing here would only build equal
				// arrays.
				if ( UltraInkProviderEventManager.afterEventIndexes == null )
				{
					// Lists every After event, so a group toggle covers them all. A new After
					// event id must be added here as well.
					UltraInkProviderEventManager.afterEventIndexes = new int[]{ 
						(int)UltraInkProviderEventIds.AfterPenInputPanelClosedUp };
				}
				return UltraInkProviderEventManager.afterEventIndexes;
			}

		}
		#endregion //AfterEventIndexes	
    
		#region BeforeEventIndexes
		private int[] BeforeEventIndexes
		{ 
			get
			{
				if ( UltraInkProviderEventManager.beforeEventIndexes == null )
				{
					// Lists every Before event. A new Before event id must be added here so
					// BeforeEvents group calls reach it.
					UltraInkProviderEventManager.beforeEventIndexes = new int[]{ 
						(int)UltraInkProviderEventIds.BeforePenInputPanelDroppingDown };
				}
				return UltraInkProviderEventManager.beforeEventIndexes;
			}
		}
		#endregion //BeforeEventIndexes	
		#endregion // Properties
		
		#region InProgress
		/// <summary>
		/// Use this property to determine whether the event is being fired.
		/// </summary>
		/// <param name="eventid"><see cref="UltraInkProviderEventIds"/> value indicating which event to check.</param>
		/// <returns><b>True</b> if event is being fired and <b>false</b> if it is not being fired.</returns>
		public bool InProgress( UltraInkProviderEventIds eventid )
		{
			int index = (int)eventid;

			return this.InProgress( index );
		}

		#endregion //InProgress

		#region IsEnabled
		/// <summary>
		/// Returns or sets whether a particular event is enabled or disabled
		/// </summary>
		/// <param name="eventid"><see cref="UltraInkProviderEventIds"/> value indicating which event to check. <b>Note:</b> There is not a corresponding event id (i.e. label) or these bit marks that allow you to enable/disable all related events. You must set each event (i.e. set its value to true or false) independently.</param>
		/// <returns><b>True</b> if event is enabled and <b>false</b> if it is not enabled.</returns>
		public bool IsEnabled( UltraInkProviderEventIds eventid )
		{
			return this.IsEnabled( (int)eventid );
		}

		/// <summary>
		/// Method to turn each event in a group on or off
		/// </summary>
		/// <param name="eventid"><see cref="UltraInkProviderEventIds"/> value indicating which event to change.</param> 
		/// <param name="enabled">A boolean indicating whether to enable or disable the specified event.</param>
		public void SetEnabled( UltraInkProviderEventIds eventid, bool enabled )
		{
			this.SetEnabled( (int)eventid, enabled );
		}

		#endregion //IsEnabled

		#region IsEnabled(UltraInkProviderEventGroups)
		/// <summary>
		/// Method that checks a particular <see cref="UltraInkProviderEventGroups"/> to determine whether any event belonging to that group is enabled.
		/// </summary>
		/// <param name="group"><see cref="UltraInkProviderEventGroups"/> value to check.</param>
		/// <returns><b>True</b> if event is enabled.</returns>
		public bool IsEnabled( UltraInkProviderEventGroups group )
		{	
			// A group value that is not known reports disabled rather than throwing an exception.
			switch ( group )
			{
				case UltraInkProviderEventGroups.AllEvents:
					return this.AllEventsEnabled;

				case UltraInkProviderEventGroups.BeforeEvents:
					return this.IsEnabled( this.BeforeEventIndexes );

				case UltraInkProviderEventGroups.AfterEvents:
					return this.IsEnabled( this.AfterEventIndexes );

				default: 
					return false;
			}
		}
		#endregion //IsEnabled

		#region SetEnabled(UltraInkProviderEventGroups)
		/// <summary>
		/// Method to turn each event in a group on or off
		/// </summary>
		/// <param name="group"><see cref="UltraInkProviderEventGroups"/> value indicating the group of events to enable or disable.</param>
		/// <param name="enabled"><b>True</b> to enable and <b>false</b> to disable group.</param>
		public void SetEnabled( UltraInkProviderEventGroups group, bool enabled )
		{
			// A group value that is not known is ignored, and no event state changes.
			switch ( group )
			{
				case UltraInkProviderEventGroups.AllEvents:
					this.AllEventsEnabled = enabled;
					break;

				case UltraInkProviderEventGroups.BeforeEvents:
					this.SetEnabled( this.BeforeEventIndexes, enabled );
					break;

				case UltraInkProviderEventGroups.AfterEvents:
					this.SetEnabled( this.AfterEventIndexes, enabled );
					break;

				default:
					break;
			}
		}
		#endregion //SetEnabled

		#region CanFireEvent

		internal bool CanFireEvent( UltraInkProviderEventIds eventid )
		{
			// Only the enabled flag is checked. Recursion through InProgress is not blocked here.
			return this.IsEnabled( eventid );
		} 

		#endregion // CanFireEvent

		#region DecrementInProgress
		/// <summary>
		/// Decrements the event inprogress counter (if being used) for the passed in event
		/// </summary>
		internal void DecrementInProgress( UltraInkProviderEventIds eventid )
		{
			this.DecrementInProgress( (int)eventid );
		}
		#endregion //DecrementInProgress

		#region IncrementInProgress
		/// <summary>
		/// Increments the event inprogress counter (if being used) for the passed in event
		/// </summary>
		internal void IncrementInProgress( UltraInkProviderEventIds eventid )
		{
			this.IncrementInProgress( (int)eventid );
		}
		#endregion //IncrementInProgress
		
		#region Private Vars

		private UltraInkProvider inkProvider;		
		
		private static int[] beforeEventIndexes = null;
		private static int[] afterEventIndexes = null;
		#endregion //Private Vars
	}
	#endregion //UltraInkProviderEventManager	
	
	#region PenInputPanelDroppingDownEventArgs
	/// <summary>
	/// The method that will handle the BeforePenInputPanelDroppingDown event of the <see cref="UltraInkProvider"/>.
	/// </summary>
	public class PenInputPanelDroppingDownEventArgs : System.EventArgs
	{
		#region Constructors

		/// <summary>
		/// Constructor of the <see cref="PenInputPanelDroppingDownEventArgs"/>.
		/// </summary>
		/// <param name="control">The <see cref="System.Windows.Forms.Control"/> that the <see cref="UltraPenInputPanel"/> popup was dropped down onto.</param>
		/// <param name="editor">An <see cref="EmbeddableEditorBase"/> instance that is currently associated with the <paramref name="control"/>, <b>null</b> if the <paramref name="control"/> is of any <b>Type</b> other than <see cref="Control"/>.</param>
		/// <param name="text">The text that will be edited if the user changes their mind and decides not to utilize the <b>UltraPenInputPanel</b>.</param>
		public PenInputPanelDroppingDownEventArgs(System.Windows.Forms.Control control, EmbeddableEditorBase editor, string text)
		{
			this.control = control;
			this.editor = editor;
			this.text = text;
		}

		#endregion	// Constructors

		#region Properties

			#region Control

		/// <summary>
		/// The <see cref="System.Windows.Forms.Control"/> that the <see cref="UltraPenInputPanel"/> is being dropped down onto.
		/// </summary>
		public System.Windows.Forms.Control Control 
		{
			get 
			{ 
				return this.control; 
			}
		}
			#endregion	// Control

			#region Editor

		/// <summary>
		/// An <see cref="EmbeddableEditorBase"/> instance that is currently associated with the <see cref="Control"/>.
		/// </summary>
		/// <remarks>
		/// <p class="body">If the <see cref="Control"/> is not of <b>Type</b> Control, then the value of this property will always be <b>null</b>; otherwise, it should be assigned (i.e. not <b>null</b>).</p>
		/// </remarks>
		public EmbeddableEditorBase Editor 
		{
			get 
			{ 
				return this.editor; 
			}
		}
			#endregion	// Editor

			#region Text

		/// <summary>
		/// The text that will be edited if the user changes their mind and decides not to utilize the <b>UltraPenInputPanel</b>.
		/// </summary>
		/// <remarks>
		/// <p class="body">This value will be assigned to the <b>EditedText</b> as well as the <b>OriginalText</b> properties of the <see cref="PenInputPanelClosedUpEventArgs"/> when they are initialized.</p>
		/// </remarks>
		public string Text 
		{
			get 
			{ 
				return this.text; 
			} 

			// Handlers can replace the starting text. The new value becomes the original text used
			// when the panel closes.
			set 
			{
				this.text = value; 
			}
		}
			#endregion	// Text

		#endregion	// Properties

		#region Members

		private System.Windows.Forms.Control control = null;
		private EmbeddableEditorBase editor = null;
		private string text = string.Empty;

		#endregion	// Members
	}

	#endregion	// PenInputPanelDroppingDownEventArgs

	#region PenInputPanelClosedUpEventArgs
	/// <summary>
	/// The method that will handle the AfterPenInputPanelClosedUp event of the <see cref="UltraInkProvider"/>.
	/// </summary>
	public class PenInputPanelClosedUpEventArgs : System.EventArgs
	{
		#region Constructors

		/// <summary>
		/// Constructor of the <see cref="PenInputPanelClosedUpEventArgs"/>.
		/// </summary>
		/// <param name="control">The <see cref="System.Windows.Forms.Control"/> that the <see cref="UltraPenInputPanel"/> popup was dropped down onto.</param>
		/// <param name="editor">An <see cref="EmbeddableEditorBase"/> instance that is currently associated with the <paramref name="control"/>, <b>null</b> if the <paramref name="control"/> is of any <b>Type</b> other than <see cref="Control"/>.</param>
		/// <param name="originalText">The text that was to be edited if the user had not recognized the written text.</param>
		/// <param name="editedText">The recognized text obtained from the written text.</param>
		/// <param name="commitChanges">A boolean value that indicates whether to commit the changes or not.</param>
		public PenInputPanelClosedUpEventArgs(System.Windows.Forms.Control control, EmbeddableEditorBase editor, string originalText, string editedText, bool commitChanges)
		{
			this.control = control;
			this.editor = editor;

			this.originalText = originalText;
			this.editedText = editedText;
			this.commitChanges = commitChanges;
		}

		#endregion	// Constructors

		#region Properties

		#region CommitChanges

		/// <summary>
		/// A boolean value that indicates whether to commit the changes or not.
		/// </summary>
		public bool CommitChanges
		{
			get
			{
				return this.commitChanges;
			}
			// A handler can set this to false to discard the recognised text.
			set
			{
				this.commitChanges = value;
			}
		}

		#endregion	// CommitChanges 

		#region Control

		/// <summary>
		/// The <see cref="System.Windows.Forms.Control"/> in which the <see cref="UltraPenInputPanel"/> popup was dropped.
		/// </summary>
		public System.Windows.Forms.Control Control
		{
			get
			{
				return this.control;
			}
		}
		
		#endregion	// Control

		#region EditedText

		/// <summary>
		/// The text that was recognized from the written input.
		/// </summary>
		public string EditedText
		{
			get
			{
				return this.editedText;
			}
			set
			{
				this.editedText = value;
			}
		}

		#endregion	// EditedText

		#region Editor

		/// <summary>
		/// An <see cref="EmbeddableEditorBase"/> instance that is currently associated with the <see cref="Control"/>.
		/// </summary>
		/// <remarks>
		/// <p class="body">If the <see cref="Control"/> is not of <b>Type</b> Control, then the value of this property will always be <b>null</b>; otherwise, it should be assigned (i.e. not <b>null</b>).</p>
		/// </remarks>
		public EmbeddableEditorBase Editor
		{
			get
			{
				return this.editor;
			}
		}

		#endregion	// Editor 

		#region OriginalText

		/// <summary>
		/// The text that was to be edited if the user had not recognized the written text.
		/// </summary>
		public string OriginalText
		{
			get
			{
				return this.originalText;
			}
		}

		#endregion	// OriginalText

		#endregion	// Properties

		#region Members

		private System.Windows.Forms.Control control = null;
		private EmbeddableEditorBase editor = null;
		private string originalText = string.Empty;
		private string editedText = string.Empty; 
		private bool commitChanges = false;
    
		#endregion	// Members
	}

	#endregion	// PenInputPanelClosedUpEventArgs
}
