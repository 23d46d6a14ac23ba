/*
 * Measures the space a pane's caption and its sliding-group button need, from the pane's resolved
 * appearance, image and text. Reading CaptionSize or SlidingGroupSize runs UpdateSizeInformation,
 * which recomputes both measurements on every read and stores them in two SizeInfo fields. Text is
 * measured against whichever control GetAssociatedControl finds. The metrics object subscribes to
 * the pane's property-change and dispose events in its constructor. A property change flags both
 * entries dirty, and disposal detaches both handlers.
 */
namespace Infragistics.Win.UltraWinDock
{
	using System;
	using Infragistics.Win;
	using System.Drawing;
	using System.Windows.Forms;
	using Infragistics.Shared;
	using System.Drawing.Text;
	using System.ComponentModel;

	public abstract partial class DockablePaneBase
	{
		/// <summary>
		/// Support class for efficient metric calculations.
		/// </summary>
		protected internal class PaneMetrics
		{
			#region Private Variables
			/// <summary>
			/// Holds the text, image and total sizes of one measured element, plus a dirty flag.
			/// Because this is a struct, the Update methods can assign its properties in place only
			/// because they go through the fields directly; a local copy would take the writes
			/// instead.
			/// </summary>
			protected struct SizeInfo
			{
				private Size		textSize;
				private Size		imageSize;
				private Size		totalSize;
				private bool		dirty;

				public Size TotalSize	{ get { return this.totalSize; } set { this.totalSize	= value; } }
				public Size TextSize	{ get { return this.textSize;  } set { this.textSize	= value; } }
				public Size ImageSize	{ get { return this.imageSize; } set { this.imageSize	= value; } }
				public bool IsDirty		{ get { return this.dirty;	   } set { this.dirty		= value; } }
			}
			private SizeInfo	captionSizeInfo;
			private SizeInfo	groupSizeInfo;
			#endregion Private Variables
			/// <summary>
			/// Rejects a null pane before subscribing, so the handlers below always have a pane to
			/// detach from later.
			/// </summary>
			public PaneMetrics( DockablePaneBase pane )
			{
				this.pane					= null;
				if ( pane == null )
					throw new ArgumentNullException( SR.GetString("LE_V2_Exception_17") );

				this.pane					= pane;
				this.captionSizeInfo			= new SizeInfo();
				this.groupSizeInfo			= new SizeInfo();

				this.pane.SubObjectDisposed	+= new SubObjectDisposedEventHandler( this.OnSubObjectDisposed );
				this.pane.SubObjectPropChanged += new SubObjectPropChangeEventHandler( this.OnSubObjectPropChange );
			}
			private DockablePaneBase pane					= null;

			#region CaptionSize
			/// <summary>
			/// Recomputes both the caption and sliding-group sizes on each read. When the pane is
			/// disposed or has no manager, the last stored total is returned, which is Size.Empty
			/// if nothing was ever measured.
			/// </summary>
			public Size CaptionSize
			{
				get
				{
					UpdateSizeInformation();
					return this.captionSizeInfo.TotalSize;
				}
			}
			#endregion CaptionSize
			#region SlidingGroupSize
			public Size SlidingGroupSize
			{
				get
				{
					UpdateSizeInformation();
					return this.groupSizeInfo.TotalSize;
				}
			}
			#endregion SlidingGroupSize
			
			#region OnSubObjectDisposed
			/// <summary>
			/// Delegates built from the same target and method compare equal, so these removals
			/// undo the two subscriptions made in the constructor.
			/// </summary>
			private void OnSubObjectDisposed( Infragistics.Shared.SubObjectBase notifier )
			{
				this.pane.SubObjectDisposed	-= new SubObjectDisposedEventHandler( OnSubObjectDisposed );
				this.pane.SubObjectPropChanged -= new Infragistics.Shared.SubObjectPropChangeEventHandler( OnSubObjectPropChange );
			}
			#endregion OnSubObjectDisposed
			#region OnSubObjectPropChange
			/// <summary>
			/// Any property change on the pane flags both measurements as dirty.
			/// </summary>
			private void OnSubObjectPropChange( Infragistics.Shared.PropChangeInfo propChange )
			{
				this.captionSizeInfo.IsDirty	= true;
				this.groupSizeInfo.IsDirty		= true;
			}
			#endregion OnSubObjectPropChange
			#region UpdateSlidingGroupSizeInfo
			private void UpdateSlidingGroupSizeInfo()
			{
				GroupSettingsResolved gsr	= this.pane.ParentGroupSettingsResolved;
				bool isVertical				= this.pane.HasVerticalSlidingGroupButton;
	
				// Resolve Sliding Group Source appearance data.
				AppearanceData	appearance			= new AppearanceData();
				AppearancePropFlags requestedProps	= (AppearancePropFlags)0x3FFFFFFFFL;
				this.pane.SettingsResolved.ResolveSlidingGroupAppearance( ref appearance, ref requestedProps, false, false, false );

				// Resolve the image for the tab header from the source.
				Image image					= appearance.GetImage( this.pane.Manager.ImageList );
				Size imageSize				= ImageAndTextUIElement.CalculateImageSize( image, this.pane.Manager.ScaleImages, this.pane.Manager.ImageSizeCaptionResolved, false );

				// Resolve the text
				string text					= this.pane.Text;
				// A null or empty caption is measured as "Wj" instead, so the text part still has
				// a line height.
				if ( text == null || text.Length == 0 )
					text					= "Wj";

				// Resolve the Font and size
				Control associatedControl	= GetAssociatedControl();
				// Without a control to measure against, the method returns early and the
				// previously stored group sizes stay unchanged.
				if ( associatedControl == null )
					return;

                Size textSize = ImageAndTextUIElement.CalculateTextSize(text, HotkeyPrefix.None, isVertical, associatedControl, ref appearance);

				// Resolve the border style
				UIElementButtonStyle style	= gsr == null ? (UIElementButtonStyle)10 : gsr.SlidingGroupButtonStyle;

				// Compute total required size
                ContentAlignment contentAlign = AppearanceData.ContentAlignmentFromHVAlign(appearance.ImageHAlign, appearance.ImageVAlign);
				Size totalSize				= ImageAndTextUIElement.CalculateButtonImageAndTextSize( imageSize, 
															textSize, 
															Size.Empty, 
															Size.Empty, 
															Size.Empty, 
															isVertical,
															style,
                                                            default( UIElementButtonType ),
															Border3DSide.All,
															contentAlign );

				// Store results
				this.groupSizeInfo.TextSize	= textSize;
				this.groupSizeInfo.ImageSize = imageSize;
				this.groupSizeInfo.TotalSize = totalSize;
			}
			#endregion UpdateSlidingGroupSizeInfo

