#region Using directives
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Reflection;
using System.IO;

using Infragistics.Shared;
#endregion //Using directives

namespace Infragistics.Win.UltraWinDock.Design
{
	/// <summary>
	/// A Property Page for modifying the settings of UltraDockManager objects.
	/// </summary>
    public class DockablePanesPropertyPage : UltraPropertyPageBase
    {
		#region Private Instance Variables

		/// <summary>
		/// The internal PropertyGrid that allows access to all the general settings of the UltraDockManager.
		/// </summary>
		private UltraPropPagePropertyGrid propertyGridMain;
		
		/// <summary>
		/// An ImageList containing the docking pane type and window type images.
		/// </summary>
		private ImageList imageListImages;
		
		/// <summary>
		/// A splitter used to allow the user to resize the left and right sides of this property page.
		/// </summary>
		private System.Windows.Forms.Splitter splitterVertical;

		/// <summary>
		/// A Panel containing the non-PropertyGrid elements on the left side of the property page, including
		/// the TreeView controls for displaying the internal structure of the UltraDockManager object.
		/// </summary>
		private System.Windows.Forms.Panel panelMain;
		
		/// <summary>
		/// A splitter for determining the percentage of total space occupied by the docked and undocked TreeView controls.
		/// </summary>
		private System.Windows.Forms.Splitter splitterHorizontal;

		/// <summary>
		/// The index into the image list where the DockingPane type images start.
		/// </summary>
		private int PaneTypeImageStartIndex;

		/// <summary>
		/// The index into the image list where the DockingPane type images end.
		/// </summary>
		private int PaneTypeImageEndIndex;

		/// <summary>
		/// The index into the image list where the window type images start.
		/// </summary>
		private int WindowTypeImageStartIndex;

		/// <summary>
		/// The index into the image list where the window type images end.
		/// </summary>
		private int WindowTypeImageEndIndex;

		/// <summary>
		/// The width, in pixels, of a segment of the image list which pertains to a single window type.
		/// </summary>
		private int WindowTypeSegmentSize;

		/// <summary>
		/// The index into the image list where the dithered DockingPane type images start.
		/// </summary>
		private int DitheredPaneTypeImageStartIndex;

		/// <summary>
		/// The index into the image list where the dithered DockingPane type images end.
		/// </summary>
		private int DitheredPaneTypeImageEndIndex;

		/// <summary>
		/// The index into the image list where the dithered window type images start.
		/// </summary>
		private int DitheredWindowTypeImageStartIndex;

		/// <summary>
		/// The index into the image list where the dithered window type images end.
		/// </summary>
		private int DitheredWindowTypeImageEndIndex;

		/// <summary>
		/// A Panel container which hold the elements of the top half of the left side of the property page; that is,
		/// the TreeView control containing a trace of the docked UltraDockManager structure, its banner label, and the
		/// splitter used to resize it.
		/// </summary>
		private System.Windows.Forms.Panel panelDocked;

		/// <summary>
		/// A Panel container which houses the elements of the bottom half of the left side of the property page; that is,
		/// the TreeView control containing a trace of the undocked UltraDockManager structure, its banner label, and the
		/// spliter used to resize it.
		/// </summary>
		private System.Windows.Forms.Panel panelUndocked;

		/// <summary>
		/// A banner label identifying the undocked controls TreeView control.
		/// </summary>
		private System.Windows.Forms.Label labelUndocked;

		/// <summary>
		/// A TreeView control displaying the nodes indicating controls with UltraDockManager which are not currently associated with a DockingPane.
		/// </summary>
		private System.Windows.Forms.TreeView treeViewUndocked;
		
		/// <summary>
		/// A banner label identifying the docked panes TreeView control.
		/// </summary>
		private System.Windows.Forms.Label labelDocked;

		/// <summary>
		/// A TreeView used to displays the nodes identifying the docked DockingPanes of the target UltraDockManager.
		/// </summary>
		private System.Windows.Forms.TreeView treeViewDockedPanes;
		
		/// <summary>
		/// A Panel container which holds the floating panes TreeView control and its banner label.
		/// </summary>
		private System.Windows.Forms.Panel panelFloating;

		/// <summary>
		/// A banner label identifying the floating panes TreeView control.
		/// </summary>
		private System.Windows.Forms.Label labelFloating;

		/// <summary>
		/// A TreeView used to displays the nodes identifying the floating DockingPanes of the target UltraDockManager.
		/// </summary>
		private System.Windows.Forms.TreeView treeViewFloatingPanes;

		/// <summary>
		/// A ToolTip control use to display explanatory information for UI elements.
		/// </summary>
		private System.Windows.Forms.ToolTip toolTipPropPage;
		private System.Windows.Forms.Splitter splitter1;
		private System.ComponentModel.IContainer components;

		/// <summary>
		/// Private local variable used to store the UltraDockManager instance which is the target of this editor.
		/// </summary>
		private UltraDockManager manager = null;

		/// <summary>
		/// a private Hashtable that holds all unique types of controls that we encounter
		/// in GetControlImageIndex.
		/// </summary>
		Hashtable controlImageCollection = new Hashtable(4);
		Hashtable ditheredControlImageCollection = new Hashtable(4);

		/// <summary>
		/// private member variable to hold the UltraDockManager that this property page is hooked up to
		/// </summary>
		UltraDockManager hookedManager;

		#endregion //Private Instance Variables

		#region Private Enumerations

