namespace Infragistics.Win.UltraWinSchedule
{
    using System;
    using System.Windows.Forms;
    using System.ComponentModel;
    using System.Drawing;
    using System.Drawing.Design;
    using System.Drawing.Imaging;
    using System.Text;
    using Infragistics.Shared;
    using Infragistics.Win;
    using System.Windows.Forms.Design;
    public partial class UltraDayView : UltraScheduleControlBase, IUltraLicensedComponent, ISelectionManager, ISilentTextBoxOwner, IEmbeddableEditorOwner

	{	
		#region Events

		#region KeyUp

		/// <summary>
		/// Overridden. Processes key up events.
		/// </summary>
		/// <param name="e">Contains event info.</param>
		protected override void OnKeyUp( KeyEventArgs e )
		{
			// Base processing runs first. A KeyUp handler that sets Handled stops all further
			// processing below.
			base.OnKeyUp( e );

			if( e.Handled )
				return;

			// This is null when no edit activity is active. The block below then does nothing.
			EmbeddableEditorBase editor = this.EditorInfoProvider.GetEditor( this.editModeActivity );

			// We can't just check IsInEditMode because this method only gets called when the embedded editor doesn't have focus, 
			// which means that the editor can't focus its control until we give it the chance first. So we need to check CanFocus 
			// as well as IsInEditMode.
			if (editor != null && editor.IsInEditMode && editor.CanFocus == false)
			{
				// The key is forwarded to the editor owner only while the editor is in edit mode
				// but cannot yet take focus itself. If that handler marks it handled, drag
				// processing is skipped.
				this.EmbeddableEditorOwner.RaiseKeyUp( e );

				if ( e.Handled )
					return;
			}

			// Handle enabling/disabling appointment copy when an appointment
			// is being dragged.
			//
			if ( this.appointmentDragData != null )
				if ( e.KeyCode == Keys.ControlKey )
				{
					// False is passed because the Ctrl key has just been released during an
					// appointment drag.
					this.ProcessAppointmentDragControlKey( false );

					// For the changed elements to be marked as changed, we need to dirty this flag
					this.ControlUIElement.DirtyChildElements( true );

					// The control repaints synchronously so the dirtied drag elements show their
					// new state while the drag continues.
					this.Update( );

					// The drag cursor is reapplied after the repaint so it matches the state just
					// processed.
					Cursor.Current = this.DragCursor;
				}
		}

		#endregion KeyUp

        #region OnDoubleClick

        /// <summary>
        /// Overridden. Raised when an item is double-clicked.
        /// </summary>
        /// <param name="e">Event paramters.</param>
        protected override void OnDoubleClick(EventArgs e)
        {
            base.OnDoubleClick(e);

            // The flag is set after base processing. DoubleClick handlers still see the value from
            // before this double click.
            this.DoubleClickReceived = true;
        }

        #endregion //OnDoubleClick
          
		#region OnMouseDown

		/// <summary>
		/// Overriden. Used to handle mouse down events.
		/// </summary>
		/// <param name="e">Mouse event argument</param>
		protected override void OnMouseDown(System.Windows.Forms.MouseEventArgs e)
		{
            // The flag is cleared on every press, so it only reports a double click until the next
            // mouse down.
            this.DoubleClickReceived = false;

			// This is skipped when nothing is in edit mode or the element tree has not been built
			// yet.
			if ( this.editModeActivity != null && this.ControlUIElement != null )
			{
				// check to see if the element clicked on is in the edit mode activity, if not
				// then take it out of edit mode
				bool shouldExitEditMode = true;
				// The hit test uses the mouse position in client coordinates against the root
				// element.
				UIElement element = this.ControlUIElement.ElementFromPoint( new Point( e.X, e.Y ) );
				// The search walks up from the hit element to the root. Any embeddable editor
				// element among its ancestors means the click landed inside the editor, so edit
				// mode is kept.
				while ( element != null )
				{
					// check the element's hierarchy for an embeddable editor ui element
					//
					if ( element is EmbeddableUIElementBase )
					{
						shouldExitEditMode = false;
						break;
					}

					element = element.Parent;
				}

				// Edit mode ends before base.OnMouseDown, so MouseDown handlers run with the
				// editor already closed.
				if ( shouldExitEditMode )
                    this.EditorInfoProvider.ExitEditMode(true);
			}
			base.OnMouseDown(e);
		}

        #endregion //OnMouseDown

        #region OnMouseWheel

        /// <summary>
        /// Overridden. Processes mouse wheel events.
        /// </summary>
        /// <param name="e">Mouse event argument</param>
        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);

            // While an editor is active the wheel never scrolls the grid. Base processing above
            // still runs, so MouseWheel subscribers are raised either way.
            if (this.IsInEditMode)
                return;

            // Windows reports wheel movement in steps of 120 per notch, so Delta / 120 counts
            // whole notches. The sign is flipped before ScrollBy. With 3 scroll lines per notch,
            // one notch forward (Delta 120) gives 1 * 3 * -1 = -3, and one notch back (Delta -120)
            // gives +3. Integer division drops partial movement: a Delta of 60 gives 0 and scrolls
            // nothing, and 180 gives 1.
            this.ScrollBy( ( e.Delta / 120 ) * SystemInformation.MouseWheelScrollLines * -1);