			#region UpdateCaptionSizeInfo
			private void UpdateCaptionSizeInfo()
			{
				Location captionLocation	= this.pane.CaptionLocation;
				// Captions docked on the left or right are laid out vertically, so text is
				// measured rotated and the width becomes the thickness that matters.
				bool isVertical				= captionLocation == Location.Left || captionLocation == Location.Right ;

				// Resolve Caption appearance data
				AppearanceData	appearance			= new AppearanceData();
				AppearancePropFlags requestedProps	= (AppearancePropFlags)0x3FFFFFFFFL;
				this.pane.SettingsResolved.ResolveCaptionAppearance( ref appearance, ref requestedProps, false, false );

				// Resolve the image for the tab header from the source.
				Image image					= appearance.GetImage( this.pane.Manager.ImageList );
				
				// Resolve the text
				string text					= this.pane.Text;
				if ( text == null || text.Length == 0 )
					text					= "Wj";

				// Resolve the Font and size
				Control associatedControl	= GetAssociatedControl();
				if ( associatedControl == null )
					return;

				Size imageSize				= ImageAndTextUIElement.CalculateImageSize( image, this.pane.Manager.ScaleImages, this.pane.Manager.ImageSizeCaptionResolved, false );

                Size textSize = ImageAndTextUIElement.CalculateTextSize(text, HotkeyPrefix.None, isVertical, associatedControl, ref appearance);

				// Compute total required size
                ContentAlignment contentAlign = AppearanceData.ContentAlignmentFromHVAlign(appearance.ImageHAlign, appearance.ImageVAlign);
				Size totalSize				= ImageAndTextUIElement.CalculateImageAndTextSize( imageSize, textSize, Size.Empty, Size.Empty, Size.Empty, isVertical,
		this.pane.SettingsResolved.BorderStyleCaption,
															Border3DSide.All,
															contentAlign );
				// Per bug, check against the minimum captions size from the manager
				Size captionSize			= null == this.pane.Manager ? UltraDockManager.DefaultImageSizeCaption :this.pane.Manager.ImageSizeCaptionResolved;
				if ( isVertical && totalSize.Width < captionSize.Width )
					totalSize.Width			= captionSize.Width;
				else if ( !isVertical && totalSize.Height < captionSize.Height )
					totalSize.Height		= captionSize.Height;


				// Store results
				this.captionSizeInfo.TextSize = textSize;
				this.captionSizeInfo.ImageSize = imageSize;
				this.captionSizeInfo.TotalSize = totalSize;
			}
			#endregion UpdateCaptionSizeInfo
			#region GetAssociatedControl
			/// <summary>
			/// Searches for a measuring control in order: the pane's containing control, then the
			/// container of its dock area, then the manager's auto-hide control. It returns null
			/// only when there is no manager either.
			/// </summary>
			private Control GetAssociatedControl()
			{
				Control control				= this.pane.ContainingControl;
				if ( null != control )
					return control;

				if ( null != this.pane.DockAreaPane && null != this.pane.DockAreaPane.Container )
					return this.pane.DockAreaPane.Container;

                if (null != this.pane.Manager)
                    return this.pane.Manager.AutoHideControl;

                return null;
			}
			#endregion GetAssociatedControl
			#region UpdateSizeInformation

			/// <summary>
			/// Both measurements are refreshed on every call, whatever the pane's style; the
			/// sliding-group one goes first.
			/// </summary>
			private void UpdateSizeInformation()
			{
				// Nothing to measure once the pane or its manager is gone.
				if ( null == this.pane || ((DisposableObject)this.pane).Disposed || null == this.pane.Manager )
					return;
				
				// Update sliding group sizing
				UpdateSlidingGroupSizeInfo();

				// Update caption sizing
				UpdateCaptionSizeInfo();
			}
			#endregion UpdateSizeInformation
		}
	}
}
