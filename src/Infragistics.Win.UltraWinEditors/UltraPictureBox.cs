#region Using directives

using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;

using Infragistics.Shared;
using Infragistics.Win;


#endregion

namespace Infragistics.Win.UltraWinEditors
{
    #region UltraPictureBox Control
	/// <summary>
    /// A class which is intended to be used as a replacemnt for the PictureBox control and performs no validation or
    /// editing operations.
	/// </summary>
	[DesignerAttribute(typeof(Infragistics.Win.UltraWinEditors.UltraPictureBoxDesigner), typeof(IDesigner))]
	[LicenseProviderAttribute(typeof(Infragistics.Shared.UltraLicenseProvider))]
	[ToolboxBitmapAttribute(typeof(UltraPictureBox))]
	[DefaultPropertyAttribute("Image")]
    [UltraLicense("UltraPictureBox")]
	public class UltraPictureBox : UltraControlBase, IProvidesEmbeddableEditor, IUltraLicensedComponent
	{
		#region Constants

		/// <summary>
		/// Sentinel meaning "not computed yet" or "never recorded". A real size never has negative
		/// sides, so int.MinValue in both parts cannot clash with a measured or assigned size.
		/// </summary>
		private static readonly Size UninitializedSize = new Size(int.MinValue, int.MinValue);

		#endregion Constants

		#region Member Variables

        // License
        //
        private UltraLicense license = null;

        // Image Renderer
        //
		private EmbeddableImageRenderer imageRenderer = null;
		/// <summary>
		/// A second renderer handed out through IProvidesEmbeddableEditor.Editor, so outside users
		/// do not share the instance this control draws with. Every renderer setting kept on the
		/// control must be pushed to both renderers.
		/// </summary>
		private EmbeddableImageRenderer imageRendererExternal = null;
		private UltraPictureBoxEmbeddableEditorOwner editorOwner = null;
		
		// Properties
		//
		private object image = null;
		private UltraPictureBoxControlUIElement controlElement = null;
		private bool drawBorderShadow = false;
		private Color borderShadowColor = Color.Empty;
		private byte borderShadowDepth = 5;
		private bool maintainAspectRatio = true;
		private ScaleImage scaleImage = ScaleImage.OnlyWhenNeeded;
		private UIElementBorderStyle borderStyle = Infragistics.Win.UIElementBorderStyle.Default;
        private	AppearanceHolder appearanceHolder = null;
        private SubObjectPropChangeEventHandler subObjectPropChangeHandler = null;
		private bool autoSize = false;

		/// <summary>
		/// Cached result of CalculatePreferredSize; set back to the sentinel by DirtyPreferredSize
		/// whenever something that changes the measured size is changed.
		/// </summary>
		private Size preferredSize = UltraPictureBox.UninitializedSize;
		/// <summary>
		/// Size the control had just before AutoSize was turned on, restored when it is turned off.
		/// It stays at the sentinel until AutoSize has been turned on once.
		/// </summary>
		private Size nonAutoSize = UltraPictureBox.UninitializedSize;
		private Color imageTransparentColor = Color.Empty;
		private Size padding = Size.Empty;
		private Image defaultImage = null;

		#endregion Member Variables

		#region Constructor

		/// <summary>
		/// Initializes a new instance of the <see cref="UltraPictureBox"/> class.
		/// </summary>
        public UltraPictureBox()
        {
            try
            {
				// The control still builds when no license file is found; license then stays null.
				this.license = System.ComponentModel.LicenseManager.Validate( typeof( UltraPictureBox ), this ) as UltraLicense;
            }
            catch( System.IO.FileNotFoundException )
            {
            }
				
			// The control is not selectable, so by default it never takes part in tab navigation.
			this.TabStop = false;
	
            this.SetStyle( ControlStyles.Selectable, false );
            this.SetStyle( ControlStyles.ResizeRedraw, true );
            // Double buffering is off. With AllPaintingInWmPaint set, background erase and paint
            // happen together in WM_PAINT.
            this.SetStyle( ControlStyles.DoubleBuffer, false );

            // override WM_ERASEBKGND to prevent flashing onresize
            //
            this.SetStyle( ControlStyles.AllPaintingInWmPaint, true );
            this.SetStyle( ControlStyles.UserPaint, true );
			this.SetStyle( ControlStyles.SupportsTransparentBackColor, true );
        }

		#endregion Constructor

        #region Protected/Internal Members

		#region ImageRenderer

		/// <summary>
		/// Internal use only.
		/// </summary>
		protected internal EmbeddableImageRenderer ImageRenderer
		{
			get
			{
				if ( this.imageRenderer == null )
				{
					// Renderers are created lazily. InitializeEditor copies the current property
					// values, so settings made before this point still apply to the new renderer.
					this.imageRenderer = new EmbeddableImageRenderer( this.EditorOwner );

					// Without this call a renderer created late would fall back to its own
					// defaults rather than the values already set on the control.
					this.InitializeEditor(this.imageRenderer);
				}
				return this.imageRenderer;
			}
		}

		/// <summary>
		/// Read-only. Determines if an ImageRenderer has been created.
		/// </summary>
		protected bool HasImageRenderer
		{
			get
			{
				return (this.imageRenderer != null);
			}
		}

		#endregion ImageRenderer

		#region ImageRendererExternal

		/// <summary>
		/// Internal use only.
		/// </summary>
		protected internal EmbeddableImageRenderer ImageRendererExternal
		{
			get
			{
				if ( this.imageRendererExternal == null )
				{
					this.imageRendererExternal = new EmbeddableImageRenderer( this.EditorOwner );
					this.InitializeEditor(this.imageRendererExternal);
				}
				return this.imageRendererExternal;
			}
		}