		/// <summary>
		/// An enumeration of the images used to represent various DockingPanes.
		/// </summary>
		/// <remarks>
		/// The values of this enumeration correspond to the initial or default image
		/// associated with a pane. Dithered versions of the image associated with
		/// each pane are also available.
		/// </remarks>
		private enum PaneTypeImage : int
		{
			DockableWindow	= 0,
			HorizontalSplit	= 1,
			VerticalSplit	= 2,
			TabGroup		= 3,
			SlidingGroup	= 4,
			TaskPane		= 5,
		}
			
		/// <summary>
		/// An enumeration of the images used to represent various DockingPanes.
		/// </summary>
		/// <remarks>
		/// The values of this enumeration correspond to the initial or default image
		/// associated with a pane. Dithered versions of the image associated with
		/// each pane are also available.
		/// </remarks>
		private enum WindowTypeImage : int
		{
			Left		= 0,
			Right		= 1,
			Bottom		= 2,
			Top			= 3,
			Floating	= 4,
		}
	

		/// <summary>
		/// An enumeration of the image segments used to locate individual images in the image list.
		/// </summary>
		/// <remarks>
		/// The values of this enumeration correspond to the base image for each group of image, where
		/// an individual image is identified by adding a WindowTypeImage enumerator to the base image.
		/// Dithered versions of the image associated with each pane are also available.
		/// </remarks>
		private enum WindowTypeImageSegment : int
		{
			Horizontal		= 0,
			Vertical		= 1,
			SlidingGroup	= 2,
			TabGroup		= 3,
			TaskPane		= 4,
			Unspecified		= 5,
		}

		#endregion //Private Enumerations

