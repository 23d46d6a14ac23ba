namespace Infragistics.Win.Ink
{
	using System;
	using System.ComponentModel;
	using System.Drawing;
	using System.Drawing.Design;
	using System.Drawing.Imaging;
	using System.Runtime.CompilerServices;
	using System.Windows.Forms;
	using Infragistics.Shared;
	using Infragistics.Win;

	[ToolboxItem(false)]
	internal class UltraPenInputPanelInternal : UltraPenInputPanelBase
	{
		private UltraInkProvider inkProvider = null;

		/// <summary>
		/// inkProvider is stored before InitializeControl runs, because the overrides used during
		/// initialisation read through it.
		/// </summary>
		internal UltraPenInputPanelInternal(UltraInkProvider inkProvider)
		{		
			this.inkProvider = inkProvider;
			this.InitializeControl();
		}

		#region Overrides

		protected internal override AppearanceBase ActiveMaskCharacterAppearance_Protected { get { return this.InkProvider.ActiveMaskCharacterAppearance; } 
			set { this.InkProvider.ActiveMaskCharacterAppearance = value; } }

		protected internal override AppearanceHolder ActiveMaskCharacterAppearanceHolder_Protected { get { return this.InkProvider.ActiveMaskCharacterAppearanceHolder; } }

		protected internal override AppearanceBase Appearance_Protected { get { return this.InkProvider.Appearance; } 
			set { this.InkProvider.Appearance = value; } }

		protected internal override AppearanceHolder AppearanceHolder_Protected { get { return this.InkProvider.AppearanceHolder; } }

		protected internal override AppearancesCollection Appearances_Protected { get { return this.InkProvider.Appearances; } 
			set { this.InkProvider.Appearances = value; } }

		protected internal override AppearanceBase GesturePanelAppearance_Protected { get { return this.InkProvider.GesturePanelAppearance; } 
			set { this.InkProvider.GesturePanelAppearance = value; } }

		protected internal override AppearanceHolder GesturePanelAppearanceHolder_Protected { get { return this.InkProvider.GesturePanelAppearanceHolder; } }

		protected internal override bool HasActiveMaskCharacterAppearance_Protected { get { return this.InkProvider.HasActiveMaskCharacterAppearance; } }

		protected internal override bool HasAppearance_Protected { get { return this.InkProvider.HasAppearance; } }

		protected internal override bool HasGesturePanelAppearance_Protected { get { return this.InkProvider.HasGesturePanelAppearance; } }

		protected internal override bool HasInkAreaAppearance_Protected { get { return this.InkProvider.HasInkAreaAppearance; } }

		protected internal override bool HasInvalidMaskCharacterAppearance_Protected { get { return this.InkProvider.HasInvalidMaskCharacterAppearance; } }

		protected internal override bool HasMaskCharacterAppearance_Protected { get { return this.InkProvider.HasMaskCharacterAppearance; } }

		protected internal override bool HasTextAreaAppearance_Protected { get { return this.InkProvider.HasTextAreaAppearance; } }

		protected internal override AppearanceBase InkAreaAppearance_Protected { get { return this.InkProvider.InkAreaAppearance; } 
			set { this.InkProvider.InkAreaAppearance = value; } }

		protected internal override AppearanceHolder InkAreaAppearanceHolder_Protected { get { return this.InkProvider.InkAreaAppearanceHolder; } }

		protected internal override InputMode InputMode_Protected { get { return this.InkProvider.InputMode; } 
			set { this.InkProvider.InputMode = value; } }

		protected internal override bool InputModeSelectable_Protected { get { return this.InkProvider.InputModeSelectable; } 
			set { this.InkProvider.InputModeSelectable = value; } }

		protected internal override AppearanceBase InvalidMaskCharacterAppearance_Protected { get { return this.InkProvider.InvalidMaskCharacterAppearance; } 
			set { this.InkProvider.InvalidMaskCharacterAppearance = value; } }

		protected internal override AppearanceHolder InvalidMaskCharacterAppearanceHolder_Protected { get { return this.InkProvider.InvalidMaskCharacterAppearanceHolder; } }

		protected internal override Infragistics.Win.IUltraControl IUltraControlInCharge { get { return this.InkProvider; } }

		protected internal override AppearanceBase MaskCharacterAppearance_Protected { get { return this.InkProvider.MaskCharacterAppearance;} 
			set { this.InkProvider.MaskCharacterAppearance = value; } }

		protected internal override AppearanceHolder MaskCharacterAppearanceHolder_Protected { get { return this.InkProvider.MaskCharacterAppearanceHolder; } }

		protected internal override bool PenPressureIgnored_Protected { get { return this.InkProvider.PenPressureIgnored; } 
			set { this.InkProvider.PenPressureIgnored = value; } }

		protected internal override int PenThickness_Protected  { get { return this.InkProvider.PenThickness; } 
			set { this.InkProvider.PenThickness = value; } }

		protected internal override bool ShowGesturePanel_Protected { get { return this.InkProvider.ShowGesturePanel; } 
			set { this.InkProvider.ShowGesturePanel = value; } }

		protected internal override AppearanceBase TextAreaAppearance_Protected { get { return this.InkProvider.TextAreaAppearance; } 
			set { this.InkProvider.TextAreaAppearance = value; } }

		protected internal override AppearanceHolder TextAreaAppearanceHolder_Protected { get { return this.InkProvider.TextAreaAppearanceHolder; } }

		protected internal override int TextRecognitionDelay_Protected { get { return this.InkProvider.TextRecognitionDelay; } 
			set { this.InkProvider.TextRecognitionDelay = value; } }

		#endregion Overrides

		#region Properties

		internal UltraInkProvider InkProvider { get { return this.inkProvider; } }

		#endregion Properties

		#region Event Handlers
		
		internal void OnInkProviderGesturePanelAppearanceChanged(Infragistics.Shared.PropChangeInfo propChangeInfo)
		{
			this.NotifyPropChange(PropertyIds.GesturePanelAppearance, propChangeInfo);

			// Resolve the appearance
			//
			AppearanceData appData = new AppearanceData();
			// Only ForeColor is requested, so no other appearance property is resolved or used for
			// the gesture ink colour.
			AppearancePropFlags flags = AppearancePropFlags.ForeColor;
			// The resolved ForeColor becomes the default colour for new gesture strokes. Strokes
			// already drawn keep their colour.
			this.ResolveGesturePanelAppearance(ref appData, ref flags);

			this.GestureInkCollector.DefaultDrawingAttributes.Color = appData.ForeColor;

		}
		
		internal void OnInkProviderInkAreaAppearanceChanged(Infragistics.Shared.PropChangeInfo propChangeInfo)
		{
			this.NotifyPropChange(PropertyIds.InkAreaAppearance, propChangeInfo);

			// Resolve the appearance
			//
			AppearanceData appData = new AppearanceData();
			AppearancePropFlags flags = AppearancePropFlags.ForeColor;
			// Only ForeColor is asked for. It sets the default colour of new strokes in the main
			// ink area.
			this.ResolveInkCollectorAppearance(ref appData, ref flags);

            this.InkCollector.DefaultDrawingAttributes.Color = appData.ForeColor;
		}		

		internal void OnInkProviderPenPressureIgnoredChanged(bool penPressureIgnored)
		{
            this.InkCollector.DefaultDrawingAttributes.IgnorePressure = penPressureIgnored;
		}

		internal void OnInkProviderPenThicknessChanged(int penThickness)
		{
			// Convert from pixels to ink space units
			Point p = new Point(penThickness, 0);
			// The cached Graphics must be released after use. Getting it and not releasing it
			// would tie up the cached object.
			Graphics g = DrawUtility.GetCachedGraphics(this);			
			// DrawingAttributes.Width is in ink space units, so the pixel thickness is converted
			// through the renderer first. Only the X component carries the result.
			this.InkCollector.Renderer.PixelToInkSpace(g, ref p);
			DrawUtility.ReleaseCachedGraphics(g);

            this.InkCollector.DefaultDrawingAttributes.Width = p.X;
		}
		
		#endregion Event Handlers
	}


	public class UltraPenInputPanelUIElement : ControlUIElementBase
	{
		internal UltraPenInputPanelUIElement(UltraPenInputPanelBase penInputPanel, IUltraControl iUltraControl) : base(penInputPanel, iUltraControl)
		{
		}

		#region Overrides

		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				return UIElementBorderStyle.Raised;
			}
		}

		/// <summary>
		/// Each edge is drawn as two one-pixel lines, outer and inner, each with its own colour, to
		/// form the raised look. The right and bottom lines end at Right-1 or Right-2 and Bottom-1
		/// so they stay inside the element rectangle. Each pen is disposed as soon as its line is
		/// drawn.
		/// </summary>
		protected override void DrawBorders(ref UIElementDrawParams drawParams)
		{
			// Draw border
			//
			Rectangle rect = this.Rect;

			// One pixel border - left, outside
			//
			Pen pen = Utilities.CreatePen(PenInputPanelColors.ControlBorderLeftOuter);
			drawParams.Graphics.DrawLine(pen, new Point(rect.Left, rect.Top), new Point(rect.Left, rect.Bottom - 1));
			pen.Dispose();

			// One pixel border - left, inside
			//
			pen = Utilities.CreatePen(PenInputPanelColors.ControlBorderLeftInner);
			drawParams.Graphics.DrawLine(pen, new Point(rect.Left + 1, rect.Top), new Point(rect.Left + 1, rect.Bottom - 1));
			pen.Dispose();

			// One pixel border - top, outside
			//
			pen = Utilities.CreatePen(PenInputPanelColors.ControlBorderTopOuter);
			drawParams.Graphics.DrawLine(pen, new Point(rect.Left, rect.Top), new Point(rect.Right - 1, rect.Top));
			pen.Dispose();

			// One pixel border - top, inside
			//
			pen = Utilities.CreatePen(PenInputPanelColors.ControlBorderTopInner);
			drawParams.Graphics.DrawLine(pen, new Point(rect.Left, rect.Top + 1), new Point(rect.Right - 1, rect.Top + 1));
			pen.Dispose();

			// One pixel border - right, outside
			//
			pen = Utilities.CreatePen(PenInputPanelColors.ControlBorderRightOuter);
			drawParams.Graphics.DrawLine(pen, new Point(rect.Right - 1, rect.Top + 1), new Point(rect.Right - 1, rect.Bottom - 1));
			pen.Dispose();

			// One pixel border - right, inside
			//
			pen = Utilities.CreatePen(PenInputPanelColors.ControlBorderRightInner);
			drawParams.Graphics.DrawLine(pen, new Point(rect.Right - 2, rect.Top + 1), new Point(rect.Right - 2, rect.Bottom - 1));
			pen.Dispose();

			// One pixel border - bottom, outside
			//
			pen = Utilities.CreatePen(PenInputPanelColors.ControlBorderBottomOuter);
			drawParams.Graphics.DrawLine(pen, new Point(rect.Left, rect.Bottom - 1), new Point(rect.Right - 2, rect.Bottom - 1));
			pen.Dispose();

			// One pixel border - bottom, inside
			//
			pen = Utilities.CreatePen(PenInputPanelColors.ControlBorderBottomInner);
			drawParams.Graphics.DrawLine(pen, new Point(rect.Left, rect.Bottom - 2), new Point(rect.Right - 2, rect.Bottom - 2));
			pen.Dispose();

			pen = null;
		}

		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			// The owning control can be missing, for example while the element is detached. In
			// that case the appearance is left to the caller's defaults.
			if (this.UltraPenInputPanel == null)
				return;

			this.UltraPenInputPanel.ResolveControlAppearance(ref appearance, ref requestedProps);
		}

		/// <summary>
		/// Existing child elements are reused and only marked dirty. New ones are made only when
		/// none exists, with fixed positions and sizes taken from the base class constants.
		/// </summary>
		protected override void PositionChildElements()
		{
			// Main area UIElement
			//
			MainAreaUIElement mainAreaUIElement = (MainAreaUIElement)UIElement.ExtractExistingElement(this.ChildElements, typeof(MainAreaUIElement), false);

			if (mainAreaUIElement == null)
			{
				mainAreaUIElement = new MainAreaUIElement(this);
				mainAreaUIElement.Rect = new Rectangle(UltraPenInputPanelBase.MAINAREA_LOCATION, UltraPenInputPanelBase.MAINAREA_SIZE);
				this.ChildElements.Add(mainAreaUIElement);
			}
			else
				mainAreaUIElement.DirtyChildElements();

			
			// Button area UIElement
			//
			ButtonAreaUIElement buttonAreaUIElement = (ButtonAreaUIElement)UIElement.ExtractExistingElement(this.ChildElements, typeof(ButtonAreaUIElement), false);

			if (buttonAreaUIElement == null)
			{
				buttonAreaUIElement = new ButtonAreaUIElement(this);
				buttonAreaUIElement.Rect = new Rectangle(UltraPenInputPanelBase.MAINBUTTONAREA_LOCATION, UltraPenInputPanelBase.MAINBUTTONAREA_SIZE);
				this.ChildElements.Add(buttonAreaUIElement);
			}
			else
				buttonAreaUIElement.DirtyChildElements();
		}

		#endregion Overrides

		#region Properties

		internal UltraPenInputPanelBase UltraPenInputPanel { get { return this.Control as UltraPenInputPanelBase; } }		

		#endregion Properties

	}


	internal class SymbolButtonUIElement : ImageAndTextButtonUIElement
	{
		private System.Windows.Forms.AccessibleObject accessibleObject = null;

		internal SymbolButtonUIElement(UIElement parentElement, string symbolText) : base(parentElement, UIElementButtonType.PushButton)
		{			
			this.Text = symbolText;
			this.Image = null;
			this.UseTextPlacement = true;		
		}

		#region Overrides

		protected override bool ButtonClick()
		{
			this.UltraSymbolPad.ProcessSymbolButtonClick(this.Text);
			return true;
		}
		
		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)			
		{
			// The text is centred only when the caller asked for it and nothing earlier has set
			// it. The flag is then cleared so the base class does not override the centring.
			if ((requestedProps & AppearancePropFlags.TextHAlign) != AppearancePropFlags.Empty && 
				!appearance.HasPropertyBeenSet(AppearancePropFlags.TextHAlign))
			{
				appearance.TextHAlign = HAlign.Center;
				requestedProps = requestedProps & ~AppearancePropFlags.TextHAlign;
			}

			if ((requestedProps & AppearancePropFlags.TextVAlign) != AppearancePropFlags.Empty && 
				!appearance.HasPropertyBeenSet(AppearancePropFlags.TextVAlign))
			{
				appearance.TextVAlign= VAlign.Middle;
				requestedProps = requestedProps & ~AppearancePropFlags.TextVAlign;
			}

			base.InitAppearance(ref appearance, ref requestedProps);
		}

		public override bool IsAccessibleElement
			{
			get
			{
				return true;
			}
		}

		public override System.Windows.Forms.AccessibleObject AccessibilityInstance
		{
			get
			{
				if (this.accessibleObject == null)
				{
					// The accessible object is created once, the first time it is asked for, and
					// cached for the life of the element.
					this.accessibleObject = this.UltraSymbolPad.CreateAccessibilityInstance(this);
				}
				return this.accessibleObject;
			}
		}
	
		#endregion Overrides

		#region Properties

		internal UltraSymbolPad UltraSymbolPad { get { return this.Control as UltraSymbolPad; } }		

		#endregion Properties		
	}


	[ToolboxItem(false)]
	internal partial class UltraSymbolPad : UltraControlBase, Infragistics.Win.IUltraControl, Infragistics.Win.IImageListProvider
	{
		internal UltraSymbolPad(int rowCount, int colCount, string[] symbols)
		{
			this.rowCount = rowCount;
			this.colCount = colCount;
			this.symbols = symbols;
			this.InitSize();
		}

		#region Overrides

		protected override ControlUIElementBase ControlUIElement
		{
			get
			{
				// The UI element is created lazily on first access. Dispose releases it and sets
				// it back to null.
				if (this.controlUIElement == null)
				{
					this.controlUIElement = new UltraSymbolPadUIElement(this);
				}

				return this.controlUIElement;
			}
		}
		
		protected override void Dispose(bool disposing)
		{
			if (disposing && this.controlUIElement != null)
			{
				this.controlUIElement.Dispose();				
				this.controlUIElement = null;
			}
			
			base.Dispose (disposing);
		}
		
		protected override void OnPropertyChanged(PropertyChangedEventArgs e)
		{
			base.OnPropertyChanged(e);

			PropertyIds propId = (PropertyIds)e.ChangeInfo.PropId;

			switch(propId)
			{
				case PropertyIds.Appearance:
				{
					if (this.ControlUIElement != null)
					{
						// A change to the Appearance property makes the whole element tree
						// rebuild, so the new colours reach every button.
						this.ControlUIElement.DirtyChildElements(true);
					}

					return;
				}

			}
		}

		protected override System.Windows.Forms.AccessibleObject CreateAccessibilityInstance()
		{
			return new UltraSymbolPadAccessibleObject(this);
		}

		protected internal virtual System.Windows.Forms.AccessibleObject CreateAccessibilityInstance(UIElement element)
		{
			if (element is SymbolButtonUIElement)
			{
				SymbolButtonUIElement element_ = element as SymbolButtonUIElement;
				return new ButtonUIElementBase.ButtonElementAccessibleObject(element_, element_.Text).AccessibleObject;
			}
			else
			{
				return new UIElementAccessibleObject(element).AccessibleObject;			
			}
		}
			

		#endregion Overrides

		#region Event Handlers		

		protected void OnSubObjectPropChanged(Infragistics.Shared.PropChangeInfo propChangeInfo)
		{
			// Changes are forwarded only after the handle exists, and only when they come from
			// this pad's own root appearance. Changes in the shared Appearances collection or in
			// other appearances are ignored here.
			if (this.Created && this.HasAppearance && 
				propChangeInfo.Source == this.appearanceHolder.RootAppearance )
			{
				this.NotifyPropChange(PropertyIds.Appearance, propChangeInfo);
				this.ControlUIElement.DirtyChildElements();
			}
		}

		#endregion Event Handlers

		#region Properties

		#region SubObjectPropChangedHandler

		protected Infragistics.Shared.SubObjectPropChangeEventHandler SubObjectPropChangeHandler 
		{
			get 
			{
				if ( this.subObjectPropChangeHandler == null )
					this.subObjectPropChangeHandler = new Infragistics.Shared.SubObjectPropChangeEventHandler( this.OnSubObjectPropChanged );
				return this.subObjectPropChangeHandler;
			}
		}

		#endregion SubObjectPropChangedHandler

		#region Appearance

		/// <summary>
		/// Provides access to the object's Appearance.</summary>
		/// <remarks>
		/// <p class="body">The <b>Appearance</b> represents the appearance attributes (e.g. color, image, etc )
		/// that determine how the object will look.</p>		
		/// <p class="body">Regardless of whether a reference to an instance of AppearanceBase has been explicitly assigned, or if the object "owns" its own instance, it is always returned as a valid reference by the Appearance property.</p>
		/// <p class="body"><see cref="AppearancesCollection"/>.
		/// <br><see cref="HasAppearance"/>; <see cref="ShouldSerializeAppearance"/>; <see cref="ResetAppearance"/></br>
		/// </p>
		/// </remarks>
		[ LocalizedDescription( "LD_UltraSymbolPad_P_Appearance" ) ]
		[ LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Visible ) ]
		internal AppearanceBase Appearance 
		{
			get 
			{	
				// Create the appearance holder only when it's needed.
				//
				if ( null == this.appearanceHolder )
				{
					this.appearanceHolder = new AppearanceHolder();

					// hookup the notifications
					//
					this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;				
				}

				// set the Collection in case this object was created 
				// from the collection
				this.appearanceHolder.Collection = this.Appearances;
				return this.appearanceHolder.Appearance; 
			}

			set 
			{
				// A set is skipped only when the same appearance is already held. Setting it again
				// would raise a redundant change notification.
				if ( null == this.appearanceHolder 
					|| !this.appearanceHolder.HasAppearance
					|| value != this.appearanceHolder.Appearance )
				{
					// Create the appearance holder only when it's needed.
					//
					if ( null == this.appearanceHolder )
					{
						this.appearanceHolder = new AppearanceHolder();

						this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;				
					}
				
					// set the Collection in case this object was created 
					// from the collection
					this.appearanceHolder.Collection = this.Appearances;
					this.appearanceHolder.Appearance = value;
					this.NotifyPropChange( PropertyIds.Appearance  );
				}
			}
		}

		/// <summary>
		/// Determines whether the Appearance property has been set.
		/// </summary>
		/// <remarks>
		/// <p class="body">The Appearance property is used to determine what attributes (e.g. color, font, etc.) will be applied to the associated element and can be set to a reference to a AppearanceBase instance.</p>
		/// <p class="body">Once the property has been set, the HasAppearance property will return true until the <see cref="ResetAppearance"/> method is called.</p>
		/// <p class="body"><b>Note:</b> The <see cref="Appearance"/> property is always returned as a valid reference, regardless of whether the <b>Appearance</b> property has been set.</p>
		/// <seealso cref="Appearance"/>
		/// <seealso cref="ResetAppearance"/>
		/// <seealso cref="ShouldSerializeAppearance"/>
		/// </remarks>
		[ Browsable( false ) ]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		internal bool HasAppearance 
		{
			get 
			{	
				return ( null != this.appearanceHolder
					&& this.appearanceHolder.HasAppearance);
			}
		}

		/// <summary>
		///  Indicates whether the Appearance object's properties have been set
		///  and need to be serialized.
		/// </summary>
		/// <summary>
		/// <p class="body">Indicates whether the <b>Appearance</b> for this object should be serialized by the Visual Studio designer.</p>
		/// <p class="body">This method is used internally by the Visual Studio designer to indicate whether the corresponding property should be serialized in the InitializeComponent method.</p>
		/// </summary>
		/// <returns>True if the corresponding property has been set.</returns>
		/// <seealso cref="Appearance"/>
		/// <seealso cref="ResetAppearance"/>
		/// <seealso cref="HasAppearance"/>
		/// <seealso cref="AppearancesCollection"/>
		/// <seealso cref="AppearancesCollection.ShouldSerialize"/>
		protected internal bool ShouldSerializeAppearance() 
		{
			return ( this.HasAppearance 
				&& this.appearanceHolder.ShouldSerialize() );
		} 

		/// <summary>
		/// Removes the Appearance object.
		/// </summary>
		/// <remarks>
		/// <p class="body">Removes the <see cref="Appearance"/> object and resets the Appearance property to its default value.</p>
		/// <p class="body">This method is used internally by the Visual Studio designer and should not be called directly in code.</p>
		/// </remarks>
		/// <seealso cref="Appearance"/>
		/// <seealso cref="ResetAppearance"/>
		/// <seealso cref="ShouldSerializeAppearance"/>
		/// <seealso cref="AppearancesCollection"/>
		/// <seealso cref="AppearancesCollection.ShouldSerialize"/>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		internal void ResetAppearance() 
		{
			if( this.HasAppearance == false )
				return;

			this.appearanceHolder.Reset();			
			this.NotifyPropChange( PropertyIds.Appearance );
		}

		#endregion Appearance

		#region Appearances Collection

		/// <summary>
		/// A collection of  <see cref="AppearancesCollection"/> appearances.
		/// </summary>
		/// <remarks>
		/// <p class="body">The <b>Appearances</b> collection can be used to store predefined <see cref="AppearanceBase"/> objects that can be shared by various appearance-capable elements.</p>
		/// <p class="body">To create a new AppearanceBase object and add it to the collection, call the <see cref="AppearancesCollection.Add(string)"/> method, passing it the key that you would like to assign to the resulting AppearanceBase object.</p>
		/// <seealso cref="Appearance"/>
		/// </remarks>
		[ LocalizedDescription("LD_UltraSymbolPad_P_Appearances")]
		[ LocalizedCategory("LC_Appearance")]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content)]
		internal AppearancesCollection Appearances
		{
			get
			{
				// Create the appearances collection on demand.
				//
				if ( null == this.appearances )
				{
					this.appearances = new AppearancesCollection( this );

					// hookup the notifications
					//
					this.appearances.SubObjectPropChanged +=  this.SubObjectPropChangeHandler;
				}

				return this.appearances;
			}

			set
			{
				// Assigning the same collection does nothing. Otherwise the handler moves from the
				// old collection to the new one, so an old collection never keeps notifying this
				// pad.
				if ( this.appearances != value )
				{
					// unhook the notifications
					//
					if ( this.appearances !=null )
						this.appearances.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

					// assign the new Appearances
					//
					this.appearances = value;

					// hook up the notifications
					//
					if ( this.appearances != null )
						this.appearances.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
			}
		}

		/// <summary>
		/// Indicates whether the <see cref="Appearances"/> collection object's properties have been set
		/// and need to be serialized.
		/// </summary>
		/// <summary>
		/// <p class="body">This method is used internally by the Visual Studio designer to indicate whether the  <see cref="Appearances"/> collection should be serialized in the InitializeComponent method.</p>
		/// </summary>
		/// <seealso cref="Appearances"/>
		/// <seealso cref="ResetAppearances"/>
		/// <seealso cref="AppearancesCollection"/>
		/// <returns>True if the corresponding property has been set.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected internal bool ShouldSerializeAppearances( )
		{
			if ( this.appearances != null && this.appearances.Count > 0 )
				return true;
			else
				return false;
		}
		
		/// <summary>
		/// Removes the Appearances object.
		/// </summary>
		/// <remarks>
		/// <p class="body">Removes the <see cref="Appearances"/> object and resets the  <see cref="Appearances"/> property to its default value.</p> 
		/// <p class="body">This method is used internally by the Visual Studio designer and should not be called directly in code.</p>
		/// </remarks>
		/// <seealso cref="Appearances"/>
		/// <seealso cref="ShouldSerializeAppearances"/>
		/// <seealso cref="AppearancesCollection"/>
		[EditorBrowsable(EditorBrowsableState.Never)]
		internal virtual void ResetAppearances( )
		{
			// unhook the events
			//
			if ( this.appearances != null )
				this.appearances.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

			// reset the appearance collctoin
			//
			this.appearances = null;
		}

		#endregion Appearances Collection

		internal int ColCount
		{
			get
			{
				return this.colCount;
			}
		}

		internal int RowCount
		{
			get
			{
				return this.rowCount;
			}
		}

		internal string[] Symbols
		{
			get
			{
				return this.symbols;
			}
		}
		
		#endregion Properties

		#region Methods

		// Initializes the size of the panel, assumaing that the button size is already known
		//
		private void InitSize()
		{
			// Width is both borders, both side margins, colCount buttons and one spacing between
			// each pair of buttons. For 3 columns of 20-pixel buttons it is 2*1 + 2*4 + 3*20 + 2*1
			// = 72. ButtonSize must already be known when the constructor calls this.
			int width = (2 * UltraSymbolPad.BORDER_SIZE + 2 * UltraSymbolPad.LEFTRIGHT_MARGIN + this.colCount * this.ButtonSize.Width + (this.colCount - 1) * UltraSymbolPad.INTERBUTTON_SPACING);
			// Height follows the same rule using rowCount and TOPBOTTOM_MARGIN. For 2 rows of
			// 20-pixel buttons it is 2*1 + 2*4 + 2*20 + 1*1 = 51.
			int height = (2 * UltraSymbolPad.BORDER_SIZE + 2 * UltraSymbolPad.TOPBOTTOM_MARGIN + this.rowCount * this.ButtonSize.Height + (this.rowCount - 1) * UltraSymbolPad.INTERBUTTON_SPACING);
			this.Size = new Size(width, height);
		}					

		#endregion Methods

		#region Event Firing Helpers

		internal void ProcessSymbolButtonClick(string symbolText)
		{
			// A click with no subscribers is ignored. No event args are created.
			if (this.symbolButtonClick != null)
			{		
				UltraSymbolPad.SymbolButtonClickEventArgs eventArgs = new UltraSymbolPad.SymbolButtonClickEventArgs(symbolText);
				this.symbolButtonClick(this, eventArgs);
			}
		}

		#endregion Event Firing Helpers

		#region Fields

		private UltraSymbolPadUIElement controlUIElement = null;
		private AppearanceHolder appearanceHolder = null;
		private AppearancesCollection appearances = null;
		
		// Information about the UTSymbolPad
		//
		internal static readonly int BORDER_SIZE = 1;
		internal static readonly int LEFTRIGHT_MARGIN = 4;
		internal static readonly int TOPBOTTOM_MARGIN = 4;
		internal static readonly int INTERNAL_BUTTON_PADDING = 4;	
		internal static readonly int INTERBUTTON_SPACING = 1;	

		private int rowCount = 1;
		private int colCount = 1;
		private string[] symbols;		
		private Size buttonSize = Size.Empty;

		// subObject prop notifications
		//
		private Infragistics.Shared.SubObjectPropChangeEventHandler subObjectPropChangeHandler = null;

		private SymbolButtonClickEventHandler symbolButtonClick;
		
		#endregion Fields

		#region Events

		internal event SymbolButtonClickEventHandler SymbolButtonClick
		{
			// Synchronized add and remove lock on the instance, so subscriptions from several
			// threads do not lose handlers.
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{							
				this.symbolButtonClick += value;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				this.symbolButtonClick -= value;
			}
		}

		internal delegate void SymbolButtonClickEventHandler(object sender, SymbolButtonClickEventArgs e);

		internal class SymbolButtonClickEventArgs : System.EventArgs
		{
			private string symbolText = string.Empty;

			public SymbolButtonClickEventArgs(string symbolText)
			{
				this.symbolText = symbolText;
			}

			public string SymbolText
			{
				get
				{
					return this.symbolText;
				}
			}
		}

		#endregion Events

		#region IImageListProvider

		ImageList IImageListProvider.ImageList
		{
			get
			{
				return null;
			}
		}

		#endregion

		#region UltraSymbolPadAccessibleObject

		internal class UltraSymbolPadAccessibleObject: System.Windows.Forms.Control.ControlAccessibleObject
		{
			UltraSymbolPad symbolPad;

			internal UltraSymbolPadAccessibleObject(UltraSymbolPad symbolPad) : base (symbolPad)
			{
				this.symbolPad = symbolPad;
			}
			public override AccessibleRole Role
			{
				get
				{
                    return AccessibleRole.Grouping;
				}
			}
			public override System.Windows.Forms.AccessibleObject GetChild(int index)
			{
				int childCount = 0;

				// Children are counted in the same way as in GetChildCount, with nulls and
				// non-accessible elements skipped. This keeps an index matched to the element it
				// names.
				foreach (UIElement childElement in symbolPad.ControlUIElement.ChildElements)
				{
					if (childElement==null || !childElement.IsAccessibleElement)
						continue;
					
					if (childCount==index)
					{
						return childElement.AccessibilityInstance;
					}
					childCount++;
				}
				// Indices beyond the accessible button children fall back to the base
				// implementation.
				return base.GetChild (index);
			}
			public override int GetChildCount()
			{
				int childCount = 0;
				foreach (UIElement childElement in symbolPad.ControlUIElement.ChildElements)
				{
					if (childElement==null || !childElement.IsAccessibleElement)
						continue;
					childCount++;
				}
				return childCount;
			}

		}
		#endregion
	}


	internal class UltraSymbolPadUIElement : ControlUIElementBase
	{
		#region Constructor

		internal UltraSymbolPadUIElement(UltraSymbolPad symbolPad) : base(symbolPad, symbolPad)
		{			
		}
		
		#endregion Constructor

		#region Overrides

		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				return UIElementBorderStyle.Solid;
			}
		}

		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			// Custom appearance for the symbol pad
			//
			if ((requestedProps & AppearancePropFlags.BackColor) != AppearancePropFlags.Empty && 
				!appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor))
			{
				// With no set appearance, the pad uses the system window colours, so it follows
				// the user's colour scheme.
				appearance.BackColor = SystemColors.Window;
				requestedProps = requestedProps & ~AppearancePropFlags.BackColor;
			}

			if ((requestedProps & AppearancePropFlags.ForeColor) != AppearancePropFlags.Empty && 
				!appearance.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
			{
				appearance.ForeColor = SystemColors.WindowText;				
				requestedProps = requestedProps & ~AppearancePropFlags.ForeColor;
			}
		}

		protected override void PositionChildElements()
		{
			SymbolButtonUIElement symbolButtonUIElementParent = 
				(SymbolButtonUIElement)UIElement.ExtractExistingElement(this.ChildElements, typeof(SymbolButtonUIElement), false);

			// Buttons are built only once. If any SymbolButtonUIElement already exists, the grid
			// is kept as it is, so a changed Symbols array is not picked up here.
			if (symbolButtonUIElementParent!=null)
				return;

			// Add the buttons to the symbol pad based on the layout
			//
			int leftMargin = UltraSymbolPad.BORDER_SIZE + UltraSymbolPad.LEFTRIGHT_MARGIN;
			int topMargin = UltraSymbolPad.BORDER_SIZE + UltraSymbolPad.TOPBOTTOM_MARGIN;

			int symbolIndex = 0;
			Rectangle buttonRect = new Rectangle(0, 0, 0, 0);

			for (int r = 0; r < this.UltraSymbolPad.RowCount; r++)
			{
				for (int c = 0; c < this.UltraSymbolPad.ColCount; c++)
				{
					// Grid cells after the last symbol get no button and do not advance the
					// position. The rest of that row stays empty.
					if (symbolIndex < this.UltraSymbolPad.Symbols.Length)
					{
						// An empty string reserves a blank cell. No button is made, but the
						// position below still advances so later symbols keep their column.
						if (this.UltraSymbolPad.Symbols[symbolIndex] != string.Empty)
						{
							symbolButtonUIElementParent = new SymbolButtonUIElement(this, this.UltraSymbolPad.Symbols[symbolIndex]);

							buttonRect.X = leftMargin;
							buttonRect.Width = this.UltraSymbolPad.ButtonSize.Width;

							buttonRect.Y = topMargin;
							buttonRect.Height = this.UltraSymbolPad.ButtonSize.Height;

							symbolButtonUIElementParent.Rect = buttonRect;
							this.ChildElements.Add(symbolButtonUIElementParent);
						}

						// For every slot that has a symbol, the cursor moves one button width plus
						// one spacing to the right. The next row starts again at the border plus
						// the side margin.
						leftMargin += this.UltraSymbolPad.ButtonSize.Width + UltraSymbolPad.INTERBUTTON_SPACING;
						symbolIndex++;
					}
				}

				// Reset left margin to start positioning the next row of buttons
				//
				leftMargin = UltraSymbolPad.BORDER_SIZE + UltraSymbolPad.LEFTRIGHT_MARGIN;
				topMargin += this.UltraSymbolPad.ButtonSize.Height + UltraSymbolPad.INTERBUTTON_SPACING;
			}
			
		}
		
		#endregion Overrides
		
		#region Properties

		internal UltraSymbolPad UltraSymbolPad { get { return this.Control as UltraSymbolPad; } }		

		#endregion Properties
		
	}
}