		/// <summary>
		/// Read-only. Determines if an ImageRendererExternal has been created.
		/// </summary>
		protected bool HasImageRendererExternal
		{
			get
			{
				return (this.imageRendererExternal != null);
			}
		}

		#endregion ImageRendererExternal

		#region EditorOwner

		/// <summary>
		/// Internal use only.
		/// </summary>
		protected internal virtual UltraPictureBoxEmbeddableEditorOwner EditorOwner
		{
			get
			{
				if ( this.editorOwner == null )
				{
					this.editorOwner = new UltraPictureBoxEmbeddableEditorOwner( this );
				}

				return this.editorOwner;
			}
		}

		#endregion EditorOwner

		#region ControlUIElement
		/// <summary>
		/// Overridden. Returns the control UI element.
		/// </summary>
		protected override ControlUIElementBase ControlUIElement
		{
			get
			{
				if ( this.controlElement == null )
					this.controlElement = new UltraPictureBoxControlUIElement( this );

				return this.controlElement;
			}
		}
		#endregion ControlUIElement

		#region DefaultSize

		/// <summary>
		/// Overridden. Returns the default size of the control.
		/// </summary>
		protected override Size DefaultSize
		{
			get
			{
				return new Size( 100, 50 );
			}
		}

		#endregion DefaultSize

		#region SubObjectPropChangeHandler

		/// <summary>
		/// Internal use only.
		/// </summary>
		protected Infragistics.Shared.SubObjectPropChangeEventHandler SubObjectPropChangeHandler 
		{
			get
			{
				if ( this.subObjectPropChangeHandler == null )
					this.subObjectPropChangeHandler = new Infragistics.Shared.SubObjectPropChangeEventHandler( this.OnSubObjectPropChange );

				return this.subObjectPropChangeHandler;
			}
		}

		#endregion SubObjectPropChangeHandler

		#endregion Protected/Internal Members
		
		#region Public Members

		#region Image

		/// <summary>
		/// Gets/sets the image to display. A value of null specifies no image.
		/// </summary>
		[Editor(typeof(ImageEditor), typeof(System.Drawing.Design.UITypeEditor))]
		[LocalizedDescription("LD_UltraPictureBox_P_Image")]
		[LocalizedCategory("LC_Appearance")]
		[DefaultValue(null)]
		[ BindableAttribute(true)]
		public object Image
		{
			get
			{
				return this.image;
			}
			set
			{
				// Reference comparison: setting the same object again raises no ImageChanged event
				// and no property change notification.
				if ( value == this.image )
					return;

				this.image = value;

				// The element tree is only marked dirty once a handle exists. Before that the
				// elements are built fresh, so nothing stale needs clearing.
				if ( this.IsHandleCreated )
					this.ControlUIElement.DirtyChildElements();

				// This notification reaches OnPropertyChanged, which clears the cached preferred
				// size and, with AutoSize on, resizes the control.
				this.NotifyPropChange( UltraPictureBoxPropertyIds.Image );

				this.OnImageChanged( EventArgs.Empty );
			}
		}

		#endregion Image

		#region DrawBorderShadow

		/// <summary>
		/// Gets/sets whether a shadow should be drawn under the bottom and right side borders. Default is false.
		/// </summary>
		/// <remarks>
        /// <p class="body">This property lets you create a simple dropshadow effect. The 3D effect appears on the bottom and right 
		/// borders under the UltraPictureBox only.</p>
		/// </remarks>
		[DefaultValue(false)]
		[LocalizedDescription("LD_UltraPictureBox_P_DrawBorderShadow")]
		[LocalizedCategory("LC_Appearance")]
		public bool DrawBorderShadow
		{
			get
			{
				return this.drawBorderShadow;
			}
			set
			{
				if ( this.drawBorderShadow == value )
					return;

				this.drawBorderShadow = value;

                // Only renderers that already exist are updated. Any renderer created later picks
                // up the new value in InitializeEditor.
                if ( this.HasImageRenderer )
                    this.ImageRenderer.DrawBorderShadow = value;

				if ( this.HasImageRendererExternal )
					this.ImageRendererExternal.DrawBorderShadow = value;

				if ( this.IsHandleCreated )
					this.ControlUIElement.DirtyChildElements();
	
				this.NotifyPropChange( UltraPictureBoxPropertyIds.DrawBorderShadow );
			}
		}

		#endregion DrawBorderShadow

		#region BorderShadowColor

		/// <summary>
		/// Gets/sets the border shadow color. Default is Empty (black).
		/// </summary>
		/// <remarks>
        /// <p class="body">This lets you create a simple color drop shadow effect.</p>
		/// </remarks>
		[DefaultValue(typeof(Color), null)]
		[LocalizedDescription("LD_UltraPictureBox_P_BorderShadowColor")]
		[LocalizedCategory("LC_Appearance")]
		public Color BorderShadowColor
		{
			get
			{
				return this.borderShadowColor;
			}
			set
			{
				if ( this.borderShadowColor == value )
					return;

				this.borderShadowColor = value;

                if ( this.HasImageRenderer )
				    this.ImageRenderer.BorderShadowColor = value;

				if ( this.HasImageRendererExternal )
					this.ImageRendererExternal.BorderShadowColor = value;

				if ( this.IsHandleCreated )
					this.ControlUIElement.DirtyChildElements();
	
				this.NotifyPropChange( UltraPictureBoxPropertyIds.BorderShadowColor );
			}
		}

		#endregion BorderShadowColor

