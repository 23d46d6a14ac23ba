namespace Infragistics.Win.UltraWinTabbedMdi
{
	using System;
	using System.Windows.Forms;
	using System.Drawing;
	using System.Collections;
	using System.Runtime.Serialization.Formatters.Soap;
	using System.Runtime.Serialization;
	using System.Reflection;
	using System.Security;
	using Infragistics.Win.UltraWinTabs;
	using Infragistics.Shared;

	using Infragistics.Win;

	using Infragistics.Shared.Serialization;
	using System.ComponentModel.Design.Serialization;
	using System.ComponentModel.Design;
	using System.ComponentModel;
	using System.Security.Permissions;
    using Infragistics.Win.UltraWinTabbedMdi.Design;
	using System.Runtime.InteropServices;


	/// <summary>
	/// Extended MDI child managment component.
	/// </summary>
	[ToolboxItemFilter("System.Windows.Forms")]
	[System.Drawing.ToolboxBitmap(typeof(Infragistics.Win.UltraWinTabbedMdi.UltraTabbedMdiManager))]
    [System.ComponentModel.Designer(typeof(UltraTabbedMdiManagerDesigner), typeof(IDesigner))]
	[DefaultProperty("TabGroups")]
	[DefaultEvent("InitializeTab")]
    [System.ComponentModel.LicenseProvider(typeof(Infragistics.Shared.UltraLicenseProvider))]
    [UltraLicense("UltraTabbedMdiManager")]
	public partial class UltraTabbedMdiManager : UltraComponentControlManagerBase, IUltraLicensedComponent, IImageListProvider, ISupportInitialize, ITabbedMdiManager
	{
		#region Private Members

		private void InitializeFrom(ObjectStreamer streamer)
		{
			// Only streams whose assembly name contains this component's namespace are accepted. A
			// missing name or any other producer is rejected with InvalidCastException before any
			// state is touched.
			if (streamer.AssemblyName == null ||
				streamer.AssemblyName.IndexOf("Infragistics.Win.UltraWinTabbedMdi") < 0) 
			{
				throw new InvalidCastException(SR.GetString(null, "LE_V2_Exception_41"));
			}

			// first reset the control
			//
			this.ResetComponent( true );
			
			foreach (DictionaryEntry entry in streamer.Dictionary)
			{
				// Dictionary entries that are not SerializationEntry values carry no property and
				// are skipped.
				if (!(entry.Value is SerializationEntry))
					continue;

				SerializationEntry se = (SerializationEntry)entry.Value;

				switch (se.Name)
				{
					case "AllowHorizontalTabGroups":
					{
						this.allowHorizontalTabGroups = (bool)Infragistics.Shared.Serialization.Utils.DeserializeProperty(se, typeof(bool), this.allowHorizontalTabGroups );
						break;
					}
					case "AllowVerticalTabGroups":
					{
						this.allowVerticalTabGroups = (bool)Infragistics.Shared.Serialization.Utils.DeserializeProperty(se, typeof(bool), this.allowVerticalTabGroups );
						break;
					}
					case "Appearance":
					{
                        AppearanceHolder	temp = (AppearanceHolder)Infragistics.Shared.Serialization.Utils.DeserializeProperty(se, typeof(AppearanceHolder), this.appearanceHolder );

						// An existing holder is updated in place so it keeps its change hook. Only
						// a newly adopted holder needs to be hooked, and a null result leaves the
						// field null.
						if (this.appearanceHolder != null)
						{
							this.appearanceHolder.InitializeFrom(temp);
						}
						else
						{
							this.appearanceHolder = temp;
							if (this.appearanceHolder != null)
								this.appearanceHolder.SubObjectPropChanged += new PropChangeEventHandler(this.SubObjectPropChangeHandler);
						}

						break;
					}
					case "SplitterAppearance":
					{
                        AppearanceHolder	temp = (AppearanceHolder)Infragistics.Shared.Serialization.Utils.DeserializeProperty(se, typeof(AppearanceHolder), this.appearanceHolder );

						if (this.splitterAppearanceHolder != null)
						{
							this.splitterAppearanceHolder.InitializeFrom(temp);
						}
						else
						{
							this.splitterAppearanceHolder = temp;
							if (this.splitterAppearanceHolder != null)
								this.splitterAppearanceHolder.SubObjectPropChanged += new PropChangeEventHandler(this.SubObjectPropChangeHandler);
						}

						break;
					}
					case "Appearances":
					{
						// Unhook the old collection before replacing it. Otherwise edits to the
						// discarded collection would still raise change notifications on this
						// manager.
						if (this.appearances != null)
						{
							// we no longer should receive change notifications from the old collection
							this.appearances.SubObjectPropChanged -= new PropChangeEventHandler(this.SubObjectPropChangeHandler);

							this.appearances = null;
						}

						this.appearances = (AppearancesCollection)Infragistics.Shared.Serialization.Utils.DeserializeProperty(se, typeof(AppearancesCollection), this.appearances );

						// If deserialization yields null, appearances stays null rather than
						// keeping the old collection.
						if (null != this.appearances)
						{
							// initialize the collection and hook it
							this.appearances.Initialize(this);
							this.appearances.SubObjectPropChanged += new PropChangeEventHandler(this.SubObjectPropChangeHandler);
						}

						break;
					}
					case "TabSettings":
					{
						MdiTabSettings settings = (MdiTabSettings)Infragistics.Shared.Serialization.Utils.DeserializeProperty(se, typeof(MdiTabSettings), this.tabSettings);

						// if there's no settings object then set the deserialized 
						// one otherwise initialize it from the deserialized one
						//
						if ( null == this.tabSettings )
						{
							this.tabSettings = settings;

							if ( null != this.tabSettings )
							{
								this.tabSettings.InitializeOwner( this );
								this.tabSettings.SubObjectPropChanged += new PropChangeEventHandler( this.SubObjectPropChangeHandler );
							}
						}
						else
						{
							this.tabSettings.InitializeFrom( settings );
						}	
						break;
					}
					case "TabGroupSettings":
					{
						MdiTabGroupSettings settings = (MdiTabGroupSettings)Infragistics.Shared.Serialization.Utils.DeserializeProperty(se, typeof(MdiTabGroupSettings), this.tabGroupSettings);

						// if there's no settings object then set the deserialized 
						// one otherwise initialize it from the deserialized one
						//
						if ( null == this.tabGroupSettings )
						{
							this.tabGroupSettings = settings;

							if ( null != this.tabGroupSettings )
							{
								this.tabGroupSettings.InitializeOwner( this );
								this.tabGroupSettings.SubObjectPropChanged += new PropChangeEventHandler( this.SubObjectPropChangeHandler );
							}
						}
						else
						{
							this.tabGroupSettings.InitializeFrom( settings );
						}	
						break;
					}

					case "TabGroups":
					{
						// The old group collection is dropped even when the stream yields null. In
						// that case the manager ends up with no tab groups collection.
						if (this.tabGroups != null)
						{
							// we no longer should receive change notifications from the old collection
							this.tabGroups.SubObjectPropChanged -= new PropChangeEventHandler(this.SubObjectPropChangeHandler);

							this.tabGroups = null;
						}

						MdiTabGroupsCollection tabGroups = (MdiTabGroupsCollection)Infragistics.Shared.Serialization.Utils.DeserializeProperty(se, typeof(MdiTabGroupsCollection), this.tabGroups);

						// assign the deserialized collection
						//
						if ( null != tabGroups )
						{
							this.tabGroups = tabGroups;
							this.tabGroups.SubObjectPropChanged += new PropChangeEventHandler( this.SubObjectPropChangeHandler );

							// initialize each deserialized tab group with this manager
							//
							foreach ( MdiTabGroup tabGroup in this.tabGroups )
							{
								tabGroup.InitializeTabbedMdiManager( this );
							}
						}


						break;
					}
					case "ShowToolTips":
					{
						this.showToolTips = (bool)Infragistics.Shared.Serialization.Utils.DeserializeProperty(se, typeof(bool), this.showToolTips);
						break;
					}
					case "UseMnemonics":
					{
						this.useMnemonics = (bool)Infragistics.Shared.Serialization.Utils.DeserializeProperty(se, typeof(bool), this.useMnemonics);
						break;
					}
					case "Orientation":
					{
						this.orientation = (Orientation)Infragistics.Shared.Serialization.Utils.DeserializeProperty(se, typeof(Orientation), this.orientation);
						break;
					}
					case "SplitterBorderStyle":
					{
						this.splitterBorderStyle = (UIElementBorderStyle)Infragistics.Shared.Serialization.Utils.DeserializeProperty(se, typeof(UIElementBorderStyle), this.splitterBorderStyle);
						break;
					}
					case "MaxTabGroups":
					{
						this.maxTabGroups = (int)Infragistics.Shared.Serialization.Utils.DeserializeProperty(se, typeof(int), this.maxTabGroups);
						break;
					}
					case "ImageSize":
					{
						this.imageSize = (Size)Infragistics.Shared.Serialization.Utils.DeserializeProperty(se, typeof(Size), this.imageSize);
						break;
					}
					case "ImageTransparentColor":
					{
						this.imageTransparentColor = (System.Drawing.Color)Infragistics.Shared.Serialization.Utils.DeserializeProperty(se, typeof(System.Drawing.Color), this.imageTransparentColor);
						break;
					}
					// From here the base properties are assigned through their setters rather than
					// fields, so any side effects of those setters run during load.
					case "AlphaBlendMode":
					{
						this.AlphaBlendMode = (AlphaBlendMode)Infragistics.Shared.Serialization.Utils.DeserializeProperty(se, typeof(AlphaBlendMode), this.AlphaBlendMode);
						break;
					}
					case "Enabled":
					{
						this.Enabled = (bool)Infragistics.Shared.Serialization.Utils.DeserializeProperty(se, typeof(bool), this.Enabled);
						break;
					}
					case "FlatMode":
					{
						this.FlatMode = (bool)Infragistics.Shared.Serialization.Utils.DeserializeProperty(se, typeof(bool), this.FlatMode);
						break;
					}
					case "SupportThemes":
					{
						this.SupportThemes = (bool)Infragistics.Shared.Serialization.Utils.DeserializeProperty(se, typeof(bool), this.SupportThemes);
						break;
					}
					case "HiddenTabs":
						{
							// If there's an existing collection remove our change 
							// notification handler from it.
							//
							if (null != this.hiddenTabs)
							{
								this.hiddenTabs.SubObjectPropChanged -= new PropChangeEventHandler(this.SubObjectPropChangeHandler);

								this.hiddenTabs = null;
							}

							// Each hidden tab is given this manager as owner, just as the tab
							// groups are above.
							HiddenMdiTabsCollection col = (HiddenMdiTabsCollection)Infragistics.Shared.Serialization.Utils.DeserializeProperty(se, typeof(HiddenMdiTabsCollection), this.hiddenTabs);

							if (null != col)
							{
								this.hiddenTabs = col;
								this.hiddenTabs.SubObjectPropChanged += new PropChangeEventHandler(this.SubObjectPropChangeHandler);

								foreach (MdiTab tab in this.hiddenTabs)
									tab.InitializeOwner( this );
							}

							break;
						}
					case "SplitterWidth":
						{
							this.splitterWidth = (int)Infragistics.Shared.Serialization.Utils.DeserializeProperty(se, typeof(int), this.SplitterWidth);
							break;
						}
					case "ActiveTabGroupIndex":
						{
							// The active group index is only stored here, not applied, and
							// defaults to -1 when absent. It is resolved once tabs and groups
							// exist.
							this.serializedActiveTabGroupIndex = (int)Infragistics.Shared.Serialization.Utils.DeserializeProperty(se, typeof(int), -1);
							break;
						}
					case "BorderStyle":
						{
							this.borderStyle = (MdiClientBorderStyle)Infragistics.Shared.Serialization.Utils.DeserializeProperty(se, typeof(MdiClientBorderStyle), this.borderStyle);
							break;
						}
					case "BorderColor":
						{
							this.borderColor = (System.Drawing.Color)Infragistics.Shared.Serialization.Utils.DeserializeProperty(se, typeof(System.Drawing.Color), Color.Empty);
							break;
						}
				}
			}
		}

		// create the ObjectStreamer class that is used to serialize the object
		//
		private ObjectStreamer CreateObjectStreamer()
		{
			// The 25 is the dictionary size the comment at the end of this method refers to.
			// Adding properties means keeping that figure in step.
			ObjectStreamer streamer = new ObjectStreamer("Infragistics.Win.UltraWinTabbedMdi", 25);

			// store the dictionary
			IDictionary		dictionary = streamer.Dictionary;

			// Serialize only non-default properties
			//
			if (this.ShouldSerializeAllowHorizontalTabGroups() == true)
				dictionary.Add("AllowHorizontalTabGroups", this.AllowHorizontalTabGroups);
			if (this.ShouldSerializeAllowVerticalTabGroups() == true)
				dictionary.Add("AllowVerticalTabGroups", this.AllowVerticalTabGroups);
			if (this.ShouldSerializeAppearance())
				dictionary.Add("Appearance", this.appearanceHolder);
			if (this.ShouldSerializeSplitterAppearance())
				dictionary.Add("SplitterAppearance", this.splitterAppearanceHolder);
			if (ShouldSerializeAppearances())
				dictionary.Add("Appearances", this.Appearances);
			if (ShouldSerializeTabSettings())
				dictionary.Add("TabSettings", this.TabSettings);
			if (ShouldSerializeTabGroupSettings())
				dictionary.Add("TabGroupSettings", this.TabGroupSettings);
			if (ShouldSerializeTabGroups())
				dictionary.Add("TabGroups", this.TabGroups);
			if (ShouldSerializeShowToolTips())
				dictionary.Add("ShowToolTips", this.ShowToolTips);
			if (ShouldSerializeUseMnemonics())
				dictionary.Add("UseMnemonics", this.UseMnemonics);
			if (ShouldSerializeOrientation())
				dictionary.Add("Orientation", this.Orientation);
			if (ShouldSerializeSplitterBorderStyle())
				dictionary.Add("SplitterBorderStyle", this.SplitterBorderStyle);
			if (ShouldSerializeMaxTabGroups())
				dictionary.Add("MaxTabGroups", this.MaxTabGroups);
			if (ShouldSerializeSplitterWidth())
				dictionary.Add("SplitterWidth", this.SplitterWidth);
			if (ShouldSerializeImageSize())
				dictionary.Add("ImageSize", this.ImageSize);
			if (ShouldSerializeImageTransparentColor())
				dictionary.Add("ImageTransparentColor", this.ImageTransparentColor);

			// Base Semantic properties
			//
			if (this.AlphaBlendMode != AlphaBlendMode.Optimized)
				dictionary.Add("AlphaBlendMode", this.AlphaBlendMode);
			if (this.Enabled != true)
				dictionary.Add("Enabled", this.Enabled);
			if (this.FlatMode != false)
				dictionary.Add("FlatMode", this.FlatMode);
			if (this.SupportThemes != true)
				dictionary.Add("SupportThemes", this.SupportThemes);
			if (HasHiddenTabs)
				dictionary.Add("HiddenTabs", this.HiddenTabs);

			MdiTab t = this.ActiveTab;

			// The active group index is written only when the active tab sits in a group. A hidden
			// or absent active tab leaves the entry out, and load falls back to -1.
			if (null != t && null != t.TabGroup)
				dictionary.Add("ActiveTabGroupIndex", t.TabGroup.Index);

			if (BorderStyle != MdiClientBorderStyle.None)
				dictionary.Add("BorderStyle", this.BorderStyle);

			if (!BorderColor.IsEmpty)
				dictionary.Add("BorderColor", this.BorderColor);

			// Add additional serializable properties below. Make sure to update the 
			// size of the dictionary passed to the ObjectStreamer above...
			//
			return streamer;
		}

		private void RestoreTabs(MdiTabsBaseCollection tabs)
		{
			// While this flag is set, control-added and child-activated notifications from the
			// host are ignored, so reassigning forms does not spawn tabs or move activation. The
			// finally block clears it even if a handler throws.
			this.isRestoringTabs = true;

			try
			{
				// Tells RestoreTab handlers whether the tabs came from an MdiTabsCollection or
				// from another tab collection, such as hidden tabs.
				bool isCollection = tabs is MdiTabsCollection;

				foreach (MdiTab tab in tabs)
				{
					RestoreTabEventArgs args = new RestoreTabEventArgs(tab, isCollection);
					
					// if we have persisted info then try to match that up to the 
					// persisted info on a form
					if (null != tab.PersistedInfo)
						args.Form = FindMatchingForm(tab);

					// raise an event allowing the user to look at the persisted info
					// to match it up with a form.
					this.InvokeEvent(TabbedMdiEventIds.RestoreTab, args);

					if (null != args.Form)
					{
						// if the form was already in a tab then discard that tab
						MdiTab existingTab = this.GetTabFromForm(args.Form, false, false, false);

						if (null != existingTab)
							existingTab.MdiChild = null;

						// associate the tab with the form
						tab.MdiChild = args.Form;

						// initialize the tab based on the form's style
						this.InitializeTabFormSettings(tab);
					}
				}
			}
			finally
			{
				this.isRestoringTabs = false;
			}
		}

		private Form FindMatchingForm(MdiTab tab)
		{
			if (null == tab || null == tab.PersistedInfo || null == this.mdiParent)
				return null;

			// get the children of the mdi form
			foreach(Form form in this.MdiParent.MdiChildren)
			{
				ICustomMdiTab iCustomTab = form as ICustomMdiTab;

				if (null == iCustomTab)
					continue;

				// found a match so return that form
				if (object.Equals(iCustomTab.UniqueId, tab.PersistedInfo))
				{
					if (null == this.GetTabFromForm(form, false, false, false))
						return form;
				}
			}

			return null;
		}

		#region Subclassing

		private void EnsureOnlyOneTabbedMdiManager(System.Windows.Forms.Form form)
		{
			if (this.DesignMode)
				return;

			if (null == form)
				return;

			// check that we're the only instance for the mdi parent
			ITabbedMdiManager manager = MdiParentManager.GetTabbedMdiManager(form);

			// if we find another tab group manager then throw an exception
			if (null != manager)
				throw new InvalidOperationException(SR.GetString(null, "LE_V2_Exception_42"));
		}

		// subclassing related methods
		private void UnhookMdiParent()
		{
			if (this.DesignMode)
				return;

			if (null == this.mdiParent)
				return;

			if (this.hookedMdiParent == false)
				return;

			// Teardown mirrors HookMdiParent: unregister, drop parent events, release the client,
			// then let go of tabs and forms.
			MdiParentManager.UnregisterTabbedMdiManager(this, this.mdiParent);

			this.mdiParent.ControlAdded -= new ControlEventHandler(this.OnMdiParentFormControlAdded);
			this.mdiParent.ControlRemoved -= new ControlEventHandler(this.OnMdiParentFormControlRemoved);
			this.mdiParent.MdiChildActivate -= new EventHandler(this.OnMdiParentMdiChildActivated);
			this.hookedMdiParent = false;

			this.UnhookMdiClient(this.mdiClient);

			this.ReleaseMdiTabsAndForms();
		}
		
		/// <summary>
		/// Subscribes to events of the mdi parent and hooks its mdi client.
		/// </summary>
		private void HookMdiParent()
		{
			if (this.DesignMode)
				return;

			if (null == this.mdiParent)
				return;

			// Nothing is hooked during initialization; the parent stays unhooked until a later
			// call finds initialization finished.
			if (this.IsInitializing)
				return;

			// make sure there are no other tab group managers connected to this mdi parent
			this.EnsureOnlyOneTabbedMdiManager(this.mdiParent);

			if (this.hookedMdiParent)
				return;

			MdiParentManager.RegisterTabbedMdiManager(this, this.mdiParent);

			this.mdiParent.ControlAdded += new ControlEventHandler(this.OnMdiParentFormControlAdded);
			this.mdiParent.ControlRemoved += new ControlEventHandler(this.OnMdiParentFormControlRemoved);
			this.mdiParent.MdiChildActivate += new EventHandler(this.OnMdiParentMdiChildActivated);
			this.hookedMdiParent = true;

			// Passing null makes HookMdiClient search the parent's controls for its client.
			this.HookMdiClient(null);

			// Only create tabs if there is an mdi client.
			//
			if ( this.mdiClient != null )
				this.CreateTabsForForms(this.MdiParent.MdiChildren);
		}

		private void HookMdiClient(System.Windows.Forms.MdiClient mdiClient)
		{
			// by default this will be an in-process subclass but
			// we can potentially provide an out-of-procc subclasser
			// instance
			//
			if (this.DesignMode)
				return;

			if (this.IsInitializing)
				return;

			if (this.hookedMdiClient)
				return;

			if (this.mdiParent == null)
				return;

			// if no mdi client was provided, search the controls 
			// of the mdi parent for it
			//
            if (null == mdiClient)
            {
                foreach (Control c in this.mdiParent.Controls)
                {
                    if (c is MdiClient)
                    {
                        mdiClient = c as MdiClient;
                        break;
                    }
                }
            }

			if ( null == mdiClient )
				return;

			this.mdiClient = mdiClient;
			
			this.mdiClient.ControlAdded	+= new ControlEventHandler(this.OnMdiClientControlAdded);
			this.mdiClient.ControlRemoved += new ControlEventHandler(this.OnMdiClientControlRemoved);
			this.mdiClient.Resize += new EventHandler(this.OnMdiClientResize);
			this.mdiClient.LocationChanged += new EventHandler(this.OnMdiClientLocationChanged);
			this.mdiClient.Layout += new LayoutEventHandler(this.OnMdiClientLayout);

			// if the handle isn't created yet, wait for it before subclassing
			//
            if (!this.mdiClient.IsHandleCreated)
            {
                this.mdiClient.HandleCreated += new EventHandler(this.OnMdiClientHandleCreated);
            }
                this.hookedMdiClient = true;

			// 1/19/03 - do the subclassing now that our mdiclient handle is created
			if (this.mdiClient.IsHandleCreated)
				this.SubclassMdiClient(mdiClient);
		}

		private void UnhookMdiClient(MdiClient mdiClient)
		{
			// if no mdi client was provided, search the controls 
			// of the mdi parent for it
			//
            if (null == mdiClient)
            {
                foreach (Control c in this.mdiParent.Controls)
                {
                    if (c is MdiClient)
                    {
                        mdiClient = c as MdiClient;
                        break;
                    }
                }
            }

			if ( null == mdiClient )
				return;

			// Removing a handler that was never added is harmless, so this list can unhook every
			// event whether or not the handle was pending.
			mdiClient.HandleCreated -= new EventHandler(this.OnMdiClientHandleCreated);
			mdiClient.ControlAdded -= new ControlEventHandler(this.OnMdiClientControlAdded);
			mdiClient.ControlRemoved -= new ControlEventHandler(this.OnMdiClientControlRemoved);
			mdiClient.Resize -= new EventHandler(this.OnMdiClientResize);
			mdiClient.LocationChanged -= new EventHandler(this.OnMdiClientLocationChanged);
			mdiClient.Layout -= new LayoutEventHandler(this.OnMdiClientLayout);
			this.hookedMdiClient = false;

			this.UnsubclassMdiClient();

			this.mdiClient = null;
		}

		private void SubclassMdiClient(MdiClient mdiClient)
		{
			if (this.IsMdiClientSubclassed)
				return;

			if (!mdiClient.IsHandleCreated)
				return;

			try 
			{
				// Assigning a window handle needs unmanaged code permission, asserted for this
				// call. If the assert fails, the client is left unsubclassed and the lack of
				// rights is recorded.
				SecurityPermission perm = new SecurityPermission(SecurityPermissionFlag.UnmanagedCode);
				perm.Assert();

				// A preset subclasser gets the first chance. If it is absent or Activate returns
				// false, the in-process subclasser is used.
				if ( null != this.mdiClientSubclasser && this.mdiClientSubclasser.Activate(this,  mdiClient) )
				{
					// out-of-process subclasser activated
				}
				else
				{	
					// our subclass will be in-process
					this.SubclassMdiClientUnsafe(mdiClient);
				}
			}
			catch (SecurityException)
			{
				// 1/22/03 - We need to identify here whether we have unmanaged code 
				// privileges
				//
				this.hasUnmanagedCodeRights = false;
			}
		}
	
		private void SubclassMdiClientUnsafe(MdiClient mdiClient)
		{
			MdiClientSubclasser subclasser = new MdiClientSubclasser(this);
			subclasser.AssignHandle( mdiClient.Handle );
			this.mdiClientSubclasser = subclasser;
		}

		private void UnsubclassMdiClient()
		{
			if ( null == this.mdiClientSubclasser )
				return;

			// unsubclass the mdi client
			this.mdiClientSubclasser.Unsubclass();
		}

		#endregion Subclassing

		#region MdiParentEventMethods

		private void OnMdiParentFormControlAdded(object sender, ControlEventArgs e)
		{
			if (!(e.Control is MdiClient))
				return;

			this.HookMdiClient(e.Control as MdiClient);		
		}

		private void OnMdiParentFormControlRemoved(object sender, ControlEventArgs e)
		{
			if (!(e.Control is MdiClient))
				return;
			
			this.UnhookMdiClient(e.Control as MdiClient);		
		}

		private void OnMdiParentMdiChildActivated(object sender, EventArgs e)
		{
			// We sometimes get this event while have 
			// disposed of the tabs already.
			//
			if ( this.IsRestoringTabs || this.IsReleasingTabs )
				return;

			if ( this.IsInitializing )
				return;

			// The previously cached tab is redrawn, then the new active tab is cached and redrawn,
			// so both the old and new selection states repaint.
			this.CacheLastActiveTabGroup();

			if (null !=  this.cachedActiveTab && null != this.cachedActiveTab.TabGroup)
				this.cachedActiveTab.TabGroup.DirtyTabItem(this.cachedActiveTab, true, false, false);

			this.cachedActiveTab = this.ActiveTab;

			if (null !=  this.cachedActiveTab && null != this.cachedActiveTab.TabGroup)
				this.cachedActiveTab.TabGroup.DirtyTabItem(this.cachedActiveTab, true, false, false);

			// In rare cases, if the actual activation triggered
			// the event, we'll get into a recursive call.
			//
			if ( this.IsActivatingMdiChild )
				return;

			if ( this.SubclasserActivatingMdiChild )
				return;

			// if the form transitioned, lets make sure the tabs are updated
			// to reflect the new state
			this.EnsureActiveTabIsSelected( true );

			// Ok, let's put the tab in view if it isn't already
			if ( null != this.ActiveTab )
			{
				this.ActiveTab.EnsureTabInView();
			}
		}

		#endregion MdiParentEventMethods

		#region MdiClientEventMethods

		private void OnMdiClientLocationChanged(object sender, EventArgs e)
		{
			this.PositionAndSizeTabGroups();
		}

		/// <summary>
		/// Subclasses the MDI client once its window handle has been created.
		/// </summary>
		private void OnMdiClientHandleCreated(object sender, EventArgs e)
		{
			// 1/19/03 - We should subclass the mdi client after it has been 
			// created
			//
            if (!this.IsMdiClientSubclassed)
            {
                this.SubclassMdiClient(sender as MdiClient);
            }

			// once the subclass is in place we no longer need this event
			//
			if ( !this.IsMdiClientSubclassed )
				return;

			Control c = sender as Control;

			if ( null != c )
				c.HandleCreated -= new EventHandler(this.OnMdiClientHandleCreated);
		}

		private void OnMdiClientLayout(object sender, LayoutEventArgs e)
		{
		}

		private void OnMdiClientControlRemoved(object sender, ControlEventArgs e)
		{			
			
			if (this.IsInitializing)
				return;

			if (e.Control is Form)
			{
				// The tab may be null for a form with no tab; it is passed on as is.
				MdiTab tab = this.GetTabFromForm(e.Control as Form, false, false, false);
				this.RemoveTabFromTabGroup(tab);
			}
		}

		private void OnMdiClientControlAdded(object sender, ControlEventArgs e)
		{
			// Don't create a tab if we're initializing because the 
			// desiger will have added and removed an mdi child form.
			//
			if ( IsInitializing )
				return;

			if (this.IsRestoringTabs)
				return;

			// first make sure there isn't already a tab
			MdiTab tab = this.GetTabFromForm(e.Control as Form, false, false, false);

			if ( null != tab )
				return;

			this.CreateTabsForForms( new Form[] { e.Control as Form } );
		}

		private void OnMdiClientResize(object sender, EventArgs e)
		{	
			// The client size is cached even with no tab groups, so it is current when groups are
			// added later.
			this.CachedMdiClientSize();
			
			if (!this.HasTabGroups)
				return;

			// Extents are recomputed first, then every group's metrics are dirtied, and
			// positioning runs last on the fresh sizes.
			this.InitializeTabGroupExtents(true);
			this.DirtyTabGroups( MdiTabGroup.TabManagerChangeType.AllMetrics | MdiTabGroup.TabManagerChangeType.Invalidate );
			this.TabGroupManager.DirtyAllTabGroups();
			this.PositionAndSizeTabGroups();
		}

		#endregion MdiClientEventMethods

		#region TabGroupControlMethods

		private void RemoveTabGroupControls()
		{
			foreach (MdiTabGroup tabGroup in this.TabGroups)
				this.RemoveTabGroupControl( tabGroup );
		}

		private void RemoveTabGroupControl( MdiTabGroup tabGroup )
		{
			MdiTabGroupControl tabGroupControl = this.TabGroupControls[tabGroup] as MdiTabGroupControl;

			if ( null == tabGroupControl )
				return;

			tabGroupControl.FontChanged -= new EventHandler(this.OnTabGroupControlFontChanged);

			// The group is removed from the map before disposal, so the map never holds a disposed
			// control.
			this.TabGroupControls.Remove( tabGroup );
			tabGroupControl.Dispose();
		}

		private void CreateTabGroupControls()
		{
			if ( ! this.Enabled )
				return;

			// enumerate the tabgroups and create the missing controls
			foreach (MdiTabGroup tabGroup in this.TabGroups)
			{
				MdiTabGroupControl tabGroupControl = this.TabGroupControls[tabGroup] as MdiTabGroupControl;
				
				if ( null == tabGroupControl )
					this.CreateTabGroupControl( tabGroup );
			}
		}

		private void CreateTabGroupControl( MdiTabGroup tabGroup )
		{
			if ( ! this.Enabled )
				return;

			MdiTabGroupControl newTabGroupControl = this.CreateMdiTabGroupControl( tabGroup );

			if ( null == newTabGroupControl )
				throw new System.ArgumentNullException(SR.GetString(null, "LE_V2_Exception_43"));

			// New group controls start hidden; showing them is left to later layout.
			newTabGroupControl.Visible = false;

			// hook up events
			newTabGroupControl.FontChanged += new EventHandler(this.OnTabGroupControlFontChanged);
			newTabGroupControl.DragDrop += new DragEventHandler(this.OnTabGroupControlDragDrop);
			newTabGroupControl.DragEnter += new DragEventHandler(this.OnTabGroupControlDragEnter);
			newTabGroupControl.DragLeave += new EventHandler(this.OnTabGroupControlDragLeave);
			newTabGroupControl.DragOver += new DragEventHandler(this.OnTabGroupControlDragOver);

			if (this.CanSetAllowDrop && this.allowExternalDrop)
				newTabGroupControl.AllowDrop = true;

			newTabGroupControl.ContextMenu = this.TabContextMenu;
 
            // add the connection between the control and the group.
            this.TabGroupControls.Add( tabGroup, newTabGroupControl );

            this.MdiParent.Controls.Add( newTabGroupControl );

            // Child index 0 puts the group control at the top of the parent's z-order, above the
            // client.
            this.MdiParent.Controls.SetChildIndex(newTabGroupControl, 0);
		}

		#endregion TabGroupControlMethods

		#region SplitterControlMethods

		private void CreateSplitterControls()
		{
			if ( ! this.Enabled )
				return;

			int groupCount = this.TabGroups.Count;

			for (int i = 0; i < groupCount; i++)
			{
				MdiTabGroup tabGroup = this.TabGroups[i];
				SplitterBarControl splitter = this.SplitterControls[tabGroup] as SplitterBarControl;

				// Splitters are kept in step with the manager's decision: an existing splitter
				// that is still needed stays, one no longer needed is removed, and a missing one
				// that is needed is created.
				bool needsSplitter = this.TabGroupManager.NeedsSplitter(tabGroup);

				if ( null != splitter && needsSplitter )
					continue;

				// do we need to remove the splitter?
				if ( null != splitter && false == needsSplitter )
				{
					this.RemoveSplitterControl(tabGroup);
					continue;
				}
				
				// do we need to add one?
				if ( null == splitter && needsSplitter )
				{

					this.CreateSplitterControl(tabGroup);
					continue;
				}
			}
		}

		#endregion SplitterControlMethods

		#endregion Private Members
	}
}