            // The scrollbar is reconfigured only after ScrollBy has moved the view, so the thumb
            // reflects the new position.
            ConfigureScrollBar();

        }

        #endregion //OnMouseWheel

        #region OnSubObjectPropChanged

        /// <summary>
		/// Processes notifications from sub-objects
		/// </summary>
		/// <param name="propChangeInfo">The notification.</param>
		protected override void OnSubObjectPropChanged( PropChangeInfo propChangeInfo )
		{
			// Before the handle is created there are no elements or metrics to update, so the
			// notification is dropped. This includes the base handler and NotifyPropChange.
			if ( !this.Created )
				return;

			// when the font of the appearance changes, the dependent metrics
			// must be recalculated.
			//
			if ( this.HasAppearance && propChangeInfo.Source == this.appearanceHolder.RootAppearance )
			{
				// Only font name and line height changes alter measured sizes, so only those dirty
				// the metrics. Any other change to the root appearance just repaints.
				if ( propChangeInfo.FindPropId( FontDataPropIds.LineHeight ) != null || propChangeInfo.FindPropId( FontDataPropIds.Name) != null )
				{
                    // These flags are the ones that depend on the control font. They are set
                    // individually so the metrics are recalculated lazily on the next layout.
                    this.timeSlotHeightDirty = true;
					this.AllDayEventManager.Dirty = true;

					// Just set the specific dirty flags instead of calling CalculateMetrics.
					// 
                    this.dayHeaderHeightDirty = true;
					this.TimeSlotDescriptorAreaMetrics.WidthDirty = true;
				}
				
				// The repaint covers every change to this appearance, not just font changes.
				this.ControlUIElement.Invalidate( true );
			}

			if ( this.HasTimeSlotDescriptorAppearance && propChangeInfo.Source == this.timeSlotDescriptorAppearanceHolder.RootAppearance )
			{
				// Only font changes here affect the descriptor width and the slot height.
				if ( propChangeInfo.FindPropId( FontDataPropIds.LineHeight ) != null || propChangeInfo.FindPropId( FontDataPropIds.Name) != null )
				{
					this.TimeSlotDescriptorAreaMetrics.WidthDirty = true;
                    // Height of the time slot depends on the font of both the Appearance
                    // and the TimeSlotAppearance, so changes in either font should result
                    // in this flag being dirtied.
                    // 
                    this.timeSlotHeightDirty = true;
				}
                
                // Child elements are dirtied for any change to this appearance, so they re-resolve
                // it on the next layout.
                this.ControlUIElement.DirtyChildElements( );
	        }

			if ( this.HasAllDayEventAreaAppearance && propChangeInfo.Source == this.allDayEventAreaAppearanceHolder.RootAppearance )
			{
                // Just set the specific dirty flags instead of calculating control metrics.
                // 
                if ( propChangeInfo.FindPropId( FontDataPropIds.LineHeight ) != null || propChangeInfo.FindPropId( FontDataPropIds.Name ) != null )
                {
                    this.AllDayEventManager.Dirty = true;
                    this.ControlUIElement.DirtyChildElements( );
                }
			}		

			// In the designer IDE, the SubObjectPropChanged issues VisibleDays property
			// changed notification which can cause an infinite loop in the code serializer.
			// 
			bool skipNotifyingPropChange = null != propChangeInfo 
                && this.DesignMode && propChangeInfo.PropId is PropertyIds
                && PropertyIds.VisibleDays == (PropertyIds) propChangeInfo.PropId;
			// In design mode a VisibleDays change skips both the base handler and the
			// NotifyPropChange call at the end. All other changes, and all changes at run time, go
			// through both.
			if ( ! skipNotifyingPropChange )
				base.OnSubObjectPropChanged( propChangeInfo );

			// The first matching source decides which property id is reported. A source that
			// matches none of the checks returns without any notification.
			PropertyIds propId;

			// The all-day area holder is tested before Appearance. A change from that holder is
			// therefore always reported as AllDayEventAreaAppearance.
			if ( this.HasAllDayEventAreaAppearance && propChangeInfo.Source == this.allDayEventAreaAppearanceHolder.RootAppearance )
			{
                propId = PropertyIds.AllDayEventAreaAppearance;
                this.ControlUIElement.Invalidate();
			}
			else if ( this.HasAppearance && propChangeInfo.Source == this.appearanceHolder.RootAppearance )
				propId = PropertyIds.Appearance;
			else if ( this.HasEditAppearance && propChangeInfo.Source == this.editAppearanceHolder.RootAppearance )
				propId = PropertyIds.EditAppearance;
            // NonWorkingHourTimeSlotAppearance allows users to show time slot areas
            // that don't fall in the working hours as greyed out. Working hours for
            // each user are specified via the calendar info.
            //
            else if ( this.HasNonWorkingHourTimeSlotAppearance && propChangeInfo.Source == this.nonWorkingHourTimeSlotAppearanceHolder.RootAppearance )
            {
                propId = PropertyIds.NonWorkingHourTimeSlotAppearance;
                this.ControlUIElement.Invalidate();
            }
            // Selected visible day appearance.
            // 
            else if ( this.HasSelectedVisibleDayAppearance && propChangeInfo.Source == this.selectedVisibleDayAppearanceHolder.RootAppearance )
            {
                propId = PropertyIds.SelectedVisibleDayAppearance;
                this.ControlUIElement.Invalidate();
            }
            // Selected time slot appearance.
            //
            else if ( this.HasSelectedTimeSlotAppearance && propChangeInfo.Source == this.selectedTimeSlotAppearanceHolder.RootAppearance )
            {
                propId = PropertyIds.SelectedTimeSlotAppearance;
                this.ControlUIElement.Invalidate();
            }
            else if ( propChangeInfo.Source == this.TimeSlots )
                propId = PropertyIds.TimeSlots;
            else if ( propChangeInfo.Source == this.VisibleDays )
                propId = PropertyIds.VisibleDays;
            // The WorkingHourTimeSlotAppearance is applied to the time slots that are
            // within the user's working hours.
            //
            else if ( this.HasWorkingHourTimeSlotAppearance && propChangeInfo.Source == this.workingHourTimeSlotAppearanceHolder.RootAppearance )
            {
                propId = PropertyIds.WorkingHourTimeSlotAppearance;
                this.ControlUIElement.Invalidate();
            }
            else
                return;

            // skipNotifyingPropChange is true if we are in designer IDE, in which case we
            // want to skip notifying prop change because it seems to be causing the appearance
            // collection in the designer to be serialized causing design time deserailization
            // bugs. So skip notifying prop changed in such cases.
            //
			if ( ! skipNotifyingPropChange )			
				base.NotifyPropChange( propId, propChangeInfo );
		}

		#endregion OnSubObjectPropChanged
        
		#region OnBeforeDisplayAppointmentDialog

		/// <summary>
		/// Invoked right before the appointment dialog is displayed. 
		/// If the event is not canceled, the tooltip is hidden.
		/// </summary>
		/// <param name="e">Event arguments.</param>
		protected override void OnBeforeDisplayAppointmentDialog(DisplayAppointmentDialogEventArgs e)
		{
			// Nothing is done when a handler has canceled the dialog. The tooltip is hidden only
			// when the dialog is about to be shown.
			if (false == e.Cancel)
			{
				// The initial delay is set to zero before the tooltip is hidden.
				this.ToolTip.InitialDelay = 0;
				this.ToolTip.Hide();

			}
		}

		#endregion // OnBeforeDisplayAppointmentDialog

		#endregion // Events
        
		#region Properties

			#region Public Properties

				#region AllDayEventAreaAppearance

		/// <summary>
		/// Returns or sets the appearance for the All Day Event Area.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// The <b>AllDayEventAreaAppearance</b> property controls the display of the All
		/// Day Event Area that occurs when the EventManager.AllDayEventVisibility property
		/// is set to <b>Visible</b>. If the <b>AllDayEventAreaAppearance</b> property is not
		/// set, the appearance of the All Day Event Area uses the settings of the <b>Appearance</b>
		/// property.
		/// </p>
		/// </remarks>
        /// <seealso cref="UltraDayView.HasAllDayEventAreaAppearance"/>
        /// <seealso cref="UltraDayView.ResetAllDayEventAreaAppearance"/>
		[ LocalizedDescription("LD_UltraDayView_P_AllDayEventAreaAppearance") ]
		[ LocalizedCategory("LC_Appearance") ]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public AppearanceBase AllDayEventAreaAppearance
		{
			get
			{
				// The holder is created on first access, and the change handler is attached only
				// at creation. Later gets and sets reuse it, so the handler is never added twice.
				if ( this.allDayEventAreaAppearanceHolder == null )
				{
					this.allDayEventAreaAppearanceHolder = new AppearanceHolder( );
					this.allDayEventAreaAppearanceHolder.SubObjectPropChanged += new PropChangeEventHandler( this.SubObjectPropChangeHandler );
				}

				// The collection is reassigned on every get, not only at creation. The holder
				// therefore always resolves against the collection that Appearances currently
				// returns.
				this.allDayEventAreaAppearanceHolder.Collection = this.Appearances;
				
				return this.allDayEventAreaAppearanceHolder.Appearance;
			}

			set
			{
				// The work is skipped only when the holder exists, already holds an appearance,
				// and that appearance is the one being assigned. Assigning to an empty holder
				// always proceeds.
				if ( this.allDayEventAreaAppearanceHolder == null || ( !this.allDayEventAreaAppearanceHolder.HasAppearance 
					|| value != this.allDayEventAreaAppearanceHolder.Appearance ) )
				{					
					if ( this.allDayEventAreaAppearanceHolder == null )
					{
						this.allDayEventAreaAppearanceHolder = new AppearanceHolder( );
						this.allDayEventAreaAppearanceHolder.SubObjectPropChanged += new PropChangeEventHandler( this.SubObjectPropChangeHandler );
					}

					this.allDayEventAreaAppearanceHolder.Collection = this.Appearances;
					this.allDayEventAreaAppearanceHolder.Appearance = value;

					// The all-day area is laid out with this appearance, so its cached layout is
					// dirtied. This matches the font-change path in OnSubObjectPropChanged.
					this.AllDayEventManager.Dirty = true;

					this.Invalidate( );

					// Notification comes last, after the holder and the dirty flags are updated.
					this.NotifyPropChange( PropertyIds.AllDayEventAreaAppearance );
				}
			}
		}

        /// <summary>
        /// Returns true if the AllDayEventAreaAppearance property has been set.
        /// </summary>
        /// <seealso cref="AllDayEventAreaAppearance"/>
        /// <seealso cref="ResetAllDayEventAreaAppearance"/>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable( false)]
		public bool HasAllDayEventAreaAppearance
		{
			// This stays false until a holder exists and actually holds an appearance.
			get{ return ( this.allDayEventAreaAppearanceHolder != null && this.allDayEventAreaAppearanceHolder.HasAppearance ); }
		}

        /// <summary>
        /// Used by Infragistics WinControlDesigner class. You should not use it.
        /// </summary>
		protected bool ShouldSerializeAllDayEventAreaAppearance()
		{
			// The appearance is serialized only when one is set and its holder reports something
			// to save.
			return this.HasAllDayEventAreaAppearance && this.allDayEventAreaAppearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Resets the AllDayEventAreaAppearance to it's default settings.
		/// </summary>
		/// <seealso cref="AllDayEventAreaAppearance"/>
		/// <seealso cref="HasAllDayEventAreaAppearance"/>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetAllDayEventAreaAppearance()
		{
			// Reset and repaint happen only when an appearance is set. Otherwise nothing is done.
			if ( this.HasAllDayEventAreaAppearance )
			{
                this.allDayEventAreaAppearanceHolder.Reset( );

				this.ControlUIElement.Invalidate( );
			}
		}

				#endregion AllDayEventAreaAppearance

				#region Appearance

		/// <summary>
		/// Returns or sets the colors and images that will be displayed in the UltraDayView.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// The <b>Appearance</b> property determines appearance attributes such as the
		/// colors, fonts, borders, and images used to display the component. If the
		/// <b>Appearance</b> property is not set, default appearance settings of the object
		/// display by the control are used by the object. 
		/// </p>
		/// </remarks>
        /// <seealso cref="UltraDayView.HasAppearance"/>
        /// <seealso cref="UltraDayView.ResetAppearance"/>
		[ LocalizedDescription("LD_UltraDayView_P_Appearance") ]
		[ LocalizedCategory("LC_Appearance") ]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public AppearanceBase Appearance
		{
			get
			{
				if ( this.appearanceHolder == null )
				{
					this.appearanceHolder = new AppearanceHolder( );
					this.appearanceHolder.SubObjectPropChanged += new PropChangeEventHandler( this.SubObjectPropChangeHandler );
				}

				this.appearanceHolder.Collection = this.Appearances;
				
				return this.appearanceHolder.Appearance;
			}

			set
			{
				if ( this.appearanceHolder == null || ( !this.appearanceHolder.HasAppearance 
					|| value != this.appearanceHolder.Appearance ) )
				{					
					if ( this.appearanceHolder == null )
					{
						this.appearanceHolder = new AppearanceHolder( );
						this.appearanceHolder.SubObjectPropChanged += new PropChangeEventHandler( this.SubObjectPropChangeHandler );
					}

					// The collection is assigned before the appearance, so the new value is
					// resolved against the current Appearances collection.
					this.appearanceHolder.Collection = this.Appearances;

                    this.appearanceHolder.Appearance = value;

                    // Just set the specific dirty flags instead of calling CalculateMetrics.
                    // 
                    this.timeSlotHeightDirty = true;
                    this.AllDayEventManager.Dirty = true;
                    this.dayHeaderHeightDirty = true;
                    this.TimeSlotDescriptorAreaMetrics.WidthDirty = true;

                    this.Invalidate( );

                    this.NotifyPropChange(PropertyIds.Appearance);
				}
			}
		}

		/// <summary>
        /// Returns true if the Appearance property has been set.
		/// </summary>
        /// <seealso cref="Appearance"/>
        /// <seealso cref="ResetAppearance"/>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable( false)]
		public bool HasAppearance
		{
			get{ return ( this.appearanceHolder != null && this.appearanceHolder.HasAppearance ); }
		}

		/// <summary>
		/// Used by Infragistics WinControlDesigner class. You should not use it.
		/// </summary>
		protected bool ShouldSerializeAppearance()
		{
			return this.HasAppearance && this.appearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Resets the Appearance to it's default settings.
		/// </summary>
		/// <seealso cref="Appearance"/>
		/// <seealso cref="HasAppearance"/>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetAppearance()
		{
			if ( this.HasAppearance )
			{
                this.appearanceHolder.Reset( );

				this.ControlUIElement.Invalidate( );
			}
		}

				#endregion Appearance

				#region AutoAppointmentDialog

		/// <summary>
		/// Sets a value indicating whether the built-in appointment dialog is shown automatically when needed.
		/// </summary>
		/// <remarks>
		/// <p class="body">If the <b>AutoAppointmentDialog</b> property is set to <b>False</b>,
		/// for example when a user is to create an appointment then a
		/// <seealso cref="UltraScheduleControlBase.BeforeAppointmentDisplayed"/> event is fired
		/// and the <seealso cref="UltraScheduleControlBase.AppointmentDisplayed"/> is not fired.</p>
		/// <p class="body">In the above example, you can present your own dialog by performing the following steps in
		/// respond to the above-mentioned BeforeAppointmentDisplayed event:
		/// <ol>
		/// <li>Retrieve the affected appointment object from the 
		/// <seealso cref="UltraScheduleControlBase.BeforeAppointmentDisplayedEventArgs.Appointment"/>
		/// property.</li>
		/// <li>Make a copy of the retrieved appointment object.</li>
		/// <li>Edit the copy of the retrieved appointment object in your own dialog.</li>
		/// <li>Assign the edited object back to the affected object using the
		/// <seealso cref="AppointmentBase.CopyFrom"/> method.</li>
		/// </ol></p>
		/// </remarks>
        /// <seealso cref="ShouldSerializeAutoAppointmentDialog"/>
        /// <seealso cref="ResetAutoAppointmentDialog"/>
		[ LocalizedDescription("LD_UltraDayView_P_AutoAppointmentDialog") ]
		[ LocalizedCategory("LC_Behavior") ]
        public bool AutoAppointmentDialog
		{
			get{ return this.autoAppointmentDialog; }
			set
			{
				if ( value != this.autoAppointmentDialog )
				{
					this.autoAppointmentDialog = value;
					this.NotifyPropChange( PropertyIds.AutoAppointmentDialog );
				}
			}
		}

        /// <summary>
        /// Used by Infragistics WinControlDesigner class. You should not use it.
        /// </summary>
		protected bool ShouldSerializeAutoAppointmentDialog()
		{
			// This default must equal the value used by ResetAutoAppointmentDialog, or a reset
			// control would still serialize.
			bool defaultAutoAppointmentDialog = true;
			return this.AutoAppointmentDialog != defaultAutoAppointmentDialog;
		}

        /// <summary>
        /// Resets the AutoAppointmentDialog property to it's default value.
        /// </summary>
        /// <seealso cref="AutoAppointmentDialog"/>
        /// <seealso cref="ShouldSerializeAutoAppointmentDialog"/>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public void ResetAutoAppointmentDialog()
		{
			// Resetting goes through the property, so a change raises the AutoAppointmentDialog
			// notification.
			this.AutoAppointmentDialog = true;
		}

				#endregion AutoAppointmentDialog

				#region BackColor

		/// <summary>
		/// Returns or sets the background color for the component.
		/// <seealso cref="Appearance.BackColor"/>
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// Setting the BackColor property of the control interacts with setting the BackColor
		/// property of the Appearance property. Setting the BackColor property sets the BackColor
		/// property of the Appearance property, and setting the BackColor property of the
		/// Appearance property sets the BackColor property of the control. If the Appearance
		/// property is returning an inherited appearance, setting the BackColor property resets
		/// the Appearance property.
		/// </p>
		/// </remarks>
		[Browsable(false)]
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public new Color BackColor
		{
			// The property only forwards to the base. The attributes hide it from the designer and
			// from IntelliSense.
			get { return base.BackColor; }
			set { base.BackColor = value; }
		}

				#endregion BackColor

				#region BackgroundImage

		/// <summary>
		/// Returns or sets the background image for the component.
		/// <seealso cref="Appearance.Image"/>
		/// <seealso cref="Appearance.ImageBackground"/>
		/// <seealso cref="Appearance.ImageBackgroundStyle"/>
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// Setting the BackgroundImage property of the control interacts with setting the Image
		/// property of the Appearance property. If Appearance.Image is not assigned on, setting
		/// the BackgroundImage property sets Appearance.ImageBackground to the specified image
		/// and Appearance.ImageBackgroundStyle is set to the style specified by
		/// BackgroundImageStyle property. Otherwise setting the BackgroundImage property has no
		/// effect. Similarly setting Appearance.Image changes what's returned by the
		/// BackgroundImage property. However if Appearance.Image is null, setting
		/// Appearance.ImageBackground (and Appearance.ImageBackgroundStyle) changes what's
		/// returned by the BackGroundImage. If the Appearance property is returning an inherited
		/// appearance, setting the BackgroundImage property resets the Appearance property.
		/// </p>
		/// </remarks>
		[Browsable(false)]
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		public override Image BackgroundImage
		{
			// The property only forwards to the base. The attributes hide it from the designer and
			// from IntelliSense.
			get	{ return base.BackgroundImage; }
			set	{ base.BackgroundImage = value; }
		}

				#endregion BackgroundImage

				#region BorderStyle

		/// <summary>
		/// Returns or sets the style of the outer border
		/// </summary>
        /// <remarks>
        /// <p class="body">
        /// The <b>BorderStyle</b> property gets or sets the type of border that will be drawn around
        /// the control. The <b>BorderStyle</b> property can be set to the following values:
        /// <ul>
        /// <li>Default - Specifies the use of the default setting </li>
        /// <li>None - Specifies that no border is drawn. </li>
        /// <li>Solid - Specifies that a solid, single line border is drawn.</li>
        /// <li>Raised - Specifies that a raised border is drawn.</li>
        /// <li>Inset - Specifies that an inset border is drawn.</li>
        /// <li>Etched - Specifies that an etched border is drawn. </li>
        /// <li>Dashed - Specifies that a dashed border is drawn. </li>
        /// <li>Dotted - Specifies that a dotted border is drawn. </li>
        /// <li>DashDot - Specifies that a dashed, dotted border is drawn. </li>
        /// <li>DashDotDot - Specifies that a dashed, dotted, dotted border is drawn.</li>
        /// <li>Shadowed - Specifies that a shadowed border is drawn.</li>
        /// <li>RaisedSoft - Specifies that a raised soft border is drawn.</li>
        /// <li>RaisedThick - Specifies that a raised thick border is drawn.</li>
        /// <li>InsetSoft - Specifies that an inset soft border is drawn.</li>
        /// <li>InsetThick - Specifies that an inset thick border is drawn.</li>
        /// </ul>
        /// </p>
        /// <p class="body">
        /// The default value for this property is UIElementBorderStyle.Default, in which case
        /// <see cref="UltraDayView.Appearance" >Appearance</see>.<see cref="AppearanceBase.ResolveBorderStyle">ResolveBorderStyle</see> returns UIElementBorderStyle.Inset.
        /// </p>
		/// </remarks>
		[ LocalizedDescription("LD_UltraDayView_P_BorderStyle") ]
		[ LocalizedCategory("LC_Appearance") ]
		public UIElementBorderStyle BorderStyle
		{
			get{ return this.borderStyle; }
			set
			{
				// Validation runs only for a changed value. An undefined enum value throws
				// ArgumentOutOfRangeException before anything is stored.
				if ( value != this.borderStyle )
				{
					// make sure the value is within a range
					//
					if ( !Enum.IsDefined( typeof(UIElementBorderStyle),value) )
						throw new ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_73"), value, SR.GetString("LE_V2_Exception_139") );
						
					this.borderStyle = value;

					// The border takes space from the element layout, so the children are rebuilt
					// rather than only repainted.
					this.ControlUIElement.DirtyChildElements();

					this.NotifyPropChange( PropertyIds.BorderStyle );
				}
			}
		}

		/// <summary>
		/// Used by Infragistics WinControlDesigner class. You should not use it.
		/// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
		protected bool ShouldSerializeBorderStyle()
		{
			// Default is the unsaved value and matches what ResetBorderStyle assigns.
			if ( this.borderStyle != UIElementBorderStyle.Default )
				return true;

			return false;
		}

        /// <summary>
        /// Resets the <b>BorderStyle</b> property to its default value.  
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public void ResetBorderStyle()
		{
            // Resetting through the property validates the value, dirties the elements and raises
            // notification.
            this.BorderStyle = UIElementBorderStyle.Default;
		}
        
				#endregion BorderStyle

				#region CurrentState

        /// <summary>
        /// Indicates the current state of the DayView control.
        /// </summary>
        /// <remarks>
        /// <p class="body">
        /// Intellisense for '<b>CurrentState</b>' property is not available in designer. See
        /// sample code below for usage.
        /// </p>
        /// <p class="code">[Visual Basic]</p>
        /// <p class="code"><b>If</b> ( ultraDayView.CurrentState <b>And</b> UltraDayViewState.TimeSlotSelected ) = <b>True</b> <b> Then</b></p>
        /// <p class="code"><i>' Time slot(s) is selected.</i></p>
        /// <p class="code"><b>End If</b></p>
        /// <p class="code">[C#]</p>
        /// <p class="code"><b>if</b> ( UltraDayViewState.TimeSlotSelected == (ultraDayView.CurrentState &amp; UltraDayViewState.TimeSlotSelected) )</p>
        /// <p class="code">{</p>
        /// <p class="code">	<i>// Time slot(s) is selected.</i></p>
        /// <p class="code">}</p>
        /// </remarks>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public UltraDayViewState CurrentState
		{
			get
			{
                // Each bit below is tested independently, so several states can be reported
                // together. For example, a drag with selected appointments sets both
                // DraggingAppointments and AppointmentsSelected.
                UltraDayViewState state = 0;

                if (this.InPlaceApptEditManager.EditInProgress || this.InPlaceApptEditManager.EditIsPending)
                    state |= UltraDayViewState.AppointmentInEdit;

                if (this.selectingTimeSlots)
                    state |= UltraDayViewState.SelectingTimeSlots;

                if (this.appointmentDragData != null)
                    state |= UltraDayViewState.DraggingAppointments;

                // A range counts as a selection only when both its start and end dates are later
                // than DateTime.MinValue. A range object whose dates are still MinValue leaves the
                // TimeSlotSelected bit clear.
                if ((this.selectedTimeSlotRange != null) &&
                    (this.selectedTimeSlotRange.StartDateTime.Date > DateTime.MinValue) &&
                    (this.selectedTimeSlotRange.EndDateTime.Date > DateTime.MinValue))
                    state |= UltraDayViewState.TimeSlotSelected;

                if (this.SelectedVisibleDays.Count != 0)
                    state |= UltraDayViewState.VisibleDaySelected;

                if (this.AppointmentResizeData.Resizing)
                    state |= UltraDayViewState.ResizingAppointment;

				if (this.CalendarInfo.SelectedAppointments.Count > 0)
					state |= UltraDayViewState.AppointmentsSelected;

				if (this.CalendarInfo.NextDayIsInMinMaxRange)
					state |= UltraDayViewState.NextDayIsInMinMaxRange;

				if (this.CalendarInfo.PreviousDayIsInMinMaxRange)
					state |= UltraDayViewState.PreviousDayIsInMinMaxRange;

                return state;
            }
        }

                #endregion CurrentState

                #region Cursor

        /// <summary>
        /// Not supported in this control. Returns or sets the cursor that is displayed when the mouse pointer moves over the control.
        /// </summary>
        /// <remarks>
        /// <b>Cursor</b> is not supported in this control.
        /// </remarks>
        [Browsable(false)]
        [ EditorBrowsable(EditorBrowsableState.Never) ]
        public override Cursor Cursor
        {
            // The property only forwards to the base. The attributes hide it from the designer and
            // from IntelliSense.
            get { return base.Cursor; }
            set { base.Cursor = value; }
        }

        #endregion Cursor                

				#region EditAppearance 

		/// <summary>
		/// Returns or sets the appearance for the embedded editor used for editing the Appointment Title.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// The <b>EditAppearance</b> property controls the display of the Appointment title 
		/// while it is in edit mode. If the <b>EditAppearance</b> property is not
		/// set, the appearance of the embedded editor uses the settings of the 
		/// <see cref="UltraDayView.Appearance">Appearance</see> property.
		/// </p>
		/// </remarks>
        /// <seealso cref="UltraDayView.HasEditAppearance"/>
        /// <seealso cref="UltraDayView.ResetEditAppearance"/>
		[ LocalizedDescription("LD_UltraDayView_P_EditAppearance") ]
		[ LocalizedCategory("LC_Appearance") ]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public AppearanceBase EditAppearance
		{
			get
			{
				if ( this.editAppearanceHolder == null )
				{
					this.editAppearanceHolder = new AppearanceHolder( );
					this.editAppearanceHolder.SubObjectPropChanged += new PropChangeEventHandler( this.SubObjectPropChangeHandler );
				}

				this.editAppearanceHolder.Collection = this.Appearances;
				
				return this.editAppearanceHolder.Appearance;
			}

			set
			{
				if ( this.editAppearanceHolder == null || ( !this.editAppearanceHolder.HasAppearance 
					|| value != this.editAppearanceHolder.Appearance ) )
				{					
					if ( this.editAppearanceHolder == null )
					{
						this.editAppearanceHolder = new AppearanceHolder( );
						this.editAppearanceHolder.SubObjectPropChanged += new PropChangeEventHandler( this.SubObjectPropChangeHandler );
					}

					this.editAppearanceHolder.Collection = this.Appearances;
					this.editAppearanceHolder.Appearance = value;

					this.Invalidate( );

					this.NotifyPropChange( PropertyIds.EditAppearance );
				}
			}
		}

        /// <summary>
        /// Returns true if the EditAppearance property has been set.
        /// </summary>
        /// <seealso cref="EditAppearance"/>
        /// <seealso cref="ResetEditAppearance"/>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable( false)]
		public bool HasEditAppearance
		{
			get{ return ( this.editAppearanceHolder != null && this.editAppearanceHolder.HasAppearance ); }
		}

        /// <summary>
        /// Used by Infragistics WinControlDesigner class. You should not use it.
        /// </summary>
		protected bool ShouldSerializeEditAppearance()
		{
			return this.HasEditAppearance && this.editAppearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Resets the EditAppearance to it's default settings.
		/// </summary>
		/// <seealso cref="EditAppearance"/>
		/// <seealso cref="HasEditAppearance"/>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetEditAppearance()
		{
			if ( this.HasEditAppearance )
				this.editAppearanceHolder.Reset( );
		}

				#endregion EditAppearance

				#region EventManager
		
		/// <summary>
		/// Returns the <see cref="DayViewEventManager"/> object.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// Use the <b>EventManager</b> to determine the options used to display events within
		/// the Schedule control.
		/// </p>
		/// </remarks>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public DayViewEventManager EventManager
		{
			get
			{
				// The manager is created on first access and kept for the life of the control.
				if ( this.eventManager == null )
					this.eventManager = new DayViewEventManager( this );

				return this.eventManager;
			}
		}

				#endregion EventManager

				#region FirstVisibleTimeSlot
		
		/// <summary>
		/// Returns or sets the first visible <see cref="TimeSlot"/> within the control.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// The <b>FirstVisibleTimeSlot</b> property returns a TimeSlot that represents the
		/// first (visible) time slot in the current control's client area. The
		/// <b>FirstVisibleTimeSlot</b> property may return a different slot that
		/// the <see cref="TimeSlots">TimeSlots</see>(0) because the
		/// <see cref="TimeSlots">TimeSlots</see>(0), may be scrolled out of view.
		/// </p>
		/// </remarks>
		[ Browsable( false ) ] 
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public TimeSlot FirstVisibleTimeSlot
		{
			// The getter indexes TimeSlots by the stored index.
			get{ return this.TimeSlots[ this.FirstVisibleTimeSlotIndex ]; }
			set
			{
				// A null value throws a NullReferenceException here. Assigning the slot that is
				// already first does nothing.
				if ( value.Index != this.FirstVisibleTimeSlotIndex )
				{
                    // Scrollbar metrics are reset before the index moves, so the next layout
                    // measures from the new first slot.
                    this.ResetScrollbarMetrics();

					this.FirstVisibleTimeSlotIndex = value.Index;

					// We need to dirty the caption ui elements and check
					// if the scrollbar functionality needs to be displayed
					//
					this.NotifyPropChange( PropertyIds.FirstVisibleTimeSlot );
				}
			}
		}

				#endregion FirstVisibleTimeSlot

				#region Font

		/// <summary>
		/// This resolves the font of the ControlUIElement.
		/// </summary>
		[Browsable(false)] 
		[ EditorBrowsable(EditorBrowsableState.Never) ]
		public override Font Font
		{
			get { return base.Font; }
			set { base.Font = value; }
		}

				#endregion Font

				#region ForeColor

		/// <summary>
		/// This resolves the ForeColor of the control
		/// </summary>
		[Browsable(false)] 
		[ EditorBrowsable(EditorBrowsableState.Never) ]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public new Color ForeColor
		{
			get{ return base.ForeColor; }
			set{ base.ForeColor = value; }
		}

				#endregion ForeColor

				#region ScrollbarVisible

		/// <summary>
		/// Indicates whether the scrollbar will be displayed when necessary.
		/// </summary>
        /// <seealso cref="ResetScrollbarVisible"/>
		[ LocalizedDescription("LD_UltraDayView_P_ScrollbarVisible") ]
		[ LocalizedCategory("LC_Appearance") ]
		public bool ScrollbarVisible
		{
			get{ return this.scrollbarVisible; }
			set
			{
				if ( value != this.scrollbarVisible )
				{
					this.scrollbarVisible = value;

					this.ControlUIElement.DirtyChildElements( );

					this.NotifyPropChange( PropertyIds.ScrollbarVisible );
				}
			}
		}

		/// <summary>
		/// Used by Infragistics WinControlDesigner class. You should not use it.
		/// </summary>
        /// <seealso cref="ResetScrollbarVisible"/>
		protected bool ShouldSerializeScrollbarVisible()
		{
			// This default must equal the value that ResetScrollbarVisible stores.
			bool defaultScrollbarVisible = true;
			return this.scrollbarVisible != defaultScrollbarVisible;
		}

        /// <summary>
        /// Resets the ScrollbarVisible property to it's default value.
        /// </summary>
        /// <seealso cref="ShouldSerializeScrollbarVisible"/>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public void ResetScrollbarVisible()
		{
			this.scrollbarVisible = true;
		}

				#endregion ScrollbarVisible

				#region HideTimeSlotDescriptorArea

		/// <summary>
		/// Returns a value indicating whether the Time Slot Descriptor Area is hidden.
		/// </summary>
		/// <remarks>
		/// <p class="body">This property allows you to hide Time Slot Descriptor Area without
		/// hiding the Day Header. This allows us to created derived day view controls that show
		/// for example one time slot spanning multiple days.</p>
		/// </remarks>
		[ LocalizedCategory("LC_Appearance") ]
		[ LocalizedDescription("LD_UltraDayView_P_HideTimeSlotDescriptorArea") ]
		public bool HideTimeSlotDescriptorArea
		{
			get{ return this.hideTimeSlotDescriptorArea; }
			set
			{
				if ( value != this.hideTimeSlotDescriptorArea )
				{
					this.hideTimeSlotDescriptorArea = value;

					// Hiding or showing the descriptor area changes its width, so that width is
					// recalculated.
					this.TimeSlotDescriptorAreaMetrics.WidthDirty = true;

					// Current time indicator visibility is checked before the child elements are
					// dirtied, so the rebuilt elements use the updated state.
					this.VerifyCurrentTimeIndicatorVisibility( );

					this.ControlUIElement.DirtyChildElements( );

					this.NotifyPropChange( PropertyIds.HideTimeSlotDescriptorArea );
				}
    
			}
		}

		/// <summary>
		/// Resets the prop to its default value.
		/// </summary>
		/// <seealso cref="HideTimeSlotDescriptorArea"/>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetHideTimeSlotDescriptorArea()
		{
			this.hideTimeSlotDescriptorArea = false;
		}

				#endregion HideTimeSlotDescriptorArea

				#region IdleTimeBarColor

		/// <summary>
		/// Indicates the color of the bar that is drawn when IdleTimeBarVisibility is set to Visible.
		/// </summary>
		/// <seealso cref="DayViewEventManager.IdleTimeBarVisibility"/>
        /// <seealso cref="ResetIdleTimeBarColor"/>
		[ LocalizedDescription("LD_UltraDayView_P_IdleTimeBarColor") ]
		[ LocalizedCategory("LC_Appearance") ]
		public Color IdleTimeBarColor
		{
			get{ return this.idleTimeBarColor; }
			set
			{
				if ( value != this.idleTimeBarColor )
				{
					this.idleTimeBarColor = value;

					this.Invalidate( );

					this.NotifyPropChange( PropertyIds.IdleTimeBarColor );
				}
			}
		}

		/// <summary>
		/// Used by Infragistics WinControlDesigner class. You should not use it.
		/// </summary>
        protected bool ShouldSerializeIdleTimeBarColor()
		{
			// White is the unsaved default and matches ResetIdleTimeBarColor.
			return this.idleTimeBarColor != Color.White;
		}

        /// <summary>
        /// Resets the IdleTimeBarColor property to it's default value.
        /// </summary>
        /// <seealso cref="ShouldSerializeIdleTimeBarColor"/>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public void ResetIdleTimeBarColor()
		{
			// Resetting through the property repaints and raises notification when the color
			// changes.
			this.IdleTimeBarColor = Color.White;
		}

				#endregion IdleTimeBarColor

				#region KeyActionMappings

		/// <summary>
		/// Collection of mappings between keyboard keys 
		/// (<see cref="System.Windows.Forms.Keys"/>) and actions 
		/// (<see cref="UltraDayViewAction"/>) to perform.
		/// </summary>
		[ Browsable( false ) ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public UltraDayViewKeyActionMappings KeyActionMappings
		{
			// Always create the mappings object since someone may want to access it
			// and if we don't return a non-null object then they won't have the ability
			// to access it.
			// 
			get
			{
				// We could store these in the Appearances but for the sake of code readability
				// and ease of integration we will just store them in a member veriable because
				// they will be quite likely to be changed and saved on each instance level as 
				// opposed to being common accross multiple instances.
				// 
				if ( null == this.keyActionMappings )
					this.keyActionMappings = new UltraDayViewKeyActionMappings( );

				// The same instance is returned on every call once it has been created.
				return this.keyActionMappings;
			}
		}
		
				#endregion KeyActionMappings

				#region MinimumVisibleTimeSlots

		/// <summary>
		/// Returns or sets the a value indicating the minimum number of <see cref="TimeSlot"/> that will be visible if possible.
		/// </summary>
		[ LocalizedDescription("LD_UltraDayView_P_MinimumVisibleTimeSlots") ]
		[ LocalizedCategory("LC_Appearance") ]
		[ DefaultValue( 0 ) ]
		public int MinimumVisibleTimeSlots
		{
			get{ return this.minimumVisibleTimeSlots;}
			set
			{
                // An unchanged value returns before validation, so it never throws and raises no
                // notification.
                if ( this.minimumVisibleTimeSlots == value )
                    return;

				// Zero is the lowest accepted value and the default. Negative values throw before
				// any state changes.
				if ( value < 0 )
					throw new ArgumentOutOfRangeException( "value", value, "Value must be at least '0'" );

                // We should reset scrollbar metrics when MinimumVisibleTimeSlots changes,
                // unless the component is being initialized.
                // 
                if ( !this.isInitializingComponent )
                {
                    // The scrollbar and height metrics are reset in two cases only. The first is
                    // raising the minimum above the number of visible slots (for example, 12 with
                    // 10 visible). The second is lowering it while the all-day event area is
                    // taller than the day area (for example, 5 to 3 with the area at 200 and the
                    // day area at 150). Any other change keeps the current layout. This check is
                    // skipped entirely while the component is initializing.
                    if ( value > this.TotalVisibleTimeSlots
                        || ( value < this.minimumVisibleTimeSlots && this.AllDayEventManager.AllDayEventAreaHeight > this.DayAreaHeight ) )
                    {
                        this.ResetScrollbarMetrics();

                        // we need to dirty dayHeaderHeightDirty and timeSlotHeightDirty as well.
                        // 
                        this.TimeSlotDescriptorAreaMetrics.HeightDirty = true;
                        this.dayHeaderHeightDirty = true;
                        this.timeSlotHeightDirty = true;

                        this.ControlUIElement.DirtyChildElements( );
                    }
                }

				// The field is stored only after the check above, because that check compares the
				// new value against the old one in minimumVisibleTimeSlots. Assigning first would
				// make the "value < minimumVisibleTimeSlots" test always false.
				this.minimumVisibleTimeSlots = value;

				this.NotifyPropChange( PropertyIds.MinimumVisibleTimeSlots );
			}
		}
		
		private int MinimumVisibleTimeSlotsResolved
		{
			get
			{
				// The minimum is capped at the total slot count, so a count larger than what
				// exists is never requested. For example, a minimum of 30 with 24 slots resolves
				// to 24, and a minimum of 8 resolves to 8.
				if ( this.MinimumVisibleTimeSlots > this.TotalTimeSlots )
					return this.TotalTimeSlots;
				else 
					return this.MinimumVisibleTimeSlots;
			}
		}

				#endregion MinimumVisibleTimeSlots

				#region NonWorkingHourTimeSlotAppearance

		/// <summary>
		/// Returns or sets the appearance for the Time Slots that fall outside the time range specified in the associated <see cref="CalendarInfo"/>.
		/// </summary>
        /// <seealso cref="UltraDayView.HasNonWorkingHourTimeSlotAppearance"/>
        /// <seealso cref="UltraDayView.ResetNonWorkingHourTimeSlotAppearance"/>
		[ LocalizedDescription("LD_UltraDayView_P_NonWorkingHourTimeSlotAppearance") ]
		[ LocalizedCategory("LC_Appearance") ]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public AppearanceBase NonWorkingHourTimeSlotAppearance
		{
			get
			{
				if ( this.nonWorkingHourTimeSlotAppearanceHolder == null )
				{
					this.nonWorkingHourTimeSlotAppearanceHolder = new AppearanceHolder( );
					this.nonWorkingHourTimeSlotAppearanceHolder.SubObjectPropChanged += new PropChangeEventHandler( this.SubObjectPropChangeHandler );
				}

				this.nonWorkingHourTimeSlotAppearanceHolder.Collection = this.Appearances;
				
				return this.nonWorkingHourTimeSlotAppearanceHolder.Appearance;
			}

			set
			{
				// This follows the same rule as the other appearance setters: it is skipped only
				// when the same appearance is already held.
				if ( this.nonWorkingHourTimeSlotAppearanceHolder == null || ( !this.nonWorkingHourTimeSlotAppearanceHolder.HasAppearance 
					|| value != this.nonWorkingHourTimeSlotAppearanceHolder.Appearance ) )
				{					
					if ( this.nonWorkingHourTimeSlotAppearanceHolder == null )
					{
						this.nonWorkingHourTimeSlotAppearanceHolder = new AppearanceHolder( );
						this.nonWorkingHourTimeSlotAppearanceHolder.SubObjectPropChanged += new PropChangeEventHandler( this.SubObjectPropChangeHandler );
					}

					this.nonWorkingHourTimeSlotAppearanceHolder.Collection = this.Appearances;
					this.nonWorkingHourTimeSlotAppearanceHolder.Appearance = value;

					// Only a repaint is done. Slot appearance does not change any metric handled
					// by this setter.
					this.Invalidate( );

					this.NotifyPropChange( PropertyIds.NonWorkingHourTimeSlotAppearance );
				}
			}
		}

		/// <summary>
		/// Returns true if the NonWorkingHourTimeSlotAppearance property has been set.
        /// </summary>
        /// <seealso cref="NonWorkingHourTimeSlotAppearance"/>
        /// <seealso cref="ResetNonWorkingHourTimeSlotAppearance"/>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool HasNonWorkingHourTimeSlotAppearance
		{
            get { return (this.nonWorkingHourTimeSlotAppearanceHolder != null && this.nonWorkingHourTimeSlotAppearanceHolder.HasAppearance); }
		}

		/// <summary>
		/// Used by Infragistics WinControlDesigner class. You should not use it.
        /// </summary>
		protected bool ShouldSerializeNonWorkingHourTimeSlotAppearance()
		{
			return this.HasNonWorkingHourTimeSlotAppearance && 
				this.nonWorkingHourTimeSlotAppearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Resets the NonWorkingHourTimeSlotAppearance to it's default settings.
		/// </summary>
		/// <seealso cref="NonWorkingHourTimeSlotAppearance"/>
		/// <seealso cref="HasNonWorkingHourTimeSlotAppearance"/>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetNonWorkingHourTimeSlotAppearance()
		{
			// When no appearance is set, nothing is reset.
			if ( this.HasNonWorkingHourTimeSlotAppearance )
				this.nonWorkingHourTimeSlotAppearanceHolder.Reset( );
		}

				#endregion NonWorkingHourTimeSlotAppearance

				#region SelectedVisibleDayAppearance

		/// <summary>
		/// Returns or sets the appearance for selected visible days.
		/// </summary>
        /// <seealso cref="UltraDayView.HasSelectedVisibleDayAppearance"/>
        /// <seealso cref="UltraDayView.ResetSelectedVisibleDayAppearance"/>
		[ LocalizedDescription("LD_UltraDayView_P_SelectedVisibleDayAppearance") ]
		[ LocalizedCategory("LC_Appearance") ]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public AppearanceBase SelectedVisibleDayAppearance
		{
			get
			{
				if ( this.selectedVisibleDayAppearanceHolder == null )
				{
					this.selectedVisibleDayAppearanceHolder = new AppearanceHolder( );
					this.selectedVisibleDayAppearanceHolder.SubObjectPropChanged += new PropChangeEventHandler( this.SubObjectPropChangeHandler );
				}

				this.selectedVisibleDayAppearanceHolder.Collection = this.Appearances;

				return this.selectedVisibleDayAppearanceHolder.Appearance;
			}

			set
			{
				// Proceeds when there is no holder, when the holder is empty, or when the value
				// differs from the held appearance.
				if ( this.selectedVisibleDayAppearanceHolder == null 
                    || ! this.selectedVisibleDayAppearanceHolder.HasAppearance 
					|| value != this.selectedVisibleDayAppearanceHolder.Appearance )
				{					
					if ( this.selectedVisibleDayAppearanceHolder == null )
					{
						this.selectedVisibleDayAppearanceHolder = new AppearanceHolder( );
						this.selectedVisibleDayAppearanceHolder.SubObjectPropChanged += new PropChangeEventHandler( this.SubObjectPropChangeHandler );
					}

					this.selectedVisibleDayAppearanceHolder.Collection = this.Appearances;
					this.selectedVisibleDayAppearanceHolder.Appearance = value;

					this.Invalidate( );

					this.NotifyPropChange( PropertyIds.SelectedVisibleDayAppearance );
				}
			}
		}

		/// <summary>
		/// Returns true if the SelectedVisibleDayAppearance property has been set.
        /// </summary>
        /// <seealso cref="SelectedVisibleDayAppearance"/>
        /// <seealso cref="ResetSelectedVisibleDayAppearance"/>
		[ Browsable( false )]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool HasSelectedVisibleDayAppearance
		{
			get{ return ( null != this.selectedVisibleDayAppearanceHolder && this.selectedVisibleDayAppearanceHolder.HasAppearance ); }
		}

		/// <summary>
		/// Used by Infragistics WinControlDesigner class. You should not use it.
        /// </summary>
		protected bool ShouldSerializeSelectedVisibleDayAppearance( )
		{
			return this.HasSelectedVisibleDayAppearance && this.selectedVisibleDayAppearanceHolder.ShouldSerialize( );
		}

		/// <summary>
		/// Resets the SelectedVisibleDayAppearance to the default settings.
		/// </summary>
		/// <seealso cref="SelectedVisibleDayAppearance"/>
		/// <seealso cref="HasSelectedVisibleDayAppearance"/>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetSelectedVisibleDayAppearance( )
		{
			// When no appearance is set, nothing is reset.
			if ( this.HasSelectedVisibleDayAppearance )
				this.selectedVisibleDayAppearanceHolder.Reset( );
		}

				#endregion SelectedVisibleDayAppearance
     			
				#region SelectedTimeSlotAppearance

		/// <summary>
		/// Returns or sets the appearance for selected time slots.
		/// </summary>
        /// <seealso cref="UltraDayView.HasSelectedTimeSlotAppearance"/>
        /// <seealso cref="UltraDayView.ResetSelectedTimeSlotAppearance"/>
		[ LocalizedDescription("LD_UltraDayView_P_SelectedTimeSlotAppearance") ]
		[ LocalizedCategory("LC_Appearance") ]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public AppearanceBase SelectedTimeSlotAppearance
		{
			get
			{
				if ( this.selectedTimeSlotAppearanceHolder == null )
				{
					this.selectedTimeSlotAppearanceHolder = new AppearanceHolder( );
					this.selectedTimeSlotAppearanceHolder.SubObjectPropChanged += new PropChangeEventHandler( this.SubObjectPropChangeHandler );
				}

				this.selectedTimeSlotAppearanceHolder.Collection = this.Appearances;

				return this.selectedTimeSlotAppearanceHolder.Appearance;
			}

			set
			{
				// Proceeds when there is no holder, when the holder is empty, or when the value
				// differs from the held appearance.
				if ( this.selectedTimeSlotAppearanceHolder == null || ( ( !this.selectedTimeSlotAppearanceHolder.HasAppearance 
					|| value != this.selectedTimeSlotAppearanceHolder.Appearance ) ) )
				{					
					if ( this.selectedTimeSlotAppearanceHolder == null )
					{
						this.selectedTimeSlotAppearanceHolder = new AppearanceHolder( );
						this.selectedTimeSlotAppearanceHolder.SubObjectPropChanged += new PropChangeEventHandler( this.SubObjectPropChangeHandler );
					}

					this.selectedTimeSlotAppearanceHolder.Collection = this.Appearances;
					this.selectedTimeSlotAppearanceHolder.Appearance = value;

					this.Invalidate( );

					this.NotifyPropChange( PropertyIds.SelectedTimeSlotAppearance );
				}
			}
		}
			
				#endregion SelectedTimeSlotAppearance

		#endregion Public Properties

		#endregion Properties
	}
}