        #region BorderShadowDepth

		/// <summary>
        /// Retreives/sets the border shadow color depth. Min value is 1 and max is 32. Default is 5.
		/// </summary>
		/// <remarks>
        /// <p class="body">This lets you create a a simple color drop shadow effect.</p>
        /// </remarks>
		[ LocalizedCategory("LC_Appearance") ]
		[ LocalizedDescription("LD_UltraPictureBox_P_BorderShadowDepth") ]
		[ DefaultValue( (byte)5 ) ]
		public byte BorderShadowDepth
		{
			get
			{
				return this.borderShadowDepth;
			}
			set
			{
				if ( this.borderShadowDepth == value )
					return;

				this.borderShadowDepth = value;

                if ( this.HasImageRenderer )
                    this.ImageRenderer.BorderShadowDepth = value;
				
				if ( this.HasImageRendererExternal )
					this.ImageRendererExternal.BorderShadowDepth = value;
				
				if ( this.IsHandleCreated )
					this.ControlUIElement.DirtyChildElements();

				this.NotifyPropChange( UltraPictureBoxPropertyIds.BorderShadowDepth );
			}
		}

        #endregion BorderShadowDepth

        #region MaintainAspectRatio

		/// <summary>
		/// Determines if the aspect ratio of the image (the ratio between the width and the height) should be maintained when the image is scaled. Default is true.
		/// </summary>
		[ LocalizedCategory("LC_Appearance") ]
		[ LocalizedDescription("LD_UltraPictureBox_P_MaintainAspectRatio") ]
		[ DefaultValue(true) ]
		public bool MaintainAspectRatio
		{
			get
			{
				return this.maintainAspectRatio;
			}
			set
			{
				if ( this.maintainAspectRatio == value )
					return;

				this.maintainAspectRatio = value;

				if ( this.HasImageRenderer)
					this.ImageRenderer.MaintainAspectRatio = value;
				
				if ( this.HasImageRendererExternal)
					this.ImageRendererExternal.MaintainAspectRatio = value;
				
				if ( this.IsHandleCreated )
					this.ControlUIElement.DirtyChildElements();

				this.NotifyPropChange( UltraPictureBoxPropertyIds.MaintainAspectRatio );
			}
		}

		#endregion MaintainAspectRatio

		#region ScaleImage

		/// <summary>
        /// Indicates how to scale the image. Default is ScaleImage.OnlyWhenNeeded.
		/// </summary>
		[ LocalizedCategory("LC_Appearance") ]
		[ LocalizedDescription("LD_UltraPictureBox_P_ScaleImage") ]
		[ DefaultValue(ScaleImage.OnlyWhenNeeded) ]
		public ScaleImage ScaleImage
		{
			get
			{
				return this.scaleImage;
			}
			set
			{
				if ( this.scaleImage == value )
					return;

                // Enum values are checked only after the equality test, so setting the current
                // value again never throws.
                if (!Enum.IsDefined(typeof(ScaleImage), value))
                    throw new InvalidEnumArgumentException("ScaleImage", (int)value, typeof(ScaleImage));

				this.scaleImage = value;
 
				if ( this.HasImageRenderer )
					this.ImageRenderer.ScaleImage = value;
				
				if ( this.HasImageRendererExternal )
					this.ImageRendererExternal.ScaleImage = value;
			
				if ( this.IsHandleCreated )
					this.ControlUIElement.DirtyChildElements();

				this.NotifyPropChange( UltraPictureBoxPropertyIds.ScaleImage );
			}
		}

		#endregion ScaleImage

        #region BorderStyle

        /// <summary>
        /// Returns or sets the type of border for the control. Default is Default.
        /// </summary>
        [LocalizedDescription("LD_UltraPictureBox_P_BorderStyle")]
        [LocalizedCategory("LC_Appearance") ]
        [DefaultValue(Infragistics.Win.UIElementBorderStyle.Default)]
        public Infragistics.Win.UIElementBorderStyle BorderStyle
        {
            get
            {
                return this.borderStyle;
            }
            set
            {
                if(this.borderStyle != value)
                {
                    if (!Enum.IsDefined(typeof(UIElementBorderStyle), value))
                        throw new InvalidEnumArgumentException("BorderStyle", (int)value, typeof(UIElementBorderStyle));

                    this.borderStyle = value;

					if ( this.IsHandleCreated )
						 this.ControlUIElement.DirtyChildElements();

                    this.NotifyPropChange( UltraPictureBoxPropertyIds.BorderStyle );
                }
            }
        }

        /// <summary>
		/// Returns the resolved border style.
        /// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public Infragistics.Win.UIElementBorderStyle BorderStyleResolved
        {
            get
            {
                // Default draws no border on this control.
                if (this.borderStyle == Infragistics.Win.UIElementBorderStyle.Default)
                    return Infragistics.Win.UIElementBorderStyle.None;

                return this.borderStyle;
            }
        }

        #endregion BorderStyle

        #region Appearance

