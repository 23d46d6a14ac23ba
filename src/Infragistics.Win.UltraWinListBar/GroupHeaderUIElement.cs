namespace Infragistics.Win.UltraWinListBar
{
    using System;
	using System.Drawing;
	using System.Windows.Forms;
	using Infragistics.Win;
	using Infragistics.Shared;

    /// <summary>
    /// A ui object for <see cref ="UltraListBar"/>
    /// </summary>
    public class GroupHeaderUIElement : ButtonUIElement
    {
		#region Private members

		/// <summary>
		/// Pixels kept between the header image and the text.
		/// </summary>
		private const int ImageTextSpacing		= 3;

		// Added the behavior of the header in the listbar at the behavior
		// of the group item, since it has all the behavior we want.
		private HAlign				imageHAlign;
		private ImageUIElement		imageElement				= null;
		#endregion Private members

        /// <summary>
        /// Initializes a new instance of <b>GroupHeaderUIElement</b>
        /// </summary>
        /// <param name="parent">The parent of the new element that will be created.</param>
        public GroupHeaderUIElement(UIElement parent)
            :base(parent)
        {
        }
        /// <summary>
        /// Returns the owning <see cref="Group"/>
        /// </summary>
        public Group Group
        {
            // The group comes from the element context; the element must be created with a Group
            // in it.
            get{ return (Group)this.GetContext(typeof(Group));}
        }

		#region InitAppearance
		/// <summary>
		/// Used to initialize the properties of the appearance object associated with this element.
		/// </summary>
		/// <param name="appearance">An appearance object whose properties need to be initialized.</param>
		/// <param name="requestedProps">The properties that need to be initialized.</param>
		protected override void InitAppearance(
			ref AppearanceData appearance, 
			ref AppearancePropFlags requestedProps)
		{
			this.Group.ResolveHeaderAppearance( ref appearance, ref requestedProps );
		}
		#endregion InitAppearance


		#region Cursor
		/// <summary>
		/// Returns the cursor, if any that should be displayed when the mouse is over the element
		/// </summary>
		public override System.Windows.Forms.Cursor Cursor
		{
			get
			{
				// alwyas return the appearance first if it is not
				// null so the derived classes can have the oustide
				// appearance override the cursor
				//
				AppearanceData appearance = new AppearanceData();
				// Only the cursor is requested so the header appearance chain is resolved for
				// nothing else.
				AppearancePropFlags requestedProps = AppearancePropFlags.Cursor;
				this.Group.ResolveHeaderAppearance( ref appearance, ref requestedProps );

				if ( null != appearance.Cursor )
					return appearance.Cursor;

				// if no cursor was returned, call the base
				//
				return base.Cursor;
			}
		}
		#endregion Cursor

		#region PositionChildElements
		/// <summary>
		/// Overriden. Used to position any child elements.
		/// </summary>
		protected override void PositionChildElements()
		{
			// If the element is not visible, then don't bother positioning the child elements since there
			// should no child elements in that case and if there are the app is doing something wrong.
			// 
			if ( this.Rect.IsEmpty )
				return;

			AppearanceData appData = new AppearanceData();
			// Only image and alignment are resolved here; the rest comes from the base element.
			AppearancePropFlags requestedProps = AppearancePropFlags.Image | AppearancePropFlags.ImageVAlign | AppearancePropFlags.ImageHAlign;
			this.Group.ResolveHeaderAppearance(ref appData, ref requestedProps);


            Image img = null;

            // With no image in the resolved appearance any old image element is dropped.
            if( !appData.HasPropertyBeenSet(AppearancePropFlags.Image))
            {
                this.imageElement = null;
            }
            else
            {
				// Use the GetImage method which considers ImageSize to get the image.
				//
                img = appData.GetImage(this.Group.Control.SmallImageList);

                this.imageHAlign = appData.ImageHAlign;
            }
            

            if (img != null)
            {
				Rectangle imgRect = new Rectangle(0,0,img.Width, img.Height);

				if ( !imgRect.IsEmpty )
				{
					// The base text rect is used so the image is placed before this class narrows
					// it for the image.
					Rectangle rect = base.TextRect;
                
					if( this.imageElement == null)
						this.imageElement = new ImageUIElement(this, img); 
					else
						this.imageElement.Image = img;
                    
					//Recatngle for image positioning
					//
					imgRect = new Rectangle(0, 0, img.Width, img.Height);


					// Since we are always using small images for the listbar
					// items, put in the code that will reduce the size of the
					// image based on the size of the listbar item.
					//
					if( Group.Control.Orientation == Orientation.Horizontal )
					{
						if ( imgRect.Height > rect.Height )
						{
							imageElement.Scaled = true;
							// Scales width by the same ratio to keep the aspect. Example: a 32x16
							// image in a 12 pixel high rect becomes 24x12.
							imgRect.Width = imgRect.Width * rect.Height / imgRect.Height;
							imgRect.Height = rect.Height;
						}
						else
							imageElement.Scaled = false;

						DrawUtility.AdjustHAlign(imageHAlign,ref imgRect, rect);
						DrawUtility.AdjustVAlign(VAlign.Middle, ref imgRect, rect);
					}
					else
					{
						if ( imgRect.Width > rect.Width )
						{
							imageElement.Scaled = true;
							// Same ratio kept in vertical orientation. Example: a 16x32 image in a
							// 12 pixel wide rect becomes 12x24.
							imgRect.Height = imgRect.Height * rect.Width / imgRect.Width;
							imgRect.Width = rect.Width;
						}
						else
							imageElement.Scaled = false;

						// In vertical orientation the horizontal alignment setting is applied
						// along the vertical axis.
						DrawUtility.AdjustVAlign(imageHAlign, ref imgRect, rect);
						DrawUtility.AdjustHAlign(HAlign.Center, ref imgRect, rect);
					}

					imageElement.Rect = imgRect;
				}
				else
					this.imageElement = null;
            }
            else
                this.imageElement = null;

			// Base positioning rebuilds the child list, so the image is added after it.
			base.PositionChildElements();

			// Insert the image as the first element so it comes before
			// the text.
			//
			if (this.imageElement != null)
				this.ChildElements.Insert(0, this.imageElement);
		}
		#endregion // PositionChildElements

		#region TextRect
		/// <summary>
		/// Returns/sets the inner rectangle used to drawn the text of this element.
		/// </summary>
		public override Rectangle TextRect
		{
			get
			{
				// Narrows the text rect so text does not overlap the image; a centered image
				// leaves it unchanged.
				Rectangle rect = base.TextRect;

				// We need to adjust the rect even if the image is vertically aligned
				if (this.imageElement == null || imageHAlign == HAlign.Center)
					return rect;

				int adjustment;
				switch (this.imageHAlign)
				{
					// reduce the rect size if the image is on the left
					case HAlign.Left:
		                
						if ( Group.Control.Orientation == Orientation.Horizontal )
						{
							// Be sure to adjust the text based on the image rect in case
							// it was scaled down.
							//
							adjustment = this.imageElement.Rect.Right + ImageTextSpacing - rect.Left;

							if (adjustment > 0)
							{
								// Capped at the rect size so width or height never goes negative.
								adjustment = Math.Min(adjustment, rect.Width);
								rect.Width -= adjustment;
								rect.X += adjustment;
							}
						}
						// In vertical orientation the image is above the text.
						else
						{
							adjustment = this.imageElement.Rect.Bottom + ImageTextSpacing - rect.Top;

							if (adjustment > 0)
							{
								adjustment = Math.Min(adjustment, rect.Height);
								rect.Height -= adjustment;
								rect.Y += adjustment;
							}
						}

						break;

					// reduce the rect size if the image is on the right
					case HAlign.Right:

						if ( Group.Control.Orientation == Orientation.Horizontal )
						{
							// Be sure to adjust the text based on the image rect in case
							// it was scaled down.
							//
							adjustment = rect.Right + ImageTextSpacing - this.imageElement.Rect.Left;

							if (adjustment > 0)
							{
								adjustment = Math.Min(adjustment, rect.Width);
								rect.Width -= adjustment;
							}
						}
						// In vertical orientation the image is below the text.
						else
						{
							adjustment = rect.Bottom + ImageTextSpacing - this.imageElement.Rect.Top;

							if (adjustment > 0)
							{
								adjustment = Math.Min(adjustment, rect.Height);
								rect.Height -= adjustment;
							}
						}

						break;
				}

				return rect;
            }
        }
		#endregion // TextRect

        #region ButtonStyle
        /// <summary>
        /// Overridden. Returns the applicable button style.        
        /// </summary>
        /// <value>Returns the applicable button style.        </value>
        /// <remarks>
        /// <p class="body">If the owning control is an UltraListBar then the return value of its GroupButtonStyleResolved property is returned, UIElementButtonStyle.Button otherwise.</p>
        /// </remarks>
        public override UIElementButtonStyle ButtonStyle
        {
            get
            {
                // If this instance has a valid value other than default, then return the appropriate value.
                if( null != this.Control && this.Control is UltraListBar )
                    return ((UltraListBar)this.Control).GroupButtonStyleResolved;

                // Without a listbar owner this fixed style is returned.
                return UIElementButtonStyle.Button;
            }
        }
		#endregion // ButtonStyle

	
		#region OVERIDDEN

		#region DrawTheme
		/// <summary>
		/// Used to retrieve theme info required for visual styles. This method is required since BtnText elements
		/// are drawn with the DrawElement method (DrawTheme is called within DrawElement). Overridden.
		/// </summary>
		/// <param name="drawParams">
		/// <p class="body">The <see cref="UIElementDrawParams"/> associated with this element.</p>
		/// </param>
		/// <returns>Returns true if theming is enabled, false otherwise.</returns>
		protected override bool DrawTheme( ref UIElementDrawParams drawParams )
		{
			// Directly return false here. We don't want to theme group headers, but do want
			// to use the theming infrastructure to have text alignment made to work properly for BorderStyleBtn (we will remove it
			// from the item descriptor when BorderStyle == None)
			//
			return false;
		}
		#endregion DrawTheme

		#endregion
					
	}
}
