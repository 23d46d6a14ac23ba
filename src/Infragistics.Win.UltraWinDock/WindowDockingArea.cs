namespace Infragistics.Win.UltraWinDock
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Drawing.Design;
    using System.Windows.Forms;
    using System.Security.Permissions;
    using Infragistics.Shared;
    using Infragistics.Win;

	/// <summary>
	/// Represents a WindowDockingArea for an UltraDockManager
	/// </summary>
	[ToolboxItem(false)]
	[Designer(typeof(Infragistics.Win.UltraWinDock.Design.WindowDockingAreaDesigner), typeof(System.ComponentModel.Design.IDesigner))]
	public class WindowDockingArea : DockControlBase, IDockingArea, IDockAreaContainer
	{
		#region Member Variables

		private WindowDockingAreaUIElement		controlElement = null;
		private DockAreaPane					pane = null;
		private String							dockAreaId = null;

		private bool							adjustingSize = false;

		#endregion //Member Variables

		#region Constructor

		/// <summary>
		/// Initializes a new instance of a DockingArea
		/// </summary>
		public WindowDockingArea()
		{
			// The fixed styles stop automatic size changes, and Selectable off keeps the area from
			// taking focus.
			SetStyle(ControlStyles.FixedHeight, true);
			SetStyle(ControlStyles.FixedWidth, true);
			SetStyle(ControlStyles.Selectable, false);
			this.UpdateStyles();
		}
		#endregion Constructor

		#region Public Properties

		/// <summary>
		/// Gets the rectangle that represents the display area of the control.
		/// </summary>
		public override System.Drawing.Rectangle DisplayRectangle 
		{
			// Excludes the splitter bar strip from the display area. The bar sits on the edge
			// facing the form's interior, such as the bottom edge for a top-docked area.
			get
			{
				Rectangle r = base.DisplayRectangle;

				DockAreaPane dockAreaPane = this.DockAreaPane;

				if (dockAreaPane != null && dockAreaPane.Manager != null)
				{
					int splitterBarWidth = dockAreaPane.Manager.SplitterBarWidth;

					switch (this.Dock)
					{
						case DockStyle.Top:
							r.Height -= splitterBarWidth;
							break;
						case DockStyle.Bottom:
							r.Y += splitterBarWidth;
							r.Height -= splitterBarWidth;
							break;
						case DockStyle.Left:
							r.Width -= splitterBarWidth;
							break;
						case DockStyle.Right:
							r.X += splitterBarWidth;
							r.Width -= splitterBarWidth;
							break;
					}
				}

				return r;
			}
		}


		/// <summary>Gets the dock area pane that is hosted by the control</summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[LocalizedCategory("LC_Data")]
		[LocalizedDescription("LD_WindowDockingArea_P_Pane")]
		public DockAreaPane Pane
		{
			get
			{
				return this.DockAreaPane;
			}
		}
		#endregion //Public Properties

		#region Non-Public Properties

		internal string DockAreaPaneId 
		{
			get
			{
				return this.dockAreaId;
			}

			set 
			{
				this.dockAreaId = value;
			}
		}

		internal DockAreaPane DockAreaPane
		{
			get
			{
				return this.pane;
			}

			// Swapping panes moves the property-change subscription to the new pane and keeps
			// dockAreaId in step with it.
			set 
			{
				if (value == this.pane)
					return;

				if (this.pane != null)
					this.pane.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

				this.pane = value;
				
				if (value == null)
					this.dockAreaId = null;
				else
					this.dockAreaId = pane.InternalIdString;

				if (Pane != null)
				{
					this.Pane.SubObjectPropChanged += this.SubObjectPropChangeHandler;

					if ( Pane.Manager != null && Pane.Manager.GetParent( this ) != null )
					{
						Size paneSize = Pane.Size;

						// Prevent the pane from being too large as we are adding the pane to the docking area.
						//
						if ( ! value.Manager.InitializingComponent && ! value.Manager.IsInitializing )
						{
							switch ( value.DockedLocation )
							{
								case DockedLocation.DockedLeft:
								case DockedLocation.DockedRight:
									Rectangle innerAreaBounds = value.Manager.InnerDockAreaBounds;

									if ( ! innerAreaBounds.IsEmpty )
										paneSize.Width  = (int)Math.Min( paneSize.Width, innerAreaBounds.Width * 0.75 );
									break;
								case DockedLocation.DockedBottom:
								case DockedLocation.DockedTop:
									innerAreaBounds = value.Manager.InnerDockAreaBounds;
									if ( ! innerAreaBounds.IsEmpty )
										paneSize.Height = (int)Math.Min( paneSize.Height, innerAreaBounds.Height * 0.75 );
									break;
							}
						}

						// Dock must be set before sizing, because GetPaneDisplaySize chooses the
						// axis from Dock.
						this.Dock = DockAreaPane.DockedLocationToDockStyle(Pane.DockedLocation);
						this.GetPaneDisplaySize(paneSize, false);
						// Only panes not in the Docked state take their size back from the
						// control.
						if ( Pane.DockedState != DockedState.Docked )
							Pane.Size = this.Size;
					}
					else
						this.Dock = DockAreaPane.DockedLocationToDockStyle(Pane.DockedLocation);
				}

				if (this.controlElement != null )
					this.controlElement.Initialize( this.pane );

				// Visibility and enabled state are refreshed from the manager after every pane
				// change. This needs a non-null DockManager.
				this.Visible = this.DockManager.IsWindowDockingAreaVisible( this );
				this.Enabled = this.DockManager.Enabled;
			}
		}

		/// <summary>
		/// Returns the topmost control element for this control.
		/// </summary>
		protected override Infragistics.Win.ControlUIElementBase ControlUIElement 
		{
			get
			{
				// Check for some conditions where we do not want to dirty
				// the control->element cache
				//
				if ( this.Disposing || this.DockManager == null || this.DockManager.IsUnhooking )
					return null;

				if ( this.controlElement == null && this.Owner != null )
				{
					this.controlElement = new WindowDockingAreaUIElement( this, this.Owner as UltraDockManager);
					this.controlElement.Initialize( this.DockAreaPane );
				}

				return this.controlElement;
			}
		}

		private UltraDockManager DockManager 
		{ 
			get { return this.Owner as UltraDockManager; }
		}

		#endregion //Non-Public Properties

		#region Methods

		#region Private/Internal Methods
		//Converts a given size to a size consistent with the display size if the dockManager were displaying docked
		private Size AddSplitterSize( Size size )
		{
			if ( this.DockManager == null )
				return size;

			switch ( this.Dock )
			{
				case DockStyle.Left:
				case DockStyle.Right:
					size.Width = size.Width + this.Pane.Manager.SplitterBarWidth;
					break;
				case DockStyle.Top:
				case DockStyle.Bottom:
					size.Height = size.Height + this.Pane.Manager.SplitterBarWidth;
					break;
			}

			return size;
		}

		//Performs the opposite function of AddSplitterSize
		private Size RemoveSplitterSize( Size size )
		{
			if ( this.DockManager == null )
				return size;

			switch ( this.Dock )
			{
				case DockStyle.Left:
				case DockStyle.Right:
					size.Width -= this.DockManager.SplitterBarWidth;
					break;
				case DockStyle.Top:
				case DockStyle.Bottom:
					size.Height -= this.DockManager.SplitterBarWidth;
					break;
			}

			return size;
		}

		/// <summary>
		/// Sizes the control from a pane size. honorSplitterWidth adds the bar width when the
		/// manager requires a bar. The adjustingSize flag keeps OnResize from writing the size back
		/// to the pane.
		/// </summary>
		private void GetPaneDisplaySize( Size newSize, bool honorSplitterWidth )
		{
			if ( this.Pane == null )
				return;

			if ( this.DockManager == null || this.DockManager.IsDisposing )
				return;

			this.adjustingSize = true;

			switch ( this.Dock )
			{
				case DockStyle.Left:
				case DockStyle.Right:
					if ( honorSplitterWidth && DockManager.IsSplitterBarRequired( this.Pane ) )
						this.Width = newSize.Width + this.Pane.Manager.SplitterBarWidth;
					else
						this.Width = newSize.Width;
					break;
				case DockStyle.Top:
				case DockStyle.Bottom:
					if ( honorSplitterWidth && DockManager.IsSplitterBarRequired( this.Pane ) )
						this.Height = newSize.Height + this.Pane.Manager.SplitterBarWidth;
					else
						this.Height = newSize.Height;
					break;
				case DockStyle.None:
					this.ClientSize = newSize;
					break;
			}

			this.adjustingSize = false;
		}

		private void SetPaneDisplaySize( )
		{
			if ( this.Pane == null )
				return;

			if ( this.DockManager != null && this.DockManager.IsUnhooking )
				return;

			// UltraDockManager should not dirty caches or do any other computationally intensive operations if it 
			// is not in an expected state, such as IsInitialized. Unfortunately the Pane's Size is a computationally 
			// intensive operation. Before any dock areas are initialized, the pane's size will trigger entire 
			// pane hierarchy change spanning all the docked/floating dock areas, as much of the heavy duty operations
			// aren't being supporessed. This prevents those caches from getting dirty.
			// 
			if ( ! this.Pane.IsInitialized )
				return;

			Size size = this.Size;

			// Removes the splitter bar from the control size so the pane stores only its content
			// size. This is the inverse of the sizing in GetPaneDisplaySize.
			if ( this.DockManager != null )
			{
				switch ( this.Dock )
				{
					case DockStyle.Left:
					case DockStyle.Right:
						size.Width -= this.DockManager.SplitterBarWidth;
						break;
					case DockStyle.Top:
					case DockStyle.Bottom:
						size.Height -= this.DockManager.SplitterBarWidth;
						break;
				}
			}

			this.Pane.Size = size;
		}

		#endregion //Private/Internal Methods

		#region Protected/Public Methods
		/// <summary>
		/// Raises the Resize event
		/// </summary>
		/// <param name="e">Event args</param>
		protected override void OnResize(EventArgs e)
		{
			// Don't do anything if we are adjusting the sizes by ourselves.
			//
			if ( !this.adjustingSize )
			{
				bool isMinimized = false;
				// Permission checks and FindForm failures are swallowed; the area is then treated
				// as not minimized.
				try
				{
					UIPermission perms = new UIPermission(UIPermissionWindow.AllWindows);
					perms.Assert();				
					Form parentForm = this.FindForm();
					// Resizing a minimized form shrinks the area, and copying that size to the
					// pane would lose the pane's real size.
					if( parentForm!= null && parentForm.WindowState == FormWindowState.Minimized )
						isMinimized = true;
				}
				catch{ }
                
				// Changing the SplitterControlSize results in
				// the UTDockControl.Resize being invoked. Don't
				// adjust pane size if DockManager is being initialized.
				// 
				// also checks if the owning form is minimized and
				// in that case doesn't adjust the pane size
				if ( this.DockManager != null && ! this.DockManager.InitializingComponent && !isMinimized)
				{
					this.SetPaneDisplaySize();
				}
			}

			// Moved here from the end and also invoke the base class' OnResize.
			//
			base.OnResize( e );
		}

		/// <summary>
		/// Notifies the WindowDockingArea when a a property changes on one of it's composite objects
		/// </summary>
		/// <param name="propChange">PropChangeInfo object containing information about the change.</param>
		protected override void OnSubObjectPropChanged(PropChangeInfo propChange)
		{
			// Any sub-object change re-syncs visibility and enabled state. This assumes
			// DockManager is not null.
			this.Visible = this.DockManager.IsWindowDockingAreaVisible( this );
			this.Enabled = this.DockManager.Enabled;
		}


		/// <summary>
		/// Raises the Paint event.
		/// </summary>
		/// <param name="pe">A PaintEventArgs that contains the event data.</param>
		protected override void OnPaint(System.Windows.Forms.PaintEventArgs pe) 
		{
            // Reset the layout suspended property of the control
            //
            this.SuspendLayout();
			
				base.OnPaint(pe);

            // Make sure to call ResumeLayout in case suspendlayout has been set
            // previously
            //
            this.ResumeLayout();
 		}
		#endregion //Protected/Pubic Methods

		#endregion //Methods
	
		#region Global Overrides

		/// <summary>
		/// Called when the control's parent's visible changes.
		/// </summary>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected override void OnParentVisibleChanged(EventArgs e)
		{
			base.OnParentVisibleChanged (e);

			// Only in design mode is visibility re-evaluated when the parent's visibility changes.
			if (this.DesignMode && this.DockManager != null)
			{
				this.Visible = this.DockManager.IsWindowDockingAreaVisible( this );
				this.Enabled = this.DockManager.Enabled;
			}	
		}
		#endregion //Global Overrides
	
		#region IDockingArea Related

		// Implements IDockingArea.PriorityLevel.
		//
		int Infragistics.Win.UltraWinDock.IDockingArea.PriorityLevel 
		{
			get
			{
				// Later dock areas get a lower priority, one less per index in the manager's
				// DockAreas list.
				int priorityLevel = DockingAreaManager.PRIORITY_LEVEL_DOCKED_WINDOW;

				if ( this.DockAreaPane != null && this.DockManager != null )
					priorityLevel -= this.DockManager.DockAreas.IndexOf( this.DockAreaPane );

				return priorityLevel;
			}
		}
		#endregion // IDockingArea Related
    
		#region IDockAreaContainer Related
		void Infragistics.Win.UltraWinDock.IDockAreaContainer.UpdateSize(Size newSize)
		{
			// External updates always honor the splitter width, unlike the pane-assignment path.
			this.GetPaneDisplaySize(newSize, true);
		}

		DockAreaPane Infragistics.Win.UltraWinDock.IDockAreaContainer.DockAreaPane
		{
			get
			{
				return this.DockAreaPane;
			}
		}

		Control Infragistics.Win.UltraWinDock.IDockAreaContainer.Host
		{
			get
			{
				return this;
			}
		}
		
		UltraDockManager Infragistics.Win.UltraWinDock.IDockAreaContainer.Manager
		{
			get
			{
				return this.Owner as UltraDockManager;
			}
		}
		#endregion IDockAreaContainer Related

	}
}