        /// <summary>
        /// Returns or sets the Appearance used to determine background color, image, etc. of the picture box.
        /// </summary>
        /// <remarks>
		/// <p class="body">By default the TextHAlign and TextVAlign appear properties will always default to Center, Middle. Also, by 
		/// default ImageHAlign and ImageVAlign appear properties will always default to Center, Middle.</p>
        /// </remarks>
		[LocalizedDescription("LD_UltraPictureBox_P_Appearance")]
		[LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public AppearanceBase Appearance
        {
            get
            {
                if (this.appearanceHolder == null)
                {
                    this.appearanceHolder = new AppearanceHolder();
                    // Changes made inside the appearance come back through OnSubObjectPropChange,
                    // which repaints the control and forwards the notification. The handler is
                    // removed again in Dispose.
                    this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
                }

                return this.appearanceHolder.Appearance;
            }
            set
            {
                // The appearance is assigned when no holder exists, when the holder has no
                // appearance yet, or when a different object is given. Setting the same existing
                // appearance does nothing.
                if (this.appearanceHolder == null ||
                    !this.appearanceHolder.HasAppearance ||
                    value != this.appearanceHolder.Appearance)
                {
                    if (this.appearanceHolder == null)
                    {
                        this.appearanceHolder = new AppearanceHolder();
                        this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
                    }

                    this.appearanceHolder.Appearance = value;

                    this.NotifyPropChange(UltraPictureBoxPropertyIds.Appearance);
                }
            }
        }

		/// <summary>
		/// Determines whether an Appearance instance exists.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		public bool HasAppearance
		{
			get
			{
				return this.appearanceHolder != null && this.appearanceHolder.HasAppearance;
			}
		}

		/// <summary>
		/// Indicates whether the <see cref="Appearance"/> property should be persisted.
		/// </summary>
		/// <returns><b>True </b>if the <see cref="Appearance"/> needs to be persisted; otherwise <b>false</b>.</returns>
		/// <seealso cref="AppearanceBase"/>
		/// <seealso cref="Appearance"/>
        /// <seealso cref="HasAppearance"/>
        /// <seealso cref="ResetAppearance"/>
        /// <seealso cref="ShouldSerializeAppearance"/>
        [EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeAppearance()
		{
			return this.HasAppearance && this.appearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Resets the <see cref="Appearance"/> property to its default state.
		/// </summary>
		/// <seealso cref="AppearanceBase"/>
		/// <seealso cref="Appearance"/>
        /// <seealso cref="HasAppearance"/>
        /// <seealso cref="ResetAppearance"/>
        /// <seealso cref="ShouldSerializeAppearance"/>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetAppearance()
		{
			if (this.HasAppearance)
			{
				this.appearanceHolder.Reset();
                this.NotifyPropChange(UltraPictureBoxPropertyIds.Appearance);
			}
		}

        #endregion Appearance

		#region AutoSize

			/// <summary>
			///Returns or sets a value indicating whether the control automatically resizes to display its contents.
			/// </summary>
			 /// <remarks>
			/// <p class="body">Typically, controls maintain the size specified when they were created in code or in the Windows
			/// Forms Designer; however, when you set the AutoSize property to true, the control is automatically sized to fit its contents, 
			/// such as text, images, borders and padding. As the user changes the content of the control, such as through resources or 
			/// application logic; the control resizes as needed, to fit the content. Default is false.</p>
			/// </remarks>
		[DefaultValue(false)]
		[LocalizedDescription("LD_UltraPictureBox_P_AutoSize")]
		[LocalizedCategory("LC_Behavior")]
		public bool AutoSize
		{
			get
			{
				return this.autoSize; 
			}
			set
			{
				if (this.autoSize == value)
					return;

				this.autoSize = value;

				// Fixed width and height while AutoSize is on stop the user from resizing the
				// control in the designer. Its size is then set only by ApplyAutoSize.
				this.SetStyle(ControlStyles.FixedWidth, value);
				this.SetStyle(ControlStyles.FixedHeight, value);

				// The manual size is recorded when AutoSize turns on. When it turns off, that size
				// is restored only if one was recorded; if AutoSize was never on, the sentinel's
				// negative sides skip the restore.
				if (value)
					this.nonAutoSize = this.Size;
				else 
				if (this.nonAutoSize.Width >= 0 && this.nonAutoSize.Height >= 0)
					this.Size = this.nonAutoSize;

				this.NotifyPropChange(UltraPictureBoxPropertyIds.AutoSize);
			}
		}

		/// <summary>
		/// Intended for internal use only.
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		/// <param name="width"></param>
		/// <param name="height"></param>
		/// <param name="specified"></param>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
        {
            // This branch is empty, so the bounds always reach the base call whatever the AutoSize
            // state.
            if ( this.Created && this.autoSize )
            {
                // Do nothing
            }
            
            base.SetBoundsCore(x, y, width, height, specified);
        }
		#endregion AutoSize

		#region PreferredSize

		/// <summary>
		/// Intended for internal use only and may be exposed through future releases.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public Size PreferredSize
		{
			get 
			{
				// Measured lazily and cached until a size-related property is changed.
				if (this.preferredSize == UltraPictureBox.UninitializedSize)
					this.preferredSize = this.CalculatePreferredSize();

				return this.preferredSize;
			}
		}

		#endregion PreferredSize

		#region ImageTransparentColor

		/// <summary>
		/// Returns or sets value indicating from which color is taken as the transparent color. Default is Transparent.
		/// </summary>
		[DefaultValue(typeof(Color), "")]
		//Field with localized content added.
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraTextEditor_P_ImageTransparentColor")]
		public Color ImageTransparentColor
		{
			get
			{
				return this.imageTransparentColor;
			}
			set
			{
				if (this.imageTransparentColor != value)
				{
					this.imageTransparentColor = value;

					if (this.IsHandleCreated)
						this.ControlUIElement.DirtyChildElements();

					this.NotifyPropChange(UltraPictureBoxPropertyIds.ImageTransparentColor);
				}
			}
		}
		#endregion ImageTransparentColor

		#region Padding

		/// <summary>
		/// Returns or sets the padding along the horizontal and vertical axis. Default is 0,0.
		/// </summary>
		[DefaultValue(typeof(Size), "0,0")]
		//Field with localized content added.
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraPictureBox_P_Padding")]
		public Size Padding
		{
			get
			{
				return this.padding;
			}
			set
			{
				if (this.padding != value)
				{
					this.padding = value;

					if (this.IsHandleCreated)
						this.ControlUIElement.DirtyChildElements();

					this.NotifyPropChange(UltraPictureBoxPropertyIds.Padding);
				}
			}
		}
		#endregion Padding

		#region DefaultImage

		/// <summary>
		/// Returns or sets an image to display if Image is not set and not in design mode. Default is null (nothing).
		/// </summary>
		//Field with localized content added.
		[ LocalizedCategory("LC_Appearance") ]
		[ LocalizedDescription("LD_UltraPictureBox_P_DefaultImage") ]
		[ DefaultValue(null) ]
		public Image DefaultImage
		{
			get
			{
				return this.defaultImage;
			}
			set
			{
				if (this.defaultImage == value)
					return;

				this.defaultImage = value;

				if (this.HasImageRenderer)
					this.ImageRenderer.DefaultImage = value;

				if (this.HasImageRendererExternal)
					this.ImageRendererExternal.DefaultImage = value;

				if (this.IsHandleCreated)
					this.ControlUIElement.DirtyChildElements();

				this.NotifyPropChange(UltraPictureBoxPropertyIds.DefaultImage);
			}
		}

		#endregion DefaultImage

		#region UnaccessibleProperties

		#region BackgroundImage

		/// <summary>
		/// This property is not accessible in the UltraPictureBox control.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		[ Browsable(false) ]
		public override Image BackgroundImage
		{
			get
			{
				return base.BackgroundImage;
			}

			set
			{
				base.BackgroundImage = value;
			}
		}
		#endregion BackgroundImage

		#region Font

		/// <summary>
		/// This property is not accessible in the UltraPictureBox control.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		[ Browsable(false) ]
		public override Font Font
		{
			get
			{
				return base.Font;
			}

			set
			{
				base.Font = value;
			}
		}
		#endregion Font

		#region ForeColor

		/// <summary>
		/// This property is not accessible in the UltraPictureBox control.
		/// </summary>
		[ Browsable(false) ]
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		public override Color ForeColor
		{
			get
			{
				return base.ForeColor;
			}

			set
			{
				base.ForeColor = value;
			}
		}
		#endregion ForeColor

		#region TabStop

		/// <summary>
		/// Returns or sets a value indicating whether the control can receive focus. Default is false.
		/// </summary>
		[ DefaultValue(false)]
		public bool TabStop
		{
			get
			{
				return base.TabStop;
			}
			set 
			{
				base.TabStop = value;
			}
		}

		#endregion TabStop

		#region ImeMode

		/// <summary>
		/// This property is not supported in the UltraPictureBox control.
		/// </summary>
		protected override ImeMode DefaultImeMode
		{
			get
			{
				return ImeMode.Disable;
			}
		}

		/// <summary>
		/// This property is not supported in the UltraPictureBox control.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		[ Browsable(false) ]
		public new ImeMode ImeMode
		{
			get
			{
				return base.ImeMode;
			}

			set
			{
				base.ImeMode = value;
			}
		}

		#endregion ImeMode

		#region Text

		/// <summary>
		/// This property is not supported in the UltraPictureBox control.
		/// </summary>
		[ Browsable(false) ]
		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		public override string Text
		{
			get
			{
				return base.Text;
			}

			set
			{
				base.Text = value;
			}
		}

		#endregion Text

		#endregion UnaccessibleProperties

		#endregion Public Members

        #region Private Members
		
		#region OnSubObjectPropChange

		/// <summary>
		/// Called by the appearance holder when the wrapped Appearance object's properties are changed.
		/// </summary>
		/// <param name="propChangeInfo">Information about the cause of the change</param>
		protected virtual void OnSubObjectPropChange(PropChangeInfo propChangeInfo)
		{
			// Only changes coming from the root appearance are handled. Other sub-object
			// notifications are ignored here.
			if (this.HasAppearance && propChangeInfo.Source == this.appearanceHolder.RootAppearance)
			{
				// Tell the owner
				//
				if (this.IsHandleCreated)
					this.ControlUIElement.DirtyChildElements();

				this.NotifyPropChange(UltraPictureBoxPropertyIds.Appearance, propChangeInfo);
			}
		}

		#endregion OnSubObjectPropChange
		
		#region Dispose

		/// <summary>
		/// Disposes of the object.
		/// </summary>
		/// <param name="disposing"></param>
		protected override void Dispose( bool disposing)
		{
			if( disposing )
			{
				if ( this.appearanceHolder != null )
				{
					// The handler is detached before the holder is dropped, so the holder keeps no
					// reference back to this control.
					this.appearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

					this.appearanceHolder = null;
				}
				if ( this.imageRenderer != null )
				{
					this.imageRenderer.Dispose();
					this.imageRenderer = null;
				}

				if ( this.imageRendererExternal != null )
				{
					this.imageRendererExternal.Dispose();
					this.imageRendererExternal = null;
				}
			}
			

			base.Dispose( disposing );
		}
		#endregion Dispose

		#region InitializeEditor

		private void InitializeEditor(EmbeddableImageRenderer editor)
		{
			// TransparentColor, Padding and BorderStyle are not copied. The renderer asks the
			// editor owner for those each time it needs them.
			editor.DrawBorderShadow      = this.drawBorderShadow;
			editor.BorderShadowColor     = this.borderShadowColor;
			editor.BorderShadowDepth     = this.borderShadowDepth;
			editor.MaintainAspectRatio   = this.maintainAspectRatio;
			editor.ScaleImage			 = this.scaleImage;
			editor.DefaultImage			 = this.defaultImage;
		}
		#endregion InitializeEditor

		#region CalculatePreferredSize

		private Size CalculatePreferredSize()
		{
			// Preferred size comes from the internal renderer measuring this control through its
			// own editor owner, so border style, shadow depth and padding reported by the owner
			// all count toward it.
			return this.ImageRenderer.GetSize(this.EditorOwner, this, false, true, true);
		}
		#endregion CalculatePreferredSize

		#region DirtyPreferredSize

		/// <summary>
		/// Intended for internal use only.
		/// </summary>
		private void DirtyPreferredSize()
		{
			// Reset the cached data
			this.preferredSize = UltraPictureBox.UninitializedSize;

			// Before the control is created only the cache is cleared. OnCreateControl applies
			// AutoSize once creation is finished.
			if (!this.Created)
				return;

			if (this.AutoSize)
				this.ApplyAutoSize();
		}
		#endregion DirtyPreferredSize

		#region ApplyAutoSize

		/// <summary>
		/// Intended for internal use only.
		/// </summary>
		private void ApplyAutoSize()
		{
			// With neither an Image (null or DBNull) nor a DefaultImage there is nothing to
			// measure, so the current size is kept instead of shrinking to just the borders.
			if (null == this.Image || this.Image is System.DBNull)
			{
				if (null == this.DefaultImage)
				{
					return;
				}
			}
		
			// set the size of the picture box to the size of the picture with any necessary
			// borders added; basically the same as preferred size for Win Forms controls
			// because we also want to apply this when an image is changed to a new image 
			// of a different size. The AutoSize of the PictureBox is different that the 
			// standard AutoSize in, for example, the Label control in that it handles the reset
			// when the image changes.
			this.Size = this.PreferredSize;
		}
		#endregion ApplyAutoSize

		#region OnCreateControl

		/// <summary>
		/// Overridden. Called to perform work after the control is fully created.
		/// </summary>
		protected override void OnCreateControl()
		{
			// The base call comes first so that Created is true when the size is applied.
			base.OnCreateControl();

			if (this.AutoSize)
				this.ApplyAutoSize();
		}
		#endregion OnCreateControl

		#region OnPropertyChanged

		/// <summary>
		/// Overridden. Called when a framework (non-subobject) property has changed.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnPropertyChanged( PropertyChangedEventArgs e)
		{
			// Listen for changes to the following properties which affect the preferred size
			if (e.ChangeInfo.PropId is UltraPictureBoxPropertyIds )
			{
				UltraPictureBoxPropertyIds propId = (UltraPictureBoxPropertyIds)e.ChangeInfo.PropId;

				switch (propId)
				{
					// These properties change the measured size. BorderShadowColor,
					// MaintainAspectRatio, ScaleImage and ImageTransparentColor only affect how
					// the image is drawn, so they leave the cache alone.
					case UltraPictureBoxPropertyIds.Image:
					case UltraPictureBoxPropertyIds.DrawBorderShadow:
					case UltraPictureBoxPropertyIds.BorderStyle:
					case UltraPictureBoxPropertyIds.BorderShadowDepth:
					case UltraPictureBoxPropertyIds.AutoSize:
					case UltraPictureBoxPropertyIds.Padding:
					case UltraPictureBoxPropertyIds.DefaultImage:
						this.DirtyPreferredSize();

						break;
				}
			}
			else
			if (e.ChangeInfo.PropId is UltraControlPropIds)
			{
				UltraControlPropIds propId = (UltraControlPropIds)e.ChangeInfo.PropId;

				switch (propId)
				{
					case UltraControlPropIds.Font:
						this.DirtyPreferredSize();
						break;
				}
			}

			// The base handler runs after the cache is cleared, so anything that listens for the
			// change measures a fresh size.
			base.OnPropertyChanged( e );
		}
		#endregion OnPropertyChanged

		#region CreateAccessibilityInstance

		/// <summary>
		/// Create instance of the AccessibleObject for the given control
		/// </summary>
		/// <returns></returns>
		protected override AccessibleObject CreateAccessibilityInstance()
		{
			return new UltraPictureBoxControlAccessibleObject(this);
		}

		#endregion CreateAccessibilityInstance

		#region OnEditorAccessibleEventOccurred

		/// <summary>
		/// Intended for internal use only
		/// </summary>
		/// <param name="eventId"></param>
		protected internal virtual void OnEditorAccessibleEventOccurred(AccessibleEvents eventId)
		{
			// Before a handle exists there are no accessibility clients to notify.
			if (!this.IsHandleCreated)
				return;	

			switch (eventId)
			{
				// Only Reorder and ValueChange are passed on from the renderer. All other event
				// ids are dropped.
				case AccessibleEvents.Reorder:
				case AccessibleEvents.ValueChange:
					this.AccessibilityNotifyClients(eventId, 0);
					break;
			}
		}
		#endregion OnEditorAccessibleEventOccurred

		#region IProvidesEmbeddableEditor Members

		Infragistics.Win.EmbeddableEditorBase IProvidesEmbeddableEditor.Editor
		{
			get { return this.ImageRendererExternal; }
		}

		#endregion

        #endregion Private Members

		#region About

		/// <summary>
		/// Infragistics Windows Forms product information.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		[DesignOnly(true)]
		[ParenthesizePropertyName(true)]
		[Editor(typeof(Infragistics.Shared.AboutDialogEditor), typeof(System.Drawing.Design.UITypeEditor))]
		[LocalizedDescription("LD_UltraProgressBar_P_About")]
		[LocalizedCategory("LC_Design")]
		public object About
		{
			get
			{
				return null;
			}
		}
		#endregion About

		#region ILicensedComponent Members

		UltraLicense IUltraLicensedComponent.License
		{
			get { return this.license; }
		}

		#endregion

		#region ImageChanged

		/// <summary>
		/// Occurs when the image assigned to <see cref="UltraPictureBox.Image"/> property is changed.
		/// </summary>
		[LocalizedCategory("LC_Property Changed")]
		[LocalizedDescription("LD_UltraPictureBoxControlAccessibleObject_P_ImageChanged")]
		public EventHandler ImageChanged;

		/// <summary>
		/// Raises the <see cref="ImageChanged"/> event.
		/// </summary>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected virtual void OnImageChanged(EventArgs e)
		{
			if (this.ImageChanged != null)
			{
				this.ImageChanged(this, e);
			}
		}
		#endregion ImageChanged
		
		#region Unsupported Events From PictureBox
		/// <summary>
		/// This event is not accessible in the UltraPictureBox control.
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public new event EventHandler Enter
		{
			// The Enter and Leave events are already exposed from the base control (Control),
			// so we can just delegate to the base class.
			add { base.Enter += value; }
			remove { base.Enter -= value; }
		}

		/// <summary>
		/// This event is not accessible in the UltraPictureBox control.
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public new event EventHandler Leave
		{
			// The Enter and Leave events are already exposed from the base control (Control),
			// so we can just delegate to the base class.
			add { base.Leave += value; }
			remove { base.Leave -= value; }
		}

		/// <summary>
		/// This event is not accessible in the UltraPictureBox control.
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public new event KeyEventHandler KeyDown
		{
			// The KeyDown, KeyUp and KeyPress events are already exposed from the base control (Control),
			// so we can just delegate to the base class.
			add { base.KeyDown += value; }
			remove { base.KeyDown -= value; }
		}

		/// <summary>
		/// This event is not accessible in the UltraPictureBox control.
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public new event KeyEventHandler KeyUp
		{
			// The KeyDown, KeyUp and KeyPress events are already exposed from the base control (Control),
			// so we can just delegate to the base class.
			add { base.KeyUp += value; }
			remove { base.KeyUp -= value; }
		}

		/// <summary>
		/// This event is not accessible in the UltraPictureBox control.
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public new event KeyPressEventHandler KeyPress
		{
			// The KeyDown, KeyUp and KeyPress events are already exposed from the base control (Control),
			// so we can just delegate to the base class.
			add { base.KeyPress += value; }
			remove { base.KeyPress -= value; }
		}
		#endregion Unsupported Events From PictureBox

		#region DataFilter

		/// <summary>
		/// Data filter that filters the value of the control.
		/// </summary>
		/// <value>The filter object that's set.</value>
		[ DefaultValue(null) ]
		[ DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public IEditorDataFilter DataFilter
		{
			get
			{
				IEditorDataFilter dataFilter = this.ImageRenderer.DataFilter;
				// Both renderers are always given the same filter by the setter below, so a
				// mismatch here means one was changed some other way. Reading this property
				// creates both renderers if neither exists yet.
				if ( dataFilter != this.ImageRendererExternal.DataFilter )
					throw new Exception( "Internal error: internal and external editors don't have same data filter. " );

				return dataFilter;
			}
			set
			{
				// The internal renderer draws the control and the external one is handed out
				// through IProvidesEmbeddableEditor, so both must filter values the same way.
				this.ImageRenderer.DataFilter = value;
				this.ImageRendererExternal.DataFilter = value;
			}
		}

		#endregion // DataFilter

    #region UltraPictureBoxEmbeddableEditorOwner Class

	/// <summary>
	/// EmbeddableEditorOwner implementation for UltraPictureBox
	/// </summary>
	protected internal class UltraPictureBoxEmbeddableEditorOwner : EmbeddableEditorOwnerBase
	{
		private UltraPictureBox control;

		/// <summary>
		/// Initializes class instance
		/// </summary>
		public UltraPictureBoxEmbeddableEditorOwner(UltraPictureBox pictureBox)
		{
			this.control = pictureBox;
		}

		/// <summary>
		/// Returns refrence to the owner UltraPictureBox control
		/// </summary>
		public UltraPictureBox Control
		{
			get 
			{
				return this.control;
			}
		}

		/// <summary>
		/// Overridden. Returns UltraPictureBox.DesignMode property
		/// </summary>
		public override bool DesignMode
		{
			get 
			{
				return this.control.DesignMode;
			}
		}

		/// <summary>
		/// Overridden. Returns EmbeddableImageRenderer instance used for displaying the picture
		/// </summary>
		/// <returns>EmbeddableImageRenderer instance</returns>
		/// <seealso cref="UltraPictureBox.ImageRenderer"/>
		public override EmbeddableEditorBase GetEditor(object ownerContext)
		{
			return this.control.ImageRenderer;
		}

		/// <summary>
		/// Overridden. Returns UltraPictureBox.Image property
		/// </summary>
		/// <returns></returns>
		public override object GetValue(object ownerContext)
		{
			return this.control.Image;
		}

		/// <summary>
		/// Overridden. Returns control's abilty to resolve UIElement's appearance (via
		/// UltraPictureBox.Appearance property)
		/// </summary>
		/// <param name="appearance"></param>
		/// <param name="requestedProps"></param>
		/// <param name="hotTracking"></param>
		/// <param name="area"></param>
		/// <param name="customArea"></param>
		/// <returns></returns>
		public override bool ResolveAppearance(object ownerContext, ref AppearanceData appearance, ref AppearancePropFlags requestedProps, EmbeddableEditorArea area, bool hotTracking, string customArea)
		{
			// Only the Text area takes the control's Appearance. Image alignment defaults to
			// Center/Middle unless the merged appearance sets it.
			if (area == EmbeddableEditorArea.Text)
			{
				if (this.Control.HasAppearance)
					this.Control.Appearance.MergeData(ref appearance, ref requestedProps);

				if ((requestedProps & AppearancePropFlags.ImageHAlign) != 0 &&
					!appearance.HasPropertyBeenSet(AppearancePropFlags.ImageHAlign))
				{
					appearance.ImageHAlign = HAlign.Center;
					// The flag is cleared so that the base resolution does not overwrite the
					// default that was just set.
					requestedProps &= ~AppearancePropFlags.ImageHAlign;
				}

				if ((requestedProps & AppearancePropFlags.ImageVAlign) != 0 &&
					!appearance.HasPropertyBeenSet(AppearancePropFlags.ImageVAlign))
				{
					appearance.ImageVAlign = VAlign.Middle;
					requestedProps &= ~AppearancePropFlags.ImageVAlign;
				}
			}

			return base.ResolveAppearance(ownerContext, ref appearance, ref requestedProps, area, hotTracking, customArea);
		}

		/// <summary>
		/// Overridden. Returns the embeddable element which displayes the picture
		/// </summary>
		/// <returns></returns>
		public override EmbeddableUIElementBase GetEditorElement(object ownerContext)
		{
			// Returns null before the main element exists; otherwise returns the first embeddable
			// element found below it.
			UIElement element = ((IUltraControlElement)control).MainUIElement;
			if (element == null)
				return null;

			return element.GetDescendant( typeof( EmbeddableUIElementBase ) ) as EmbeddableUIElementBase;
		}

		/// <summary>
		/// Overridden. Returns the UltraPictureBox.BorderStyle
		/// </summary>
		public override bool GetBorderStyle(object ownerContext, out UIElementBorderStyle borderStyle)
		{
			borderStyle = control.BorderStyleResolved;
			return true;
		}

		/// <summary>
		/// Overridden. Returns the UltraPictureBox.ImageTransparentColor
		/// </summary>
		public override Color GetImageTransparentColor(object ownerContext)
		{
			return this.control.ImageTransparentColor;
		}

		/// <summary>
		/// Overridden. Returns the UltraPictureBox.Padding
		/// </summary>
		public override bool GetPadding(object ownerContext, out Size size)
		{
			size = control.Padding;
			return true;
		}

		/// <summary>
		/// Overridden. Returns the picture box control.
		/// </summary>
		public override Control GetControl(object ownerContext)
		{
			return this.control;
		}

		/// <summary>
		/// Overridden. Forwards the event Id to the owner control.
		/// </summary>
		public override void AccessibilityNotifyClients(object ownerContext, AccessibleEvents eventId)
		{
			this.control.OnEditorAccessibleEventOccurred(eventId);			
		}

	}
	#endregion UltraPictureBoxEmbeddableEditorOwner Class

    #region UltraPictureBoxControlAccessibleObject

    /// <summary>
    /// Implements PictureBox Accessible Object for Infragistics PictureBox control. Property 
    /// management is delegated to EmbeddableEditorBase
    /// </summary>
    protected class UltraPictureBoxControlAccessibleObject : Control.ControlAccessibleObject
    {
        AccessibleObject editor = null;

        /// <summary>
        /// Initializes class instance
        /// </summary>
        public UltraPictureBoxControlAccessibleObject(UltraPictureBox ownerControl) : base(ownerControl)
        { }

        /// <summary>
        /// Property is overridden to return Image's role by accessibility clients.
        /// If object does not have a child - returns its own role.
        /// If UIRole is not specified (in this case AccessibleRole property contains AccessibleRole.Default) 
        /// returns IGActiveEditor's role
        /// </summary>
        public override AccessibleRole Role
        {
            get
            {
                // An explicit AccessibleRole on the control takes priority. Otherwise the
                // renderer's child role is used, and because GetChildCount always returns 1 that
                // child is always asked.
                return this.Owner.AccessibleRole != AccessibleRole.Default ? 
                    this.Owner.AccessibleRole : 
                    (this.GetChildCount() > 0 ? this.GetChild(0).Role : base.Role);
            }
        }

        /// <summary>
        /// Overridden Control.GetChild method. User can navigate thorugh object
        /// hierarchy using this AccessibleObject method (or GetChildAccessibleCount 
        /// of the parent object)
        /// </summary>
        /// <param name="index"></param>
        /// <returns></returns>
        public override AccessibleObject GetChild(int index) 
        {
            if (index == 0)
            {
                if (this.editor == null)
                {
                    UltraPictureBox owner = (UltraPictureBox)this.Owner;

					// The renderer's accessible object is created once, on first request, and
					// cached. Its parent is this object.
					this.editor = owner.ImageRenderer.CreateAccessibilityInstance(
                        this,
                        owner.EditorOwner,
                        owner);
                }
                return this.editor;
            }
            return base.GetChild(index);
        }

        /// <summary>
        /// Overridden Control.GetChildAccessibleCount method
        /// </summary>
        /// <returns></returns>
        public override int GetChildCount()
        {
            // The one child is always the renderer's accessible object at index 0.
            return 1;
        }
    }
    #endregion UltraPictureBoxControlAccessibleObject
    }
    #endregion UltraPictureBox Control

}
