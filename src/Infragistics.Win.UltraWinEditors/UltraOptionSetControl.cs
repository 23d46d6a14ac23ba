using System;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Drawing;
using System.Drawing.Imaging;
using System.ComponentModel;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinEditors
{
	/// <summary>
	/// Control designer for the UltraOptionSetControl.
	/// </summary>
	public class UltraOptionSetControlDesigner : Infragistics.Win.UltraControlDesigner
	{
		/// <summary>
		/// Constructor
		/// </summary>
		public UltraOptionSetControlDesigner() : base()
		{
		}

		/// <summary>
		/// Called after the ControlDesignwer creats a component.
		/// </summary>
		public override void OnSetComponentDefaults()
		{
			// The cast throws if the designer is attached to anything other than an
			// UltraOptionSet.
			UltraOptionSet optionSet = ((UltraOptionSet)this.Control);

			// if no items are avaible then add one
			//
			if ( 0 == optionSet.Items.Count )
			{
				// Adding one item only when the list is empty means a freshly placed control
				// always shows a radio button, while items already present are left unchanged.
				optionSet.Items.Add("Default Item");
			}
		}	
	}

	/// <summary>
	/// Class which supplies certain side-channel information about the UltraOptionSetControl control.  This class exposes
	/// methods which are then used by the elements created by the UltraOptionSetControl to gather and modify side-channel 
	/// information.
	/// </summary>
	public class UltraOptionSetControlOwnerInfo : EmbeddableEditorOwnerBase
	{
		private UltraOptionSet ultraOptionSet = null;

		/// <summary>
		/// Contructor
		/// </summary>
		/// <param name="optionSet">UltraOptionSetControl for which this class supplies side-channel information.</param>
		public UltraOptionSetControlOwnerInfo(UltraOptionSet optionSet)
		{
			// No null check is made here; every member that reads the control would fail later if
			// null were passed.
			ultraOptionSet = optionSet;
		}

		/// <summary>
		/// Indicates whether the owner is in design mode.
		/// </summary>
		public override bool DesignMode
		{
			get
			{
				return this.UltraOptionSet.IsDesignMode;
			}
		}

		/// <summary>
		/// Returns the value list for the editor (if value list is in use).
		/// </summary>
		/// <param name="ownerContext">Context for which to return side-channel information.  Normally, owner context would
		/// be distinct logical instances of the editor on the control.  For example, the grid would supla a cell value as
		/// the owner context -- allowing the control owner to supply side-channel information which was specific to that
		/// cell.  In this case, the owner context will be unused, since this control only has one logical editor.</param>
		public override Infragistics.Win.IValueList GetValueList(object ownerContext)
		{
			return this.UltraOptionSet.ValueList;
		}

		/// <summary>
		/// Returns the control supplying the side-channel information.
		/// </summary>
		/// <param name="ownerContext">Context for which to return side-channel information.  Normally, owner context would
		/// be distinct logical instances of the editor on the control.  For example, the grid would supla a cell value as
		/// the owner context -- allowing the control owner to supply side-channel information which was specific to that
		/// cell.  In this case, the owner context will be unused, since this control only has one logical editor.</param>
		public override Control GetControl(object ownerContext)
		{
			return this.UltraOptionSet;
		}

		/// <summary>
		/// Returns the data type of the information which the editor is presenting.
		/// </summary>
		/// <param name="ownerContext">Context for which to return side-channel information.  Normally, owner context would
		/// be distinct logical instances of the editor on the control.  For example, the grid would supla a cell value as
		/// the owner context -- allowing the control owner to supply side-channel information which was specific to that
		/// cell.  In this case, the owner context will be unused, since this control only has one logical editor.</param>
		public override Type GetDataType(object ownerContext)
		{
			// The value is reported as object because items may hold values of any type, so no
			// conversion to a specific type is implied.
			return typeof( object );
		}

		/// <summary>
		/// Returns formatting information which the editor should use for rendering.
		/// </summary>
		/// <param name="ownerContext">Context for which to return side-channel information.  Normally, owner context would
		/// be distinct logical instances of the editor on the control.  For example, the grid would supla a cell value as
		/// the owner context -- allowing the control owner to supply side-channel information which was specific to that
		/// cell.  In this case, the owner context will be unused, since this control only has one logical editor.</param>
		/// <param name="format">Format string corresponding to the message to be set.  (.NET format string).</param>
		/// <param name="provider">Format provider corresponding to the message to be set (.NET format provider).</param>
		public override void GetFormatInfo(	object ownerContext,
			out string format, out IFormatProvider provider)
		{
			// Null format and provider mean values are shown without owner-supplied formatting.
			format = null;
			provider = null;
		}

		/// <summary>
		/// Returns the value which the editor should render (unformatted)
		/// </summary>
		/// <param name="ownerContext">Context for which to return side-channel information.  Normally, owner context would
		/// be distinct logical instances of the editor on the control.  For example, the grid would supla a cell value as
		/// the owner context -- allowing the control owner to supply side-channel information which was specific to that
		/// cell.  In this case, the owner context will be unused, since this control only has one logical editor.</param>
		public override object GetValue(object ownerContext)
		{
			// The value comes from the option set control, so the editor is given the control's
			// current selection.
			return this.UltraOptionSet.Value;
		}

		/// <summary>
		/// Returns whether the editor is enabled.
		/// </summary>
		/// <param name="ownerContext">Context for which to return side-channel information.  Normally, owner context would
		/// be distinct logical instances of the editor on the control.  For example, the grid would supla a cell value as
		/// the owner context -- allowing the control owner to supply side-channel information which was specific to that
		/// cell.  In this case, the owner context will be unused, since this control only has one logical editor.</param>
		public override bool IsEnabled(object ownerContext)
		{
			return this.UltraOptionSet.Enabled;
		}

		/// <summary>
		/// Resolves appearance information for the editor.
		/// </summary>
		/// <param name="ownerContext">Context for which to return side-channel information.  Normally, owner context would
		/// be distinct logical instances of the editor on the control.  For example, the grid would supla a cell value as
		/// the owner context -- allowing the control owner to supply side-channel information which was specific to that
		/// cell.  In this case, the owner context will be unused, since this control only has one logical editor.</param>
		/// <param name="appearance">Appearance info struct to resolve against and fill in.</param>
		/// <param name="requestedProps">Appearance properties which are requested.  The control owner should update this
		/// parameter to indicate which appearance properties were resolved.</param>
		/// <param name="area">Specifies the area for which to resolve the appearance.</param>
		/// <param name="hotTracking">Specifies whether hot tracking appearance should be use if applicable.</param>
		/// <param name="customArea">In the case where <paramref name="area"/> equals UIElementPart.CustomArea, this field
		/// specifies which custom area is being requested.  Value can be null or empty.</param>
		/// <returns>True if the owner successfully</returns>
		/// <remarks>
		/// <p class="body">
		/// The appearance object supplied has already been initialized with values from the owner - this 
		/// method should only modify property values from that object if the owner has a value for them.  When 
		/// entering this method, you should check the <paramref name="requestedProps"/> to only resolve the properties 
		/// that are requested.  Return true from this method to indicate that you have resolved the information and 
		/// caller should not look further.  Return false to indicate that you have not resolved the appearance, 
		/// and the editor should continue to seek defaults from the owner and super-classes.
		/// </p>
		/// <p class="body">
		/// In winforms, other controls which embed editors (e.g. the UltraGrid) implement this method
		/// differently.  Here, since this control only has one editor, the area and custom area are irrelevant.
		/// </p>
		/// <p class="body">
		/// Note that in the grid, since cells may refer to columns, the side channel information returned is distinct per
		/// grid cell.  Thus, the <paramref name="ownerContext"/> parameter might be a different cell value.  The owner could
		/// therefore potentially return different appearance information for different owner contexts.  Since this
		/// control only has one logical editor, you can ignore the owner context parameter.
		/// </p>
		/// </remarks>
		public override bool ResolveAppearance(	object ownerContext,
			ref AppearanceData appearance, 
			ref AppearancePropFlags requestedProps, 
			EmbeddableEditorArea area,
			bool hotTracking,
			string customArea)
		{
			// here we check for the custom area that we allowed people to draw the item
			// background appearance in
			//
			if(area == EmbeddableEditorArea.CustomArea &&
				customArea == "ItemAppearance")
			{
				// Only the exact string "ItemAppearance" in a CustomArea request resolves item
				// appearance; any other custom area name falls through to the control's general
				// appearance.
				this.UltraOptionSet.ResolveItemAppearance(ref appearance, 
					ref requestedProps);
			}
			else
			{
				this.UltraOptionSet.ResolveAppearance(ref appearance,
					ref requestedProps);
			}
			// True is returned on both paths, so the editor never seeks further defaults from the
			// owner or base classes; anything the control leaves unresolved stays as supplied.
			return true;
		}
		
		/// <summary>
		/// Returns whether or not the editor should draw a focus indicator.
		/// </summary>
		/// <param name="ownerContext">Context for which to return side-channel information.  Normally, owner context would
		/// be distinct logical instances of the editor on the control.  For example, the grid would supla a cell value as
		/// the owner context -- allowing the control owner to supply side-channel information which was specific to that
		/// cell.  In this case, the owner context will be unused, since this control only has one logical editor.</param>
		public override bool ShouldDrawFocus(object ownerContext)
		{
			// Focus is read from the control itself rather than the editor, so the focus indicator
			// follows keyboard focus on the whole option set.
			return this.GetControl(ownerContext).Focused;
		}

		/// <summary>
		/// Returns whether the editor value is nullable.
		/// </summary>
		/// <param name="ownerContext">Context for which to return side-channel information.  Normally, owner context would
		/// be distinct logical instances of the editor on the control.  For example, the grid would supla a cell value as
		/// the owner context -- allowing the control owner to supply side-channel information which was specific to that
		/// cell.  In this case, the owner context will be unused, since this control only has one logical editor.</param>
		public override bool IsNullable(object ownerContext)
		{
			// Radio toggle buttons should have none check state too.
			// 
			return true;
		}

		/// <summary>
		/// Returns whether hotkeys should be shown with a prefix.
		/// </summary>
		/// <param name="ownerContext">Context for which to return side-channel information.  Normally, owner context would
		/// be distinct logical instances of the editor on the control.  For example, the grid would supla a cell value as
		/// the owner context -- allowing the control owner to supply side-channel information which was specific to that
		/// cell.  In this case, the owner context will be unused, since this control only has one logical editor.</param>
		public override bool ShowHotkeyPrefix(object ownerContext)
		{
			// Hotkey prefixes follow the control's UseMnemonics setting, so an ampersand in an
			// item's text is shown literally when mnemonics are off.
			return this.UltraOptionSet.UseMnemonics;
		}

		/// <summary>
		/// Returns a context object which can be used to preserve/restore the edit state of the editor across owner's
		/// re-creating the editor.  Returns an integer indicating the index of the selected item.
		/// </summary>
		/// <param name="ownerContext">Context for which to return side-channel information.  Normally, owner context would
		/// be distinct logical instances of the editor on the control.  For example, the grid would supla a cell value as
		/// the owner context -- allowing the control owner to supply side-channel information which was specific to that
		/// cell.  In this case, the owner context will be unused, since this control only has one logical editor.</param>
		public override object GetEditorContext(object ownerContext)
		{
			// Preserves the selected index so that the selection is kept when the editor
			// is re-created.
			//
			return (int) this.UltraOptionSet.ValueList.SelectedIndex;
		}

		/// <summary>
		/// Sets the context for the edit state based on previous call to GetEditorContext.  
		/// </summary>
		/// <param name="ownerContext">Context for which to return side-channel information.  Normally, owner context would
		/// be distinct logical instances of the editor on the control.  For example, the grid would supla a cell value as
		/// the owner context -- allowing the control owner to supply side-channel information which was specific to that
		/// cell.  In this case, the owner context will be unused, since this control only has one logical editor.</param>
		public override void SetEditorContext(object ownerContext, object editorContext)
		{
			// Restores the selected index preserved by GetEditorContext.
			//
			if ( editorContext is int )
				this.UltraOptionSet.ValueList.SelectedIndex = (int)editorContext;
		}


		/// <summary>
		/// Returns the <see cref="UltraOptionSetControl"/>.
		/// </summary>
		private UltraOptionSet UltraOptionSet
		{
			// All owner-info members go through this property, so they always refer to the control
			// supplied in the constructor.
			get { return ultraOptionSet; }
		}
		
		/// <summary>
		/// Returns the embeddable editor for which to supply side-channel information.
		/// </summary>
		public override EmbeddableEditorBase GetEditor(object ownerContext) { return this.UltraOptionSet.Editor; }

		/// <summary>
		/// Returns the color to treat as transparent in images.
		/// </summary>
		/// <param name="ownerContext">Context for which to return side-channel information.  Normally, owner context would
		/// be distinct logical instances of the editor on the control.  For example, the grid would supla a cell value as
		/// the owner context -- allowing the control owner to supply side-channel information which was specific to that
		/// cell.  In this case, the owner context will be unused, since this control only has one logical editor.</param>
		public override Color GetImageTransparentColor(object ownerContext) { return this.UltraOptionSet.ImageTransparentColor; }

		/// <summary>
		/// Returns the UI element which is actually embedding the editor.
		/// </summary>
		/// <param name="ownerContext">Context for which to return side-channel information.  Normally, owner context would
		/// be distinct logical instances of the editor on the control.  For example, the grid would supla a cell value as
		/// the owner context -- allowing the control owner to supply side-channel information which was specific to that
		/// cell.  In this case, the owner context will be unused, since this control only has one logical editor.</param>
		/// 
		/// <remarks>
		/// <p class="note"><b>Note: </b>The element returned must be a descendant of <see cref="EmbeddableUIElementBase"/>.</p>
		/// </remarks>
		public override EmbeddableUIElementBase GetEditorElement(object ownerContext)
		{
			UIElement mainElement = ((IUltraControlElement)this.ultraOptionSet).MainUIElement;

			// Before the main element exists, for example ahead of the first layout, there is no
			// editor element to return, so null is passed back.
			if ( null == mainElement )
				return null;

			// The first EmbeddableUIElementBase found under the main element is taken; since
			// PositionChildElements adds only one, that is the editor element.
			return mainElement.GetDescendant( typeof(EmbeddableUIElementBase) ) as EmbeddableUIElementBase;
		}

		/// <summary>
		/// Raises subitem accessibility events.
		/// </summary>
		/// <param name="ownerContext">Context for which to return side-channel information.  Normally, owner context would
		/// be distinct logical instances of the editor on the control.  For example, the grid would supla a cell value as
		/// the owner context -- allowing the control owner to supply side-channel information which was specific to that
		/// cell.  In this case, the owner context will be unused, since this control only has one logical editor.</param>
		/// <param name="eventId">The event to raise.</param>
		public override void AccessibilityNotifyClients(object ownerContext, AccessibleEvents eventId)
		{
			// Accessibility events are forwarded to the control without regard to owner context,
			// since only one editor exists.
			this.ultraOptionSet.OnEditorAccessibleEventOccurred( eventId );
		}
	}


	/// <summary>
	/// UI Element used by the UltraOptionSetControl that is the top-most element of the control and represent
	/// the optionset control as a whole.  It has an element of the control as its only child element.
	/// </summary>
	public class UltraOptionSetUIElement : ControlUIElementBase
	{
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="control">The control that this element represents.</param>
		public UltraOptionSetUIElement( UltraOptionSet control ) : base( control, control )
		{
		}


		/// <summary>
		/// Overridden. Returns the border style of the edit control. Uses the ScaledBorderStyle if the form scale factor 
		/// is not 1. It gets queried for styles rather than an appearance, because Appearances don't provide 
		/// as rich a set of borders as this enumeration. Appearances only provide the point at which you want
		/// to display a solid, 3d, or floating border.
		/// </summary>
		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				// The resolved border style is read each time, so a change on the control shows up
				// on the next paint without caching here.
				return this.UltraOptionSetControl.BorderStyleResolved;
			}
		}

		/// <summary>
		/// This method gets called by the Clipped/Scroll elements to ask the immediate container element to reposition
		/// the element. Now, the container element should ask its elements to get themselves ready to be repositioned.
		/// To do this, it will call InitRect() on each child element, then ask the children to post reposition requests. If
		/// the child element hasn't been initialized yet, then we should simply wipe out any pending reposition requests.
		/// </summary>
		protected override void PositionChildElements()
		{
			// The old collection is captured before being cleared so ExtractExistingElement can
			// still pull a reusable OptionSetEmbeddableUIElement out of it; clearing first would
			// lose that element and force a new one on every layout pass.
			UIElementsCollection oldChildElements = this.childElementsCollection;

			// We're going to create a brand new set of child elements, so don't reuse the
			// existing collection
			//
			if ( null != this.childElementsCollection )
				this.childElementsCollection = null;

			// See if we can find an existing element we can reuse
			//
			OptionSetEmbeddableUIElement option = UIElement.ExtractExistingElement( oldChildElements, typeof(OptionSetEmbeddableUIElement), true ) as OptionSetEmbeddableUIElement;

			// The first two true arguments and the reused element let the editor keep its existing
			// embeddable element instead of building a new one; passing the control's OwnerInfo
			// ties the element's values, appearance and focus to UltraOptionSetControlOwnerInfo.
			EmbeddableUIElementBase embeddableElement = this.UltraOptionSetControl.OptionSetEditor.GetEmbeddableElement( this, this.UltraOptionSetControl.OwnerInfo, this.UltraOptionSetControl, true, true, false, option );	

			// Force a sync with the native UI
			embeddableElement.Rect = this.RectInsideBorders;

			// activated optionset should be always in edit mode to display the check and focus state inside the radio buttons.
			//
			if ( false == this.UltraOptionSetControl.OptionSetEditor.IsInEditMode )
				this.UltraOptionSetControl.OptionSetEditor.EnterEditMode( embeddableElement );

			// The editor element is the only child added, so the collection built here always
			// holds exactly one element.
			this.ChildElements.Add( embeddableElement );
		}

		// Override this to use the editors colors
		//
		/// <summary>
		/// Called to resolve appearance information for this element.  When called, the AppearanceProps instance will
		/// be initialized with appearance defaults specified by the developer at design time and inherited from parent 
		/// elements.
		/// </summary>
		/// <param name="appearance">AppearanceData struct containing the initial appearance values.</param>
		/// <param name="requestedProps">Flags indicating which properties are being requested.</param>
		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			// The control resolves its appearance first; because it fills in only unresolved
			// properties, the base call afterwards supplies defaults just for what remains.
			this.UltraOptionSetControl.ResolveAppearance( ref appearance, ref requestedProps );

			// Call the base so any properties that we didn't resolve above get
			// the values from there
			//
			base.InitAppearance( ref appearance, ref requestedProps );
		}
		
		/// <summary>
		/// Returns the <see cref="UltraOptionSetControl">UltraOptionSetControl</see>.
		/// </summary>
		private UltraOptionSet UltraOptionSetControl
		{
			// The as cast yields null when the owning control is not an UltraOptionSet, and
			// members using this property would then fail.
			get { return this.Control as UltraOptionSet; }
		}

		// If the optionset editor is not in edit mode when the mouse goes down,
		// it is put in edit mode here.
		//
		/// <summary>
		/// Called to pass the MouseDown even to this element for pre-processing prior to the actions
		/// normally taken when a mouseDown event occurs.  
		/// </summary>
		/// <param name="msgInfo">Mouse message info.</param>
		/// <returns>True if the mousedown action is to be suppressed.  The normal actions taken include giving the element 
		/// focus, capturing the mouse, and passing the message to the element's descendants.</returns>
		/// <remarks>
		/// <p class="body">The default action of this method is to call the <b>PreMouseDown</b> method of any child 
		/// elements that intersect the test point.  Derived classes can override this method to implement a different 
		/// behavior.</p>		
		/// </remarks>
		protected override bool OnPreMouseDown(ref MouseMessageInfo msgInfo)
		{
			// If the optionset editor is not in edit mode, we need to enter it in edit
			// mode. Otherwise the ui element may ignore the down click and the optionset
			// editor won't enter edit mode.
			//
			OptionSetEmbeddableUIElement optionSetEmbeddableElement = this.GetDescendant( typeof( OptionSetEmbeddableUIElement ) ) as OptionSetEmbeddableUIElement;
			if ( null != optionSetEmbeddableElement && ! optionSetEmbeddableElement.Editor.IsInEditMode )
			{
				// Edit mode is entered before the owner is notified, so OnEnterEditor sees an
				// editor that is already editing.
				optionSetEmbeddableElement.Editor.EnterEditMode( optionSetEmbeddableElement );
				// The owner is told about the editor only when this method itself switched it into
				// edit mode; an editor already in edit mode is not announced again.
				optionSetEmbeddableElement.Owner.OnEnterEditor( optionSetEmbeddableElement.Editor );
			}

			// Returning false never suppresses the normal mouse-down handling, so focus, capture
			// and forwarding to child elements still happen after edit mode is entered.
			return false;
		}
	}
}