		#region Infragistics Component Designer generated code
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.splitterVertical = new System.Windows.Forms.Splitter();
			this.propertyGridMain = new Infragistics.Shared.UltraPropPagePropertyGrid();
			this.imageListImages = new System.Windows.Forms.ImageList(this.components);
			this.panelMain = new System.Windows.Forms.Panel();
			this.splitter1 = new System.Windows.Forms.Splitter();
			this.panelFloating = new System.Windows.Forms.Panel();
			this.treeViewFloatingPanes = new System.Windows.Forms.TreeView();
			this.labelFloating = new System.Windows.Forms.Label();
			this.panelDocked = new System.Windows.Forms.Panel();
			this.treeViewDockedPanes = new System.Windows.Forms.TreeView();
			this.labelDocked = new System.Windows.Forms.Label();
			this.splitterHorizontal = new System.Windows.Forms.Splitter();
			this.panelUndocked = new System.Windows.Forms.Panel();
			this.treeViewUndocked = new System.Windows.Forms.TreeView();
			this.labelUndocked = new System.Windows.Forms.Label();
			this.toolTipPropPage = new System.Windows.Forms.ToolTip(this.components);
			this.panelMain.SuspendLayout();
			this.panelFloating.SuspendLayout();
			this.panelDocked.SuspendLayout();
			this.panelUndocked.SuspendLayout();
			this.SuspendLayout();
			// 
			// splitterVertical
			// 
			this.splitterVertical.Location = new System.Drawing.Point(296, 0);
			this.splitterVertical.Name = "splitterVertical";
			this.splitterVertical.Size = new System.Drawing.Size(6, 296);
			this.splitterVertical.TabIndex = 1;
			this.splitterVertical.TabStop = false;
			// 
			// propertyGridMain
			// 
			this.propertyGridMain.CommandsVisibleIfAvailable = true;
			this.propertyGridMain.Dock = System.Windows.Forms.DockStyle.Fill;
			this.propertyGridMain.LargeButtons = false;
			this.propertyGridMain.LineColor = System.Drawing.SystemColors.ScrollBar;
			this.propertyGridMain.Location = new System.Drawing.Point(302, 0);
			this.propertyGridMain.Name = "propertyGridMain";
			this.propertyGridMain.Size = new System.Drawing.Size(154, 296);
			this.propertyGridMain.TabIndex = 2;
			this.propertyGridMain.Text = "propertyGrid1";
			this.propertyGridMain.ViewBackColor = System.Drawing.SystemColors.Window;
			this.propertyGridMain.ViewForeColor = System.Drawing.SystemColors.WindowText;
			// 
			// imageListImages
			// 
			this.imageListImages.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
			this.imageListImages.ImageSize = new System.Drawing.Size(16, 16);
			this.imageListImages.TransparentColor = System.Drawing.Color.Transparent;
			// 
			// panelMain
			// 
			this.panelMain.Controls.AddRange(new System.Windows.Forms.Control[] {
																					this.panelDocked,
																					this.splitter1,
																					this.panelFloating,
																					this.splitterHorizontal,
																					this.panelUndocked});
			this.panelMain.Dock = System.Windows.Forms.DockStyle.Left;
			this.panelMain.Name = "panelMain";
			this.panelMain.Size = new System.Drawing.Size(296, 296);
			this.panelMain.TabIndex = 3;
			// 
			// splitter1
			// 
			this.splitter1.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.splitter1.Location = new System.Drawing.Point(0, 132);
			this.splitter1.Name = "splitter1";
			this.splitter1.Size = new System.Drawing.Size(296, 6);
			this.splitter1.TabIndex = 7;
			this.splitter1.TabStop = false;
			// 
			// panelFloating
			// 
			this.panelFloating.Controls.AddRange(new System.Windows.Forms.Control[] {
																						this.treeViewFloatingPanes,
																						this.labelFloating});
			this.panelFloating.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.panelFloating.Location = new System.Drawing.Point(0, 138);
			this.panelFloating.Name = "panelFloating";
			this.panelFloating.Size = new System.Drawing.Size(296, 120);
			this.panelFloating.TabIndex = 6;
			// 
			// treeViewFloatingPanes
			// 
			this.treeViewFloatingPanes.Dock = System.Windows.Forms.DockStyle.Fill;
			this.treeViewFloatingPanes.ImageList = this.imageListImages;
			this.treeViewFloatingPanes.Location = new System.Drawing.Point(0, 16);
			this.treeViewFloatingPanes.Name = "treeViewFloatingPanes";
			this.treeViewFloatingPanes.Size = new System.Drawing.Size(296, 104);
			this.treeViewFloatingPanes.TabIndex = 14;
			this.treeViewFloatingPanes.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.OnSelectTreeNode);
			this.treeViewFloatingPanes.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(this.OnDragTreeNode);
			// 
			// labelFloating
			// 
			this.labelFloating.BackColor = System.Drawing.SystemColors.ControlDarkDark;
			this.labelFloating.Dock = System.Windows.Forms.DockStyle.Top;
			this.labelFloating.ForeColor = System.Drawing.SystemColors.ControlLightLight;
			this.labelFloating.Name = "labelFloating";
			this.labelFloating.Size = new System.Drawing.Size(296, 16);
			this.labelFloating.TabIndex = 13;
			this.labelFloating.Text = "Floating Panes:";
			this.toolTipPropPage.SetToolTip(this.labelFloating, "Displays the floating dock area panes.");
			// 
			// panelDocked
			// 
			this.panelDocked.Controls.AddRange(new System.Windows.Forms.Control[] {
																					  this.treeViewDockedPanes,
																					  this.labelDocked});
			this.panelDocked.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelDocked.Name = "panelDocked";
			this.panelDocked.Size = new System.Drawing.Size(296, 132);
			this.panelDocked.TabIndex = 4;
			// 
			// treeViewDockedPanes
			// 
			this.treeViewDockedPanes.Dock = System.Windows.Forms.DockStyle.Fill;
			this.treeViewDockedPanes.ImageList = this.imageListImages;
			this.treeViewDockedPanes.Location = new System.Drawing.Point(0, 16);
			this.treeViewDockedPanes.Name = "treeViewDockedPanes";
			this.treeViewDockedPanes.Size = new System.Drawing.Size(296, 116);
			this.treeViewDockedPanes.TabIndex = 14;
			this.treeViewDockedPanes.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.OnSelectTreeNode);
			this.treeViewDockedPanes.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(this.OnDragTreeNode);
			// 
			// labelDocked
			// 
			this.labelDocked.BackColor = System.Drawing.SystemColors.ControlDarkDark;
			this.labelDocked.Dock = System.Windows.Forms.DockStyle.Top;
			this.labelDocked.ForeColor = System.Drawing.SystemColors.ControlLightLight;
			this.labelDocked.Name = "labelDocked";
			this.labelDocked.Size = new System.Drawing.Size(296, 16);
			this.labelDocked.TabIndex = 13;
			this.labelDocked.Text = "Docked Panes:";
			this.toolTipPropPage.SetToolTip(this.labelDocked, "Displays the docked DockAreaPanes.");
			// 
			// splitterHorizontal
			// 
			this.splitterHorizontal.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.splitterHorizontal.Location = new System.Drawing.Point(0, 258);
			this.splitterHorizontal.Name = "splitterHorizontal";
			this.splitterHorizontal.Size = new System.Drawing.Size(296, 6);
			this.splitterHorizontal.TabIndex = 3;
			this.splitterHorizontal.TabStop = false;
			this.splitterHorizontal.Visible = false;
			// 
			// panelUndocked
			// 
			this.panelUndocked.Controls.AddRange(new System.Windows.Forms.Control[] {
																						this.treeViewUndocked,
																						this.labelUndocked});
			this.panelUndocked.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.panelUndocked.Location = new System.Drawing.Point(0, 264);
			this.panelUndocked.Name = "panelUndocked";
			this.panelUndocked.Size = new System.Drawing.Size(296, 32);
			this.panelUndocked.TabIndex = 5;
			this.panelUndocked.Visible = false;
			// 
			// treeViewUndocked
			// 
			this.treeViewUndocked.Dock = System.Windows.Forms.DockStyle.Fill;
			this.treeViewUndocked.ImageList = this.imageListImages;
			this.treeViewUndocked.Location = new System.Drawing.Point(0, 16);
			this.treeViewUndocked.Name = "treeViewUndocked";
			this.treeViewUndocked.Size = new System.Drawing.Size(296, 16);
			this.treeViewUndocked.TabIndex = 2;
			this.treeViewUndocked.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.OnSelectTreeNode);
			this.treeViewUndocked.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(this.OnDragTreeNode);
			// 
			// labelUndocked
			// 
			this.labelUndocked.BackColor = System.Drawing.SystemColors.ControlDarkDark;
			this.labelUndocked.Dock = System.Windows.Forms.DockStyle.Top;
			this.labelUndocked.ForeColor = System.Drawing.SystemColors.ControlLightLight;
			this.labelUndocked.Name = "labelUndocked";
			this.labelUndocked.Size = new System.Drawing.Size(296, 16);
			this.labelUndocked.TabIndex = 13;
			this.labelUndocked.Text = "Undocked Controls";
			this.toolTipPropPage.SetToolTip(this.labelUndocked, "Displays the controls which are not currently associated with a dockable control " +
				"pane.");
			// 
			// DockablePanesPropertyPage
			// 
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.propertyGridMain,
																		  this.splitterVertical,
																		  this.panelMain});
			this.Name = "DockablePanesPropertyPage";
			this.Size = new System.Drawing.Size(456, 296);
			this.panelMain.ResumeLayout(false);
			this.panelFloating.ResumeLayout(false);
			this.panelDocked.ResumeLayout(false);
			this.panelUndocked.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		
		#region Dispose

		/// <summary>
		/// Performs application-defined tasks associated with freeing, releasing, or resetting unmanaged resources.
		/// </summary>
		/// <param name="disposing"></param>
        protected override void Dispose( bool disposing ) 
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}

				this.imageListImages.Dispose();
			}

			base.Dispose( disposing );
		}

		#endregion //Dispose

		#endregion Infragistics Component Designer generated code

		#region Loading Resources

		/// <summary>
		/// Loads the WindowType and PaneType images into the ImageList. 
		/// </summary>
		/// <param name="dithered">A boolean flag indicating if the images being loaded should be dithered.</param>
		/// <remarks>
		/// WindowType and PaneType images can be added in two contexts: dithered and non-dithered.
		/// Dithered images are used when the same particular window can have two different representations.
		/// For example, floating windows can be represented as docked or floating. When diplaying the images
		/// corresponding to the state that is "not in use", the dithered form is used. This method loads
		/// images for both contexts, creating the dithered form by combining the original with a hatch pattern.
		/// </remarks>
		private void LoadResourceImages(bool dithered)
		{
			if (dithered)
			{
				// These start and end indices bracket the images of one strip, so that later
				// lookups can offset into it.
				DitheredPaneTypeImageStartIndex = this.imageListImages.Images.Count;
			}
			else
			{
				PaneTypeImageStartIndex = this.imageListImages.Images.Count;
			}

			// Add the docking pane type icons to the image list
			Image imageTemp = GetImage("PaneType.bmp");

			if (dithered)
			{
				// The hatch is drawn on a copy, so the loaded image is left unchanged. The
				// Percent50 hatch leaves every other pixel as it was and paints the rest in the
				// window colour, which makes the icon look greyed.
				Bitmap tempBitmap = new Bitmap(imageTemp);
				Graphics g = Graphics.FromImage(tempBitmap);
				Brush brush = new HatchBrush(HatchStyle.Percent50, Color.Transparent, SystemColors.Window);
				g.FillRectangle(brush, 0, 0, imageTemp.Width, imageTemp.Height);
				g.Dispose();
				brush.Dispose();
				// AddStrip splits the bitmap into 16-pixel-wide images, so the strip width must be
				// a multiple of 16.
				this.imageListImages.Images.AddStrip(tempBitmap);
			}
			else
			{
			    this.imageListImages.Images.AddStrip(imageTemp);
			}

			if (dithered)
			{
				DitheredPaneTypeImageEndIndex = this.imageListImages.Images.Count - 1;
			}
			else
			{
				PaneTypeImageEndIndex = this.imageListImages.Images.Count - 1;
			}

			// Add the window type icons to the image list
			if (dithered)
			{
				DitheredWindowTypeImageStartIndex = this.imageListImages.Images.Count;
			}
			else
			{
				WindowTypeImageStartIndex = this.imageListImages.Images.Count;
			}
			imageTemp = GetImage("WindowType.bmp");
			if (dithered)
			{
				Bitmap tempBitmap = new Bitmap(imageTemp);
				Graphics g = Graphics.FromImage(tempBitmap);
				Brush brush = new HatchBrush(HatchStyle.Percent50, Color.Transparent, SystemColors.Window);
				g.FillRectangle(brush, 0, 0, imageTemp.Width, imageTemp.Height);
				g.Dispose();
				brush.Dispose();
				this.imageListImages.Images.AddStrip(tempBitmap);
			}
			else
			{
				this.imageListImages.Images.AddStrip(imageTemp);
			}

			if (dithered)
			{
				DitheredWindowTypeImageEndIndex = this.imageListImages.Images.Count;
			}
			else
			{
				WindowTypeImageEndIndex = this.imageListImages.Images.Count - 1;
			}
		}
		#endregion // Loading Resources

		#region Constructor

		/// <summary>
		/// Creates a new instance of the DockablePanesPropertyPage.
		/// </summary>
        public DockablePanesPropertyPage()
        {
            InitializeComponent();
			// ImageSize must be set before any AddStrip call, because AddStrip cuts the strip into
			// images of this width. Magenta pixels in the bitmaps are drawn as transparent.
			imageListImages.ImageSize = new Size(16,16);
			imageListImages.TransparentColor = Color.Magenta;
			treeViewDockedPanes.ImageList = imageListImages;
			treeViewFloatingPanes.ImageList = imageListImages;
			treeViewUndocked.ImageList = imageListImages;

			// Add a blank image for controls without a ToolboxBitmapAttribute
			Bitmap blankImage = new Bitmap(16,16);
			// The blank image must be added first so that it sits at index 0. GetControlImageIndex
			// returns 0 for a control type with no toolbox bitmap, and every start index recorded
			// by LoadResourceImages falls after this entry.
			imageListImages.Images.Add(blankImage);

			// The plain strips are loaded before the dithered ones, so the dithered start indices
			// always come after the plain end indices. Each start index is read from Images.Count
			// at the moment of loading, so the code keeps working if the load order changes.
			LoadResourceImages(false);
			LoadResourceImages(true);
			// Each style segment of the window type strip holds one image per WindowTypeImage
			// value, which is five: Left, Right, Bottom, Top and Floating. GetDockAreaImageIndex
			// computes start + segment size * segment + location. For example, a TabGroup area
			// docked at the top gives start + 5 * 3 + 3 = start + 18.
			WindowTypeSegmentSize = Enum.GetValues(typeof(WindowTypeImage)).Length;

			this.propertyGridMain.CommandsVisibleIfAvailable = false;
			this.treeViewDockedPanes.HideSelection = false;
			this.treeViewFloatingPanes.HideSelection = false;
			this.treeViewUndocked.HideSelection = false;

			// Set the localized text for our property page from the SR string resource.
			InitializeLocalizedCaptions();
        }

		private void InitializeLocalizedCaptions()
		{			
			this.labelDocked.Text					= Shared.SR.GetString("PanePropPageDockedPanesText");
			toolTipPropPage.SetToolTip(this.labelDocked, Shared.SR.GetString("PanePropPageDockedPanesToolTip"));

			this.labelFloating.Text					= Shared.SR.GetString("PanePropPageFloatingPanesText");
			toolTipPropPage.SetToolTip(this.labelFloating, Shared.SR.GetString("PanePropPageFloatingPanesToolTip"));

			this.labelUndocked.Text					= Shared.SR.GetString("PanePropPageUndockedPanesText");
			toolTipPropPage.SetToolTip(this.labelUndocked, Shared.SR.GetString("PanePropPageUndockedPanesTooltip"));
		}

		#endregion // Constructor

		#region GetImage

		/// <summary>
		/// Loads the image with the specified resource name.
		/// </summary>
		/// <param name="resourceName">The resource name of the image being retrieved. This name is relative to the UltraDockManager type.</param>
		/// <returns></returns>
		private Image GetImage(string resourceName)
		{			
			// Get the stream
			Stream str = typeof(UltraDockManager).Module.Assembly.GetManifestResourceStream(typeof(UltraDockManager), resourceName);
			Image img = Image.FromStream(str);
			return img; 
		}
		#endregion // GetImage

		#region InitializeControl
		
		/// <summary>
		/// Called by the hosting ComponentEditorPageSite to initialize the editor.
		/// </summary>
		/// <param name="baseObject"></param>
		public override void InitializeControl(object baseObject)
		{								
			// Only an UltraDockManager can be edited on this page. Any other object is rejected
			// before any state changes.
			if (!(baseObject is UltraDockManager))
				throw new NotSupportedException(Shared.SR.GetString("LE_V2_Exception_0"));			

			this.manager = (UltraDockManager) baseObject;

			this.propertyGridMain.Initialize(this.manager);
			// The docked tree and the floating tree are filled from the same DockAreas collection.
			// Only the state filter differs.
			this.PopulateDockedNodes(true, treeViewDockedPanes);
			this.PopulateDockedNodes(false, treeViewFloatingPanes);

			StoreCurrentState();	
			this.HookPropertyChanged();
		}
		#endregion // InitializeControl

		#region PopulateDockedNodes
		/// <summary>
		/// Populate specific docked or floating nodes in a specified tree, starting with the root DockAreaPane instances and iterating down.
		/// </summary>
		/// <param name="docked">A boolean flag indicating if the tree being populated is docked or floating.</param>
		/// <param name="tree">The TreeView control which indicates the tree being populate. Based on the TreeView placement in the property page, the value will be either DockedNodes or FloatingNodes.</param>
		private void PopulateDockedNodes(bool docked, TreeView tree)
		{
			// Populate the top level nodes.  The add pane node will recursively add the pane sub-node.
			tree.Nodes.Clear();
			foreach (DockAreaPane dap in this.manager.DockAreas)
				if (((docked && dap.DockedState != DockedState.Floating) ||
					(!docked && dap.DockedState != DockedState.Docked)))
					AddPaneNode(tree.Nodes, dap, true, false);		
		}
		
		/// <summary>
		/// Populate the dock area panes in the specified tree, starting with the root DockAreaPane instances and iterating down.
		/// </summary>
		/// <param name="tree">The TreeView control which indicates the tree being populate. Based on the TreeView placement in the property page, the value will be either DockedNodes or FloatingNodes.</param>
		private void PopulateDockedNodes(TreeView tree)
		{
			tree.Nodes.Clear();
			foreach (DockAreaPane dap in this.manager.DockAreas)
				AddPaneNode(tree.Nodes, dap, false, false);		
			tree.ExpandAll();
		}
		#endregion // PopulateDockedNodes

		#region GetPaneImageIndex

		/// <summary>
		/// Get the index of the image associated with a specified DockingPane.
		/// </summary>
		/// <param name="pane">A DockingPane for which the image index will be retrieved.</param>
		/// <param name="dithered">A boolean flag indicating if the image to be retrieved is dithered or not.</param>
		/// <returns>The index in the images array of the appropriate image.</returns>
		private int GetPaneImageIndex(DockablePaneBase pane, bool dithered)
		{
			if (pane is DockAreaPane)
			{
				DockAreaPane dockAreaPane = (DockAreaPane)pane;
				return GetDockAreaImageIndex(dockAreaPane.DockedLocation, dockAreaPane.ChildPaneStyle, dithered);
			}

			if (pane is DockableGroupPane)
			{
				ChildPaneStyle childPaneStyle = ((DockableGroupPane)pane).ChildPaneStyle;
				// The offsets follow PaneTypeImage: 0 is DockableWindow, which is also used for a
				// style not listed and for any non-group pane such as a control pane.
				int index = dithered ? DitheredPaneTypeImageStartIndex : PaneTypeImageStartIndex;
				
				switch (childPaneStyle)
				{
					case ChildPaneStyle.HorizontalSplit:
						index += 1;
						break;

					case ChildPaneStyle.VerticalSplit:
						index += 2;
						break;

					case ChildPaneStyle.TabGroup:
						index += 3;
						break;

					case ChildPaneStyle.SlidingGroup:
						index += 4;
						break;
				}

				return index;
			}

			// Panes that are neither area panes nor group panes get the DockableWindow image, at
			// offset 0 of the pane type strip.
			return dithered ? DitheredPaneTypeImageStartIndex : PaneTypeImageStartIndex;
		}

		/// <summary>
		/// Returns the index of the image in the image list associated with a specified DockingPane location and child style.
		/// </summary>
		/// <param name="location">The DockedLocation enumeration indicating the location of the window.</param>
		/// <param name="style">The ChildPaneStyle enumeration indicating the style of the DockingPane.</param>
		/// <param name="dithered">A boolean flag indicating if the image to be retrieved is dithered or not.</param>
		/// <returns>The index in the image list array of the appropriate image.</returns>
		private int GetDockAreaImageIndex(DockedLocation location, ChildPaneStyle style, bool dithered)
		{
			// When the style matches none of the cases below, no segment offset is added and the
			// Horizontal segment is used.
			int windowTypeImageIndex = dithered ? DitheredWindowTypeImageStartIndex : WindowTypeImageStartIndex;

			switch (style)
			{
				case ChildPaneStyle.HorizontalSplit:
					windowTypeImageIndex += (WindowTypeSegmentSize * (int)WindowTypeImageSegment.Horizontal);
					break;
				
				case ChildPaneStyle.VerticalSplit:
					windowTypeImageIndex += (WindowTypeSegmentSize * (int)WindowTypeImageSegment.Vertical);
					break;

				case ChildPaneStyle.TabGroup:
					windowTypeImageIndex += (WindowTypeSegmentSize * (int)WindowTypeImageSegment.TabGroup);
					break;

				case ChildPaneStyle.SlidingGroup:
					windowTypeImageIndex += (WindowTypeSegmentSize * (int)WindowTypeImageSegment.SlidingGroup);
					break;
			}

			// A location that matches none of the cases adds nothing, which gives the Left image
			// of the segment.
			switch (location)
			{
				case DockedLocation.DockedLeft:
					windowTypeImageIndex += (int)WindowTypeImage.Left;
					break;

				case DockedLocation.DockedRight:
					windowTypeImageIndex += (int)WindowTypeImage.Right;
					break;

				case DockedLocation.DockedTop:
					windowTypeImageIndex += (int)WindowTypeImage.Top;
					break;

				case DockedLocation.DockedBottom:
					windowTypeImageIndex += (int)WindowTypeImage.Bottom;
					break;

				case DockedLocation.Floating:
					windowTypeImageIndex += (int)WindowTypeImage.Floating;
					break;
			}

			return windowTypeImageIndex;
		}
		#endregion // GetPaneImageIndex

		#region AddPaneNode

		/// <summary>
		/// Adds DockingPane nodes to the specified TreeNodeCollection.
		/// </summary>
		/// <param name="nodes">The TreeNodeCollection to which to add the newly created node.</param>
		/// <param name="pane">The DockablePaneBase with which to associate the new node.</param>
		/// <param name="includeAllControlPanes">
		/// A boolean flag indicating if all control panes should be added as child nodes of a DockablePaneBase. If true then all control panes
		/// of the UltraDockManager whose parent in the other state (docked or floating) is the DockablePaneBase about to be added are also
		/// added as dithered child nodes.
		/// </param>
		/// <param name="dither">A boolean flag indicating if the node should be dithered to indicate it is invisible.</param>
		private void AddPaneNode(TreeNodeCollection nodes, DockablePaneBase pane, bool includeAllControlPanes, bool dither)
		{
			// A group pane with no child control pane to show is greyed out whatever the caller
			// passed in, so an empty branch stands out.
			if (pane is DockableGroupPane && !((DockableGroupPane) pane).HasChildControlPane(true))
				dither = true;
				
			int index = this.GetPaneImageIndex(pane, dither); 
			TreeNode node = new PaneTreeNode(pane, pane.ToString(), index);
			node.Tag = pane;

			if (dither)
				node.ForeColor = SystemColors.GrayText;

			if (pane is DockableGroupPane)
			{
				DockableGroupPane groupPane = (DockableGroupPane) pane;

				// Children start out not dithered. Each child decides for itself, so one empty
				// group does not grey out its siblings.
				foreach (DockablePaneBase childPane in groupPane.Panes)
					AddPaneNode(node.Nodes, childPane, includeAllControlPanes, false);

				if (includeAllControlPanes)
				{
					// Add the control panes that belong to this pane in their other state
					foreach (DockableControlPane controlPane in this.manager.ControlPanes)
					{
						// When includeAllControlPanes is set, this adds control panes whose parent
						// in the other state is this pane. They are added greyed out, so a pane
						// shows where its controls would go when it switches between docked and
						// floating.
						if (pane.DockedState != controlPane.DockedState)
						{
							if (pane.DockedState == DockedState.Floating && (object) controlPane.ParentFloating == (object) pane)
								AddPaneNode(node.Nodes, controlPane, includeAllControlPanes, true);
							else if (pane.DockedState == DockedState.Docked && (object) controlPane.ParentDocked == (object) pane)
								AddPaneNode(node.Nodes, controlPane, includeAllControlPanes, true);
						}
					}
				}

				// The node is expanded before it is added to its collection, so the tree opens
				// with all group branches showing.
				node.Expand();
			}
			else if (pane is DockableControlPane)
			{
				AddControlNode(node.Nodes, (DockableControlPane) pane, dither);
			}
			nodes.Add(node);
		}

		/// <summary>
		/// Adds a control node to the specified TreeNodeCollection.
		/// </summary>
		/// <param name="nodes">The TreeNodeCollection to which to add the newly created node.</param>
		/// <param name="pane">The DockableControlPane containing the control with which to associate the new node.</param>
		private void AddControlNode(TreeNodeCollection nodes, DockableControlPane pane, bool dither)
		{
			// A control pane with no control gets no child node. Its pane node is still shown.
			if (pane.Control == null)
				return;

			int index = GetControlImageIndex(pane.Control, dither);
			TreeNode node = new PaneTreeNode(pane, pane.Control.Name, index);
			// The Tag holds the control rather than the pane, so selecting this node shows the
			// control's properties in the grid.
			node.Tag = pane.Control;

			if (dither)
				node.ForeColor = SystemColors.GrayText;

			nodes.Add(node);
		}

		/// <summary>
		/// Returns the image index of the image associated with the specified control, if a control is present.
		/// </summary>
		/// <param name="control">The Control for which to retrieve an image.</param>
		/// <param name="dither">A boolean flag indicating if the image to be retrieved is dithered or not.</param>
		/// <returns>An integer indicating the index to the image associated with the control.</returns>
		private int GetControlImageIndex(Control control, bool dither)
		{
			Type controlType = control.GetType();

			// Plain and dithered images are cached separately by control type, so each image is
			// built and added to the list only once per type and form.
			if (!dither && controlImageCollection.Contains(controlType))
				return (int)controlImageCollection[controlType];

			if (dither && ditheredControlImageCollection.Contains(controlType))
				return (int)ditheredControlImageCollection[controlType];

			Image toolboxBitmap = GetToolboxBitmap(controlType);
			if (toolboxBitmap == null)
				return 0;

			// Bitmap.MakeTransparent() with no argument treats the colour of the lower-left pixel
			// as transparent.
			if (toolboxBitmap is Bitmap)
				((Bitmap)toolboxBitmap).MakeTransparent();

			// The hatch is drawn directly on the toolbox bitmap returned for the type, not on a
			// copy.
			if (dither)
			{
				// Dither the regular image.
				Graphics graphics = Graphics.FromImage(toolboxBitmap);
				Brush brush = new HatchBrush(HatchStyle.Percent50, Color.Transparent, SystemColors.Window);
				graphics.FillRectangle(brush, 0,0, toolboxBitmap.Width, toolboxBitmap.Height);
				brush.Dispose();
				graphics.Dispose();
			}
			imageListImages.Images.Add(toolboxBitmap);
			// The image just added is the last entry in the list, so its index is Count - 1.
			int result = imageListImages.Images.Count - 1;

			if (dither)
				ditheredControlImageCollection.Add(controlType, result);
			else
				controlImageCollection.Add(controlType, result);

			return result;
		}

		/// <summary>
		/// A helper function that retrieves the ToolboxBitmapAttribute for a Type.
		/// </summary>
		/// <param name="type"></param>
		/// <returns></returns>
		private Image GetToolboxBitmap(Type type) 
		{ 			
			// The lookup passes inherit as true, so a control type can use the toolbox bitmap
			// declared on a base class.
			object[] objArray = type.GetCustomAttributes(typeof(ToolboxBitmapAttribute), true);

			// if we have a ToolboxBitmapAttribute, use that. 
			if (objArray != null && objArray.Length > 0)
			{
				foreach (ToolboxBitmapAttribute tba in objArray)
				{
					Image image = tba.GetImage(type);
					if (image != null)
						return image;
				}
			}

			// if not, let's get the image resource from the manifest 
			string resourceName = type.FullName + ".bmp";

			Stream str = type.Assembly.GetManifestResourceStream(resourceName);
			if (str != null)
				return Image.FromStream(str);
			
			return null;
		}
		#endregion // AddPaneNode

		#region ApplyChanges
		/// <summary>
		/// Called by the hosting page site to apply changed made in the editor to the selected objects.
		/// </summary>
		public override void ApplyChanges()
		{
			base.Clean();
		}

		#endregion // ApplyChanges

		#region CancelChanges

		/// <summary>
		/// Called by the hosting page site to cancel pending changes made to the selected objects and refresh the display with the last known versions of the selected objects.
		/// </summary>
		public override void CancelChanges()
		{
			base.CancelChanges();
		}
		#endregion // CancelChanges

		#region StoreCurrentState

		/// <summary>
		/// Stores the current settings of the UltraDockManager so that changes made within this page can be reversed when the user cancels changes.
		/// </summary>
		private void StoreCurrentState()
		{		
		}

		#endregion // StoreCurrentState

		#region HookPropertyChanged

		/// <summary>
		/// Hooks the PropertyChanged event of the UltraDockManager currently being edited.
		/// </summary>
		private void HookPropertyChanged()
		{
			// This guard keeps the handler from being attached twice to the same manager. When the
			// manager changes, the old one is unhooked first.
			if (this.hookedManager == this.manager)
				return;

			if (this.hookedManager != null)
				this.hookedManager.PropertyChanged -= new Infragistics.Win.PropertyChangedEventHandler(this.OnManagerPropertyChanged);

			if (this.manager != null)
				this.manager.PropertyChanged += new Infragistics.Win.PropertyChangedEventHandler(this.OnManagerPropertyChanged);

			this.hookedManager = this.manager;
		}

		/// <summary>
		/// Event handler for the PropertyChanged event of the UltraDockManager.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void OnManagerPropertyChanged(object sender, Infragistics.Win.PropertyChangedEventArgs e)
		{
		}
		#endregion // HookPropertyChanged

		#region DesignerHost

		/// <summary>
		/// Internal accessor to the IDesignerHost service which is running.
		/// </summary>
		private IDesignerHost DesignerHost
		{
			get 
			{
				// This requires manager to be set, so it is only valid after InitializeControl.
				// Without a site, the result is null.
				ISite site = this.manager.Site;

				if (site != null)
					return site.GetService(typeof(IDesignerHost)) as IDesignerHost;

				return null;
			}
		}
		#endregion // DesignerHost

		#region OnDragTreeNode

		/// <summary>
		/// Event handler for when a tree node is dragged.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void OnDragTreeNode(object sender, ItemDragEventArgs e)
		{
		}
		#endregion // OnDragTreeNode

		#region OnSelectTreeNode

		/// <summary>
		/// Event handler for when a tree node is selected.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void OnSelectTreeNode(object sender, System.Windows.Forms.TreeViewEventArgs e)
		{
			TreeNode treeNode = e.Node;
			if (treeNode != null && treeNode.Tag != null)
			{
				// The grid is disabled for panes inherited from a base form. Control nodes stay
				// editable even under an inherited pane, because their Tag is the control.
				if (treeNode is PaneTreeNode && ((PaneTreeNode) treeNode).IsReadOnly && !(treeNode.Tag is Control))
					this.propertyGridMain.Enabled = false;
				else
					this.propertyGridMain.Enabled = true;

				// Nodes with a null Tag leave the grid unchanged.
				propertyGridMain.SelectedObject = treeNode.Tag;
			}
		}
		#endregion // OnSelectTreeNode

		#region Internal Class PaneTreeNode
		/// <summary>
		/// This tree node keeps a reference to its pane and refreshes its text when the pane's
		/// sub-object properties change.
		/// </summary>
		private class PaneTreeNode : TreeNode
		{
			/// <summary>
			/// Constructor for the PaneTreeNode for a specified DockablePaneBase.
			/// </summary>
			/// <param name="pane">The DockablePaneBase</param>
			/// <param name="text">Text to display on the node.</param>
			/// <param name="imageIndex">Index of the image associated with the tree node.</param>
			internal PaneTreeNode(DockablePaneBase pane, string text, int imageIndex)
				: base(text, imageIndex, imageIndex)
			{
				this.pane = pane;	

				// Each node subscribes to its pane's changes, so renaming a pane refreshes the
				// node text and the text of its children.
				this.pane.SubObjectPropChanged += new SubObjectPropChangeEventHandler(OnSubObjectPropChange);			
			}

			#region OnSubObjectPropChange
			private void OnSubObjectPropChange(PropChangeInfo propChangeInfo)
			{
				this.Reinitialize();
			}
			#endregion //OnSubObjectPropChange

			#region Pane Property

			/// <summary>
			/// Accessor for the DockablePaneBase instance associated with the PaneTreeNode.
			/// </summary>
			internal DockablePaneBase Pane
			{
				get {return this.pane;}
			}
			#endregion // Pane Property

			#region Private Instance Variables

			/// <summary>
			/// Internal member variable to hold the DockablePaneBase this tree node corresponds to.
			/// </summary>
			private DockablePaneBase pane;

			#endregion // Private Instance Variables

			#region Dither
			
			/// <summary>
			/// Internal property which determines if the node should be drawn in a dithered form, which is the case
			/// for a DockableGroupPane that is not visible.
			/// </summary>
			internal bool Dither
			{
				get	
				{
					// An invisible group pane reads as dithered. On every other path shown, the
					// result is false.
					if (this.pane is DockableGroupPane && !((DockableGroupPane)this.pane).IsVisible)
						return true;

					if (this.pane is DockableControlPane)
					{
						PaneTreeNode parent = this.Parent as PaneTreeNode;

						if (parent != null)
						{
							if (parent.Pane != this.pane.Parent)
								return false;
						}
					}

					return false;
				}
			}
			#endregion // Dither
			
			#region Reinitialize

			/// <summary>
			/// Reinitializes the PaneTreeNode.
			/// </summary>
			protected void Reinitialize()
			{
				// This takes the text from the pane's ToString, the same value AddPaneNode used
				// when it created the node.
				this.Text = this.pane.ToString();

				// Update subnodes
				foreach (TreeNode child in this.Nodes)
					if (child is PaneTreeNode)
					{
						PaneTreeNode paneChild = (PaneTreeNode) child;
						paneChild.Reinitialize();
					}
			}
			#endregion // Reinitialize

			/// <summary>
			/// Indicates if the pane associated with this node is inherited and therefore may not be edited.
			/// </summary>
			internal bool IsReadOnly
			{
				get	
				{ 
					// A pane is read-only when the manager reports it as inherited.
					if (this.pane.Manager.IsInheritedPane(this.pane))
						return true;
					else
						return false;
				}
			}
		}
		#endregion // Internal Class PaneTreeNode
	}
}
