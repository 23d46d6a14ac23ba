using System;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using System.Runtime.Serialization;

using Infragistics.Shared;

namespace Infragistics.Win.UltraWinListBar
{
	/// <summary>
	/// Item is serialized through ISerializable, so only values whose ShouldSerialize methods
	/// return true are written, and the appearance is wired back up in OnDeserialization.
	/// </summary>
	[ Serializable()]
	[ TypeConverter( typeof(Item.ListItemTypeConverter))]
	public class Item: KeyedSubObjectBase, ISerializable, IDeserializationCallback
	{
		#region Private Vars

		/// <summary>
		/// Both image indexes use -1 to mean no image. InitMemberVariables sets that value, and
		/// only values of 0 or more are serialized.
		/// </summary>
		private int smallImageIndex;
		private int largeImageIndex;

		/// <summary>
		/// The default caption is loaded once per type. ShouldSerializeText compares against it, so
		/// a caption equal to it is never persisted.
		/// </summary>
		private static readonly string defaultItemText = SR.GetString("LDR_Item_defaultItemText");

		private string text = defaultItemText;

		private Group owningGroup = null;

		private AppearanceHolder appearanceHolder = null;

        // Flag to track whether or not the mouse was in the image of item. Used in
        // drawing the flat buttons.
        private bool mouseInItemImage = false;

        //Flag to track whether or not the mouse was in the itemtext of item. 
        //Used in drawing the flat buttons.
        private bool mouseInItemText = false;

		#endregion Private Vars

		#region Constructors

		public Item()
		{
			this.InitMemberVariables();
		}

		/// <summary>
		/// An item built with a group joins that group's Items as its primary collection. The item
		/// itself is not added to the list here.
		/// </summary>
		internal Item(Group owningGroup)
		{
			this.owningGroup = owningGroup;

			if (null != this.owningGroup)
				this.PrimaryCollection = owningGroup.Items;

			this.InitMemberVariables();
		}

		internal Item(Group owningGroup, string key): base(key)
		{
			this.owningGroup = owningGroup;

			if (null != this.owningGroup)
				this.PrimaryCollection = owningGroup.Items;

			this.InitMemberVariables();
		}

		#endregion Constructors

		#region Exposed Methods

		public override string ToString()
		{
			return this.Key;
		}

		public void Rename()
		{
            // Any edit already in progress is ended before the item is scrolled, so this rename
            // starts from a clean state.
            this.Group.Control.ExitEditMode();

			// Call EnsureVisible to activate the group and show the item
			//
			this.EnsureVisible();

            // Update forces a repaint so the group's elements exist before the text element is
            // looked up.
            this.Group.Control.Update();

			// Rename quietly does nothing when EnsureVisible could not bring the item into view,
			// for example when it lies past the last visible index.
			if ( !this.IsVisible )
				return;

			ItemTextUIElement itemTextUIElement = (ItemTextUIElement)this.Group.UIElement.GetDescendant( typeof(ItemTextUIElement), this );

			if (null == itemTextUIElement )
				return;

			Rectangle itemTextRect = itemTextUIElement.Rect;

			HorizontalAlignment horizontalAlignment = HorizontalAlignment.Left;

			this.Group.Control.EnterEditModeHelper( null, this, itemTextRect, horizontalAlignment );		
		}
		#endregion Exposed Methods

		#region Protected Methods		

		/// <summary>
		/// Called when a sub object fires a PropChanged notification. Use
		/// the PropChangeInfo property of the event args to get the list
		/// of property ids that are being notified.
		/// </summary>
		/// <param name="propChangeInfo"></param>
		protected override void OnSubObjectPropChanged(Infragistics.Shared.PropChangeInfo propChangeInfo)
		{
			// Only changes coming from this item's own root appearance are re-raised, and they are
			// raised as an Appearance change. Other sub-object notifications are dropped.
			if ( this.HasAppearance && propChangeInfo.Source == appearanceHolder.RootAppearance )
			{
				this.NotifyPropChange( PropertyIds.Appearance, propChangeInfo );
				return;
			}
		}

		#endregion Protected Methods

		#region Private Methods

		private void InitMemberVariables()
		{
			this.smallImageIndex = this.largeImageIndex = -1;
		}

		#endregion Private Methods
		#region Protected Methods

		protected override void OnDispose()
		{
			// Dispose our appearance
			if(this.appearanceHolder != null)
			{
				// The handler is unhooked before Reset, so the reset raises no notification on an
				// item that is being disposed.
				this.appearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				this.appearanceHolder.Reset();
				this.appearanceHolder = null;
			}
		}
		#endregion Protected Methods

		#region Public Properties

		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) ]
		public int Index
		{
			get
			{
				// An item with no group reports -1, which is the same value IndexOf returns when
				// the item is not in the list.
				if (null == this.owningGroup )
					return -1;

				return this.owningGroup.Items.IndexOf( this );
			}
		}


		[ Browsable( false),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) ]
		public Group Group
		{
			get
			{
				return this.owningGroup;
			}
		}

		/// <summary>
		/// The primary collection and the appearance collection are re-pointed together, so a
		/// re-parented item resolves named appearances from its new control.
		/// </summary>
		internal void InitGroup ( Group group )
		{
			this.owningGroup = group;

			if ( null != group )
			{
				this.PrimaryCollection = group.Items;

				if ( this.appearanceHolder != null && group.Control != null )
					this.appearanceHolder.Collection = group.Control.Appearances;
			}
		}

		[ Browsable( false),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) ]
		public bool IsVisible
		{
			get
			{
				// Visible means the group is selected and the index falls inside
				// FirstItemIndex..LastItemIndex, with both ends included. For example, with a
				// range of 3..7, index 7 is visible and index 8 is not.
				if ( this.Group.Selected )
				{
					int index = this.Index;

					if ( index >= this.Group.FirstItemIndex &&
						index <= this.Group.LastItemIndex )
						return true;
				}
				return false;
			}
		}

		public void EnsureVisible()
		{
			bool wasActive = this.Group.Selected;

			if ( ! wasActive )
			{
				this.Group.Selected = true;
				// The elements are rebuilt right after selection so that IsVisible reads
				// up-to-date first and last indexes.
				this.Group.Control.UIElement.VerifyChildElements( true );		
			}
			
			if ( this.IsVisible )
				return;
			
			GroupUIElement groupUIElement = this.Group.UIElement;
			
			int index = this.Index;
			
			// The scroll puts the item at the top of the group. The elements are dirtied and then
			// verified so the new first index is laid out at once.
			groupUIElement.FirstItemIndex = index;
			groupUIElement.DirtyChildElements(true);

			groupUIElement.VerifyChildElements( true );
		}

		#region Text
		[ Localizable(true) ]
		public string Text
		{
			get
			{
				return this.text;
			}
			set
			{
				// Setting the same caption again raises no Text notification.
				if ( value == this.text )
					return;

				this.text = value;
				
				this.NotifyPropChange( PropertyIds.Text );
			}
		}

		/// <summary>
		/// Returns true if the Text property should be persisted.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Never) ]
		protected bool ShouldSerializeText()
		{
			// The comparison is ordinal and case-sensitive, so a caption that differs from the
			// default only by case is still persisted.
			return !this.Text.Equals(defaultItemText);
		}

		[ EditorBrowsable( EditorBrowsableState.Never) ]
		public void ResetText()
		{			
			this.text = defaultItemText; 

			this.NotifyPropChange( PropertyIds.Text );
		}
		#endregion Text

		#region SmallImageIndex

		public int SmallImageIndex
		{
			get
			{
			
				return this.smallImageIndex;

			}
			set
			{
				if ( this.smallImageIndex != value )
				{
					this.smallImageIndex = value;
					this.NotifyPropChange( PropertyIds.SmallImageIndex );
				}
			}
		}

		/// <summary>
		/// Returns true if the SmallImageIndex property should be serialized
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Never) ]
		protected bool ShouldSerializeSmallImageIndex()
		{
			return this.smallImageIndex >= 0;
		}

		[ EditorBrowsable( EditorBrowsableState.Never) ]
		public void ResetSmallImageIndex()
		{
			// A reset raises a notification only when there was an index to clear.
			if ( this.ShouldSerializeSmallImageIndex() )
			{
				this.smallImageIndex = -1;

				this.NotifyPropChange( PropertyIds.SmallImageIndex );
			}
		}
		#endregion SmallImageIndex

		#region LargeImageIndex

		public int LargeImageIndex
		{
			get
			{

				return this.largeImageIndex;

			}
			set
			{
				if ( this.largeImageIndex != value )
				{
					this.largeImageIndex = value;
					this.NotifyPropChange( PropertyIds.LargeImageIndex );
				}
			}
		}

		/// <summary>
		/// Returns true if the LargeImageIndex property should be serialized
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Never) ]
		protected bool ShouldSerializeLargeImageIndex()
		{
			return this.largeImageIndex >= 0;
		}

		[ EditorBrowsable( EditorBrowsableState.Never) ]
		public void ResetLargeImageIndex()
		{
			if ( this.ShouldSerializeLargeImageIndex() )
			{
				this.largeImageIndex = -1;

				this.NotifyPropChange( PropertyIds.LargeImageIndex );
			}
		}
		#endregion LargeImageIndex

		#region GetUIElement
		internal ItemUIElement GetUIElement()
		{
			return (ItemUIElement)this.Group.UIElement.GetDescendant(typeof(ItemUIElement), this );
		}
		#endregion GetUIElement

		#region GetImage
		internal Image GetImage()
		{
			// An image set on the appearance wins. Otherwise the group style chooses the large or
			// small list, and an index outside 0..Count-1 falls back to the control's default
			// image.
			Image image = this.GetItemAppearanceImage();
			if (null != image)
				return image;
			else
			{
				ImageList images;
				if ( this.Group.Style == GroupStyle.LargeIconsView )
				{
					images = this.Group.Control.LargeImageList;
					if (null != images &&
						images.Images.Count > 0&&
						this.largeImageIndex > -1 &&
						this.largeImageIndex < images.Images.Count )
					{
						return images.Images[this.largeImageIndex];
					}
					else
						return this.Group.Control.DefaultImageLarge;
				}
				else
				{	
					images = this.Group.Control.SmallImageList;
					if (null != images &&
						images.Images.Count > 0&&
						this.smallImageIndex > -1 &&
						this.smallImageIndex < images.Images.Count )
					{
						return images.Images[this.smallImageIndex];
					}
					else
						return this.Group.Control.DefaultImageSmall;
				}
			}
		}
		#endregion GetImage

		#region GetItemAppearanceImage
		internal Image GetItemAppearanceImage()
		{
			// This returns null unless an appearance exists and has an image. The image list is
			// null when the item has no group or control.
			if (null == this.appearanceHolder || null == this.appearanceHolder.Appearance ||
				null == this.appearanceHolder.Appearance.Image )
				return null;

			ImageList images = null;
			if (null != this.Group && null != this.Group.Control )
			{
				if ( this.Group.Style == GroupStyle.LargeIconsView )
				{
					images = this.Group.Control.LargeImageList;
				}
				else
				{
					images = this.Group.Control.SmallImageList;		
				}
			}
			return Appearance.GetImage( images);
		}
		#endregion GetItemAppearanceImage




		#region Appearance

		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Content) ]
		public AppearanceBase Appearance
		{
			get
			{
				// create the holder if necessary
				if(this.appearanceHolder == null)
				{
					// The holder is created on first access, so reading Appearance is enough to
					// allocate it. HasAppearance may still be false until a value is actually set.
					this.appearanceHolder = new AppearanceHolder();
					this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				if ( null != this.Group &&
					null != this.Group.Control )
					this.appearanceHolder.Collection = this.Group.Control.Appearances;

				// return the wrapped appearance
				return this.appearanceHolder.Appearance;
			}

			set
			{
				// Assigning the same appearance again is ignored, but only once the holder already
				// has one.
				if(this.appearanceHolder == null || !this.appearanceHolder.HasAppearance
					|| value != this.appearanceHolder.Appearance)
				{
					// create the holder if necessary
					if(this.appearanceHolder == null)
					{
						this.appearanceHolder = new AppearanceHolder();
						this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					// Set the Appearance property so the collection is set.
					this.appearanceHolder.Appearance = value;
					if ( null != this.Group && null != this.Group.Control )
						this.appearanceHolder.Collection = this.Group.Control.Appearances;

					this.NotifyPropChange(PropertyIds.Appearance);
				}
			}
		}

		/// <summary>
		/// Returns true if the Appearance object has been allocated
		/// </summary>
		[ DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) ]
		[ Browsable(false) ]
		public bool HasAppearance
		{
			get
			{
				return null != this.appearanceHolder && this.appearanceHolder.HasAppearance;
			}
		}

		//		-The mouseInItemImage flag tracks whether or not the mouse
		//		 was in the item image (ie. Over the item image in it's area. Used
		//		 for drawing the flat buttons.
		internal bool MouseInItemImage
		{
			get{return this.mouseInItemImage;}
			set{this.mouseInItemImage = value;}
		}

		//		-The MouseInItemText flag tracks whether or not the mouse
		//		 was in the item text (ie. Over the item text in it's area. Used
		//		 for drawing the flat buttons.
		internal bool MouseInItemText
		{
			get{return this.mouseInItemText;}
			set{this.mouseInItemText = value;}
		}

		/// <summary>
		/// Returns true if the Appearance property should be persisted.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Never) ]
		protected bool ShouldSerializeAppearance()
		{
			// Both checks are needed: HasAppearance guards against a missing holder before
			// ShouldSerialize is called on it.
			return this.HasAppearance &&
				this.appearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Resets the Appearance property to its default state.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Never) ]
		public void ResetAppearance()
		{
			if(this.HasAppearance)
			{
				this.appearanceHolder.Reset();
			
				this.NotifyPropChange(PropertyIds.Appearance);
			}
		}
		#endregion Appearance

		#region ResolveAppearance

		public void ResolveAppearance( ref AppearanceData appData, 
			ref AppearancePropFlags requestedProps	)
		{
			// First lets resolve our appearance.
			//
			if ( this.HasAppearance )
			{
				// MergeData clears each flag it satisfies. When no flags remain, the group is not
				// consulted at all.
				this.appearanceHolder.Appearance.MergeData( ref appData, ref requestedProps );

				if ( 0 == requestedProps )
					return;
			}

			this.Group.ResolveItemAppearance( ref appData, 
				ref requestedProps	);
		}
		#endregion ResolveAppearance
		#endregion Public Properties

		#region ISerializable interface implementation

		#region GetObjectData

		void ISerializable.GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// Each value is written only if it differs from its default. The deserializing
			// constructor reads entries by name, so their order does not matter.
			if ( this.ShouldSerializeKey() )
				info.AddValue("Key", this.Key);

			if (this.ShouldSerializeText())
				info.AddValue("Text", this.Text);

			if ( this.ShouldSerializeSmallImageIndex() )
				info.AddValue("SmallImageIndex",this.smallImageIndex);

			if ( this.ShouldSerializeLargeImageIndex() )
				info.AddValue("LargeImageIndex",this.largeImageIndex);

			if (this.ShouldSerializeAppearance())
				info.AddValue("Appearance", this.appearanceHolder);

			if ( this.ShouldSerializeTag() )
				info.AddValue("Tag", this.Tag );

			// Derived classes add their own values here, after the base values are written.
			this.GetObjectData( info, context );
		}

		protected virtual void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// dummy implemenation to allow derived
			// classes to add values without overriding
			// the GetObjectData method itself
			//
		}
		#endregion //  GetObjectData

		#region Item Constructor
		/// <summary>
		/// This constructor calls InitMemberVariables first. An index missing from the stream
		/// therefore stays at -1, since the writer skips any negative index.
		/// </summary>
		protected Item(SerializationInfo info, StreamingContext context)
		{
			this.InitMemberVariables();

			foreach ( SerializationEntry entry in info ) 
			{
				switch (entry.Name)
				{
					case "Key":
						
						this.Key = (string)entry.Value;
						break;

					case "Text":
						
						this.text = (string)entry.Value;
						break;

					case "Tag":
						
						this.Tag = entry.Value;
						break;

					case "SmallImageIndex" :

						this.smallImageIndex = (int)entry.Value;
						break;

					case "LargeImageIndex" :

						this.largeImageIndex = (int)entry.Value;
						break;

					case "Appearance":

						// cache value to be restored in IDeserializationCallback handler
						//
						this.appearanceHolder = entry.Value as AppearanceHolder;

						break;
				}
			}
		}
		#endregion //Item Constructor

		#region OnDeserialization
		void IDeserializationCallback.OnDeserialization(object sender)
		{
			if (this.appearanceHolder != null)
				this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			
			this.OnDeserialization(sender);
		}
		#endregion //OnDeserailization

		#region OnDeserialization (virtual method)
		/// <summary>
		/// Helper for implementing ISerializable
		/// </summary>
		/// <param name="sender"></param>
		protected virtual void OnDeserialization(object sender)
		{
			// dummy implemenation to allow derived
			// classes to do stuff after initialization
			// the OnDeserialization method itself
			//
		}

		#endregion //OnDeserialization (virtual method)

		#endregion // ISerializable interface implementation

		#region TypeConverter

		/// <summary>
		/// TypeConverter for the Item class.
		/// </summary>
		public sealed class ListItemTypeConverter : TypeConverter
		{
			public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
			{
				if ( destinationType == typeof (InstanceDescriptor))
					return true;
				return base.CanConvertTo (context, destinationType);
			}

			public override object ConvertTo(ITypeDescriptorContext context,
				System.Globalization.CultureInfo culture, object value, Type destinationType) 
			{
				if (null == destinationType) 
				{
					throw new ArgumentNullException(SR.GetString("LE_ArgumentNullException_0"));
				}

				if (destinationType == typeof (InstanceDescriptor) && value is Item )
				{
					Type t = value.GetType();
					ConstructorInfo ctor;
					Type[] argTypes = Type.EmptyTypes;
					// Designer code is generated with the public parameterless constructor. If a
					// derived type has no such constructor, conversion falls back to the base
					// class.
					ctor = t.GetConstructor(argTypes);

					if ( ctor != null )
						return new InstanceDescriptor(ctor, new object[0], false);
				}
				return base.ConvertTo(context, culture, value, destinationType);
			}			
		}
		#endregion // TypeConverter
	}
}
