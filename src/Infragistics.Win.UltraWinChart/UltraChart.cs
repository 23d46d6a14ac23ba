using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Collections;
using System.IO;
using System.Xml;
using System.Text.RegularExpressions;
using Infragistics.UltraChart.Resources;
using Infragistics.UltraChart.Resources.Appearance;
using Infragistics.UltraChart.Resources.Editor;
using Infragistics.UltraChart.Core;
using Infragistics.UltraChart.Core.Layers;
using Infragistics.UltraChart.Core.Primitives;
using Infragistics.UltraChart.Core.Util;
using Infragistics.UltraChart.Data;
using Infragistics.UltraChart.Render;
using Infragistics.UltraChart.Shared.Events;
using Infragistics.UltraChart.Shared.Styles;
using Infragistics.Win.UltraWinChart.WinChartHelper;
using Infragistics.Win.UltraWinChart.WinChartHelper.Shared;

namespace Infragistics.Win.UltraWinChart
{
	/// <summary>
	/// UltraWinChart.
	/// </summary>
	[ToolboxBitmap(typeof(UltraChart))]
	[Infragistics.Win.UltraWinChart.WinChartHelper.UltraWinChartLicense("UltraWinChart")]
	[DefaultEvent("ChartDataClicked")]
	[Designer(typeof(Infragistics.Win.UltraWinChart.WinChartHelper.UltraWinChartDesigner))]
	[DefaultProperty("ChartType")]
	[Browsable(true)]
	[LicenseProvider(typeof(UltraLicenseProvider))]
	public class UltraChart : System.Windows.Forms.UserControl, Infragistics.UltraChart.Resources.IChartComponent, IUltraLicensedComponent
	{
		#region Fields

		/// <summary>
		/// The values are distinct powers of two so they can be combined into DFAState. Raw input
		/// bits use 1 to 16 and primitive bits start at 32, which lets the masks below separate the
		/// two groups.
		/// </summary>
		private const int StateStart = 0;
		private const int StateControl = 1;
		private const int StateMove = 2;
		private const int StateScroll = 4;
		private const int StateDown = 8;
		private const int StateUp = 16;
		private const int StatePrimOver = 32;
		private const int StatePrimOut = 64;
		private const int StatePrimLmb = 128;
		private const int StatePrimMove = 256;
		private const int StatePrimScroll = 512;
		private const int StatePrimClick = 1024;
		private const int StatePrimRelease = 2048;

		delegate Infragistics.UltraChart.Shared.Styles.ChartType ChartTypeAccessor();

		ChartTypeAccessor getChartType;
		private Repeater RepeatMouseDown;
		Infragistics.UltraChart.Resources.InteractionElement[] CustomTooltips;
		Infragistics.UltraChart.Resources.InteractionElement[] Interactions;
		private Infragistics.UltraChart.Resources.Appearance.PaintElement HilightPE;
		private ChartDataEventArgs chartDataEventArgsForLastItemOver;

		private Infragistics.UltraChart.Core.ChartCore chartCore;
		private Infragistics.UltraChart.Core.Layers.ChartLayer chartLayer;
		private Infragistics.UltraChart.Core.Layers.TitleLayer titleLayer;
		private Infragistics.UltraChart.Core.Layers.BorderLayer borderLayer;
		private Infragistics.UltraChart.Core.Layers.AdornmentLayer adornmentLayer;
		private Infragistics.UltraChart.Core.Layers.CrossHairLayer crossHair;
		private Infragistics.UltraChart.Core.Layers.DrillLayer drillLayer;

		private System.ComponentModel.Container components = null;
		private Infragistics.UltraChart.Resources.Appearance.BorderAppearance borderAppearance;
		private Infragistics.UltraChart.Resources.Appearance.LegendAppearance legendAppearance;
		private Infragistics.UltraChart.Resources.Appearance.ChartGridAppearance gridAppearance;
		private Infragistics.UltraChart.Resources.Appearance.ColorAppearance colorAppearance;
		private Infragistics.UltraChart.Resources.Appearance.DataAppearance dataAppearance;
		private Infragistics.UltraChart.Resources.Appearance.WinTooltipAppearance tooltipAppearance;
		private Infragistics.UltraChart.Resources.Appearance.View3DAppearance view3dAppearance;
		private Infragistics.UltraChart.Resources.Appearance.StackAppearance stackAppearance;
		private Infragistics.UltraChart.Resources.Appearance.DrillDownAppearance drillDownAppearance;
		private Infragistics.UltraChart.Core.SceneGraph HilightSceneGraph = new SceneGraph();
		private Matrix3D stackXform = new Matrix3D();
		private PrimitiveShape OldHitPrimitive = null;

		private Infragistics.UltraChart.Render.ChartRender renderCS;
		private Infragistics.UltraChart.Render.ChartRender renderCSForAdornments;
		private Infragistics.UltraChart.Core.Layers.TooltipLayer ttplayer; 

		private Color oldFillColor, oldDrawColor;
		private Infragistics.Win.UltraWinChart.WinChartHelper.Shared.UltraLicense license = null;

		IGWinTooltip tooltip = null;
		private CacheLevel cacheLevel;
		private Primitive OldPrimitive;
		private Primitive PrimitiveUnderConsideration;

		private Stack prevDrilledChartType = new Stack();
		private Stack prevDrillChartData = new Stack();
		private Stack prevDrillDownAppearance = new Stack();
		private Stack prevDrillDownAppearanceElements = new Stack();

		Infragistics.UltraChart.Shared.Styles.ChartType chartType = Infragistics.UltraChart.Shared.Styles.ChartType.ColumnChart;
		/// <summary>
		/// Indexed by (int)TitleLocation. The four title properties and GetChartAppearance all rely
		/// on that mapping.
		/// </summary>
		Infragistics.UltraChart.Resources.Appearance.TitleAppearance[] titleAppearance = new Infragistics.UltraChart.Resources.Appearance.TitleAppearance[4];
		/// <summary>
		/// Sized to the whole ChartType enum so any type can be used directly as an index. Only the
		/// slots filled in CreateAppearanceObjects are non-null, and the typed property getters
		/// read only those slots.
		/// </summary>
		Infragistics.UltraChart.Resources.Appearance.ChartTypeAppearance[] chartTypeAppearance = new Infragistics.UltraChart.Resources.Appearance.ChartTypeAppearance[Enum.GetValues(typeof(Infragistics.UltraChart.Shared.Styles.ChartType)).Length];

		private ArrayList propsToRemove = new ArrayList();

		bool typeChanged = false; //A flag denoting whether the chart type has changed. 
		bool ultraChartReady = false; //A flag denoting whether the control is loaded and properly initialized. 
		private bool crosshair = false;

		#endregion Fields

		//*********************************************************
		public UltraChart()
		{			
			license = (UltraLicense) System.ComponentModel.LicenseManager.Validate(typeof(UltraChart), this);	

			InitializeComponent();

			// Appearance objects are built before chartCore exists, so during construction the
			// chart type is read from the local field.
			getChartType = new ChartTypeAccessor(GetChartTypePreCore);
			CreateAppearanceObjects();

			chartCore = new ChartCore(this);

			// From here on, the chart type comes from chartCore. The IChartComponent.ChartType
			// getter then reports what the core actually draws.
			getChartType = new ChartTypeAccessor(GetChartTypePostCore);

			chartCore.SetSize(Width, Height);

			Infragistics.UltraChart.Core.ChartCore.Environment["WIN_VERSION"] = "5.0";
			System.String str = "";
			str += "RELEASE ";
			str += "GAC_ABLE ";

			Infragistics.UltraChart.Core.ChartCore.Environment["VERSION_TYPE"] = str;

			renderCS = new ChartRender(this);

			renderCSForAdornments= new ChartRender(this);

			chartLayer = chartCore.GetChartLayer();
			titleLayer = chartCore.GetTitleLayer();
			borderLayer = chartCore.GetBorderLayer();
			adornmentLayer = chartCore.GetAdornmentLayer();
			drillLayer =chartCore.GetDrillLayer();
			crossHair = new CrossHairLayer(this,null);

			// Opaque stops the framework from erasing the background. Paint always draws the full
			// cached chart image, so erasing would only cause flicker. ResizeRedraw repaints on
			// every size change.
			this.SetStyle(ControlStyles.Opaque | ControlStyles.ResizeRedraw, true);
			this.SetStyle(ControlStyles.Selectable, false);

			ChartDemoData cdata = new ChartDemoData();
			((IChartComponent) this).Invalidate(CacheLevel.Recreate);

			SetupInteractions();
			SetupRepeater();

			ttplayer = new TooltipLayer(this,chartCore);
			this.Axis.Y.Labels.Orientation = TextOrientation.Horizontal;

			// Starts as identity. ResizeDependentVariables squashes it for the stacked 3D types
			// only.
			stackXform.unit();
		}
		//*********************************************************
		private Infragistics.UltraChart.Shared.Styles.ChartType GetChartTypePreCore()
		{
			return chartType;
		}
		//*********************************************************
		private Infragistics.UltraChart.Shared.Styles.ChartType GetChartTypePostCore()
		{
			return chartCore.ChartType;
		}
		//*********************************************************
		void ResizeDependentVariables()
		{
			// The world transform is reset to identity every time, so switching from a stacked 3D
			// type back to another type removes the squash. Stacked 3D columns shrink the second
			// axis to a quarter, and stacked 3D bars shrink the first axis to a quarter.
			stackXform.unit();
			if(chartType == ChartType.Stack3DColumnChart)
				stackXform.scale(1f,0.25f,1f);
			if(chartType == ChartType.Stack3DBarChart)
				stackXform.scale(0.25f,1f,1f);
		}

		/// <summary>
		/// In 3D the highlight recolours the hit primitive in place and remembers its old colours.
		/// The previous primitive is restored first, so at most one primitive is recoloured at a
		/// time. In 2D a separate highlight scene graph is drawn on top and the chart itself is
		/// left unchanged.
		/// </summary>
		void ShowHilight(Primitive p,int signal,MouseEventArgs e)
		{
			if(tooltipAppearance.HighlightDataPoint)
			{
				if(chartCore.Is3D)
				{
					PrimitiveShape ps = (PrimitiveShape) p;
					if(OldHitPrimitive != null)
					{
						OldHitPrimitive.fillColor = oldFillColor;
						OldHitPrimitive.drawColor = oldDrawColor;
						if(OldHitPrimitive is IFGOFF)
							foreach(Face fac in ((IFGOFF)OldHitPrimitive).face)
								fac.color = oldFillColor;
					}
					// Recolours only when the pointer has moved to a different primitive, so
					// hovering over the same one does not overwrite the saved colours with the
					// highlight colours.
					if(!object.ReferenceEquals(OldHitPrimitive,ps))
					{
						this.oldFillColor = ps.fillColor;
						this.oldDrawColor = ps.drawColor;
						ps.fillColor = tooltipAppearance.HighlightFillColor;
						ps.drawColor = tooltipAppearance.HighlightOutlineColor;
						if(ps is IFGOFF)
						{
							// For faceted shapes, the saved fill ends up being the colour of the
							// last face visited, and every face is restored to that one value.
							foreach(Face fac in ((IFGOFF)ps).face)
							{
								oldFillColor = fac.color;
								fac.color = tooltipAppearance.HighlightFillColor;
							}
						}
						// A cellar invalidate re-renders the existing scene without rebuilding it.
						// That is enough, because only colours changed. Primitives with a row or
						// column of -1 carry no data point and do not trigger a repaint here.
						if(ps.Row  != -1 && ps.Column != -1)
							((IChartComponent) this).Invalidate(CacheLevel.Cellar);
					}
					if(OldHitPrimitive != null && ps == null)
					{
						((IChartComponent) this).Invalidate(CacheLevel.Cellar);
					}
					OldHitPrimitive = ps;
				}
				else
				{
					// Horizon invalidate repaints only. The highlight scene graph is drawn over
					// the cached chart image on every paint.
					adornmentLayer.FillSceneGraph(this.tooltipAppearance,this.HilightSceneGraph,p);
					((IChartComponent) this).Invalidate(CacheLevel.Horizon);
				}
			}
		}
		//*********************************************************
		void HideHilight()
		{
			// Clearing the scene graph is enough to remove a 2D highlight, because it is redrawn
			// from scratch on each paint.
			HilightSceneGraph.Clear();
			((IChartComponent) this).Invalidate(CacheLevel.Horizon);
		}
		//*********************************************************
		bool IsInsideRect(int x, int y, Rectangle rect)
		{
			// The test is strict, so a point exactly on the edge of the rectangle counts as
			// outside.
			return (x > rect.X &&
				y > rect.Y &&
				x < rect.Right &&
				y < rect.Bottom);
		}

		//*********************************************************
		private void CreateAppearanceObjects()
		{ 
			borderAppearance = new BorderAppearance(this);
			stackAppearance = new StackAppearance(this);
			gridAppearance = new ChartGridAppearance(this);
			
			legendAppearance = new LegendAppearance(this);
			colorAppearance = new ColorAppearance(this);
			view3dAppearance = new View3DAppearance(this);	

			this.titleAppearance[(int) TitleLocation.Top] = new TitleAppearance(this,TitleLocation.Top,TextOrientation.Horizontal);
			this.titleAppearance[(int) TitleLocation.Left] = new TitleAppearance(this,TitleLocation.Left,TextOrientation.VerticalLeftFacing);
			this.titleAppearance[(int) TitleLocation.Right] = new TitleAppearance(this,TitleLocation.Right,TextOrientation.VerticalRightFacing);
			this.titleAppearance[(int) TitleLocation.Bottom] = new TitleAppearance(this,TitleLocation.Bottom,TextOrientation.Horizontal);
			
			dataAppearance = new DataAppearance(this);
			tooltipAppearance = new WinTooltipAppearance(this);

			this.chartTypeAppearance[(int) ChartType.LineChart] = new LineChartAppearance(this);
			this.chartTypeAppearance[(int) ChartType.ScatterChart] = new ScatterChartAppearance(this);
			this.chartTypeAppearance[(int) ChartType.BarChart] = new BarChartAppearance(this);
			this.chartTypeAppearance[(int) ChartType.ColumnChart] = new ColumnChartAppearance(this);
			this.chartTypeAppearance[(int) ChartType.BubbleChart] = new BubbleChartAppearance(this);
			this.chartTypeAppearance[(int) ChartType.AreaChart] = new AreaChartAppearance(this);
			this.chartTypeAppearance[(int) ChartType.HeatMapChart] = new HeatMapChartAppearance(this);
			this.chartTypeAppearance[(int) ChartType.HeatMapChart3D] = new HeatMapChartAppearance(this);
			this.chartTypeAppearance[(int) ChartType.ColumnLineChart] = new ColumnLineChartAppearance(this);
			this.chartTypeAppearance[(int) ChartType.ScatterLineChart] = new ScatterLineAppearance(this);
			this.chartTypeAppearance[(int) ChartType.ColumnChart3D] = new ColumnChart3DAppearance(this);
			this.chartTypeAppearance[(int) ChartType.LineChart3D] = new LineChartAppearance(this);
			this.chartTypeAppearance[(int) ChartType.BarChart3D] = new BarChart3DAppearance(this);
			this.chartTypeAppearance[(int) ChartType.PieChart] = new PieChartAppearance(this);
			this.chartTypeAppearance[(int) ChartType.RadarChart] = new RadarChartAppearance(this);
			this.chartTypeAppearance[(int) ChartType.DoughnutChart] = new DoughnutChartAppearance(this);
			this.chartTypeAppearance[(int) ChartType.SplineChart] = new SplineChartAppearance(this);
			this.chartTypeAppearance[(int) ChartType.SplineAreaChart] = new SplineAreaChartAppearance(this);
			this.chartTypeAppearance[(int) ChartType.CandleChart] = new CandleChartAppearance(this);
			this.chartTypeAppearance[(int) ChartType.AreaChart3D] = new LineChartAppearance(this);
			this.drillDownAppearance = new Infragistics.UltraChart.Resources.Appearance.DrillDownAppearance(this);
		}

		//*********************************************************
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
				if(this.license != null)
				{
					this.license.Dispose();
					this.license = null;
				}
			}
			// RepeatMouseDown is disposed after the base class, regardless of the disposing flag.
			base.Dispose( disposing );
			if(RepeatMouseDown != null) RepeatMouseDown.Dispose();
		}
		//*********************************************************
		private void InitializeComponent()
		{
			this.Name = "UltraChart";
			this.Resize += new System.EventHandler(this.UltraWinChart_SizeChanged);
			this.SizeChanged  += new System.EventHandler(this.UltraWinChart_SizeChanged);
			this.Paint					+= new System.Windows.Forms.PaintEventHandler(this.UltraWinChart_Paint);		
		}

		//*********************************************************
		protected override System.Drawing.Size DefaultSize
		{
			get
			{
				return DefaultConstants.D_ChartSize;
			}
		}
		//*********************************************************
		/// <summary>
		/// Resets the size to its default size.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetSize()
		{
			Size = DefaultConstants.D_ChartSize;
		}
		//*********************************************************
		/// <summary>
		/// Determines if EmptyChartText should be serialized or not. 
		/// </summary>
		/// <returns></returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected System.Boolean ShouldSerializeEmptyChartText()
		{
			return this.chartCore.DataBindNotCalledMessage != SR.GetString("SR_31");
		}
		//*********************************************************
		/// <summary>
		/// Resets the EmptyChartText property to the default value for Infragistics UltraChart. 
		/// NOTE: This method does NOT apply to other instances of UltraChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetEmptyChartText()
		{
			this.chartCore.DataBindNotCalledMessage = SR.GetString("SR_31");
		}

		/// <summary>
		/// The text shown when the chart has no data to display.
		/// </summary>
		[LocalizedCategory("SR_1")]
		[LocalizedDescription("SR_3")]
		public System.String EmptyChartText
		{
			get
			{
				return this.chartCore.DataBindNotCalledMessage;
			}
			set
			{
				// Null is stored as an empty string, so the getter never returns null.
				if(value == null)
					value = "";
				this.chartCore.DataBindNotCalledMessage = value;
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		} 

		//*********************************************************
		/// <summary>
		/// Drill down information.
		/// </summary>
		[Browsable(false)]
		[LocalizedCategory("SR_1")]
		[LocalizedDescription("SR_42")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		[EditorBrowsableAttribute(EditorBrowsableState.Always)]
		public Infragistics.UltraChart.Resources.Appearance.DrillDownAppearance Drill
		{
			get
			{
				return this.drillDownAppearance;
			}
		}

		// This happens on paint
		private void UltraWinChart_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
		{
			// Binds lazily on the first paint after the data settings have changed, when no
			// explicit DataBind happened. Without this, a chart configured only through properties
			// would show no data.
			if(!this.dataAppearance.GetDataBindCalled() && ((ChartAppearance) this.dataAppearance).IsDirty())
			{
				this.dataAppearance.DataBind();
			}

			if(this.Parent!=null)
			{
				this.renderCS.BackColor = this.Parent.BackColor;
			}

			System.Drawing.Graphics g = e.Graphics;

			// Cellar reuses the current scene graph and only renders it again, for example after a
			// 3D highlight recolour. Any other level rebuilds the scene only when the core is
			// marked dirty. Otherwise the cached image from the last render is drawn as it is.
			if((this.cacheLevel == CacheLevel.Cellar))
			{
				renderCS.device3d.WorldTransform = this.stackXform;
				renderCS.RenderChart(this.chartCore.SceneGraph,this.Width, this.Height);
			}
			else if(this.chartCore.Dirty)
			{
				chartCore.SceneGraph.Clear();
				this.chartCore.DrawChart();			

				// The stacked 3D squash has to be applied before every render. Otherwise those
				// chart types draw unscaled.
				renderCS.device3d.WorldTransform = this.stackXform;
				renderCS.RenderChart(this.chartCore.SceneGraph,this.Width, this.Height);
			}
			g.DrawImage(this.renderCS.chartImage,0,0);

			// Highlight and crosshair are drawn directly onto the screen graphics above the chart
			// image, so moving them never rebuilds the chart.
			renderCSForAdornments.RenderSceneGraph(this.HilightSceneGraph,g);

			// The crosshair is skipped for 3D, pie, radar and doughnut charts, which have no
			// rectangular plot area for it to follow.
			if(this.EnableCrossHair && !this.chartCore.Is3D && this.chartType != ChartType.PieChart
				&& this.chartType != ChartType.RadarChart && this.chartType != ChartType.DoughnutChart)
			{
				SceneGraph crosshairSG = new SceneGraph();
				this.crossHair.SetBounds(0,0,this.Width,this.Height);
				this.crossHair.FillSceneGraph(crosshairSG);
				this.renderCSForAdornments.RenderSceneGraph(crosshairSG,g);
			}
		}

		//*********************************************************
		/// <summary>
		/// Enables you to print a chart programmatically without adding a PrintPreview or PrintDocument object to a form.
		/// </summary>
		/// <param name="printer">the PrinterSettings that you want to associate with the PrintDocument object that is being used to print the chart.</param>
		/// <param name="page">the PageSettings you want to associate with the PrintDocument object that is being used to print the chart.</param>
		public void PrintChart(System.Drawing.Printing.PrinterSettings printer, System.Drawing.Printing.PageSettings page)
		{	
			// Printing errors are shown in a message box rather than thrown, so callers get no
			// exception from a failed print.
			try
			{
				System.Drawing.Printing.PrintDocument pd = new System.Drawing.Printing.PrintDocument();
				if( printer != null )
				{
					pd.PrinterSettings = printer;
				}
				if( page != null )
				{
					pd.DefaultPageSettings = page;
				}
				pd.PrintPage += new System.Drawing.Printing.PrintPageEventHandler(this.Chart_PrintPage);
				pd.Print();
			}
			catch(Exception ex)
			{
				System.Windows.Forms.MessageBox.Show(ex.Message);
			}
		}

		/// <summary>
		/// Enables you to print a chart programmatically without adding a PrintPreview or PrintDocument object to a form.
		/// </summary>
		public void PrintChart()
		{	
			PrintChart(null, null);
		}
		//*********************************************************

		private void Chart_PrintPage(System.Object sender,  System.Drawing.Printing.PrintPageEventArgs ev) 
		{
			// The chart is laid out at the printable margin size, so the printout is drawn at full
			// resolution instead of being a stretched copy of the screen image. The on-screen size
			// is put back afterwards and the chart is marked dirty, so the next screen paint
			// rebuilds it at screen size.
			System.Drawing.Graphics g = ev.Graphics;
			Size tempSize = this.Size;

			int mgW = ev.MarginBounds.Width;
			int mgH = ev.MarginBounds.Height;

			chartCore.SetSize(mgW,mgH);

			chartCore.DrawChart();
		
			renderCS.device3d.WorldTransform = this.stackXform;
			this.renderCS.RenderChart(this.chartCore.SceneGraph, mgW,mgH);

			Bitmap b = renderCS.GetImage();

			g.DrawImage(b,ev.MarginBounds,0,0,mgW,mgH,GraphicsUnit.Pixel);

			chartCore.SetSize(tempSize.Width, tempSize.Height);
			((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			// Always a single page.
			ev.HasMorePages = false;
		}
		//*********************************************************
		/// <summary>
		/// Copies the chart to the clipboard.
		/// </summary>
		public void CopyToClipboard()
		{
			Bitmap b = null;

			// Rebuilds and renders at the current control size so the clipboard image matches what
			// is on screen. The true argument keeps the data on the clipboard after the
			// application exits.
			chartCore.DrawChart();

			renderCS.device3d.WorldTransform = this.stackXform;
			renderCS.RenderChart(this.chartCore.SceneGraph,this.Width, this.Height);

			try
			{
				b = renderCS.GetImage();
			}
			catch(Exception e)
			{
				throw e;
			}

			System.Windows.Forms.Clipboard.SetDataObject(b, true);
		}

		private void UltraWinChart_SizeChanged(object sender, System.EventArgs e)
		{
			// Both Resize and SizeChanged are wired to this handler, so one size change can
			// trigger two full rebuilds.
			chartCore.SetSize(Width, Height);
			((IChartComponent) this).Invalidate(CacheLevel.Recreate);
		}

		/// <summary>
		/// The hashtable used to store labels.
		/// </summary>
		[EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[LocalizedCategory("SR_1")]
		[LocalizedDescription("SR_4")]
		[Browsable(false)]
		[DefaultValue(null)]
		public System.Collections.Hashtable LabelHash
		{
			get {return this.chartCore.LabelHash;}
			set {this.chartCore.LabelHash = value;}
		}

		//*********************************************************
		/// <summary>
		/// The type of chart that is displayed.
		/// </summary>
		[LocalizedCategory("SR_1")]
		[RefreshProperties(RefreshProperties.All)]
		[Editor(typeof(Infragistics.UltraChart.Resources.Editor.ChartTypeEditor), typeof(System.Drawing.Design.UITypeEditor))]
		[LocalizedDescription("SR_5")]
		public Infragistics.UltraChart.Shared.Styles.ChartType ChartType
		{
			get{return chartCore.ChartType;}
			set
			{
				// Rejects values that cast to a negative integer. A value that is not negative but
				// out of range is not checked here.
				if(value == null || (int) value < 0)
				{
					throw(new System.ArgumentException("The value assigned to this property must be of the enumeration, ChartType."));
				}
				// Both the local field and the core are updated. Until chartCore exists the field
				// is the source of truth, and ResizeDependentVariables reads it.
				this.chartType = value;
				chartCore.ChartType = value;
				this.typeChanged = true; //Set the flag to true;

				// The core can hand out a different chart layer for the new type, so the cached
				// reference is refreshed.
				this.chartLayer = (Infragistics.UltraChart.Core.Layers.ChartLayer) chartCore.GetChartLayer();

				this.InitializeChartTypeAppearance(value);

				((IChartComponent) this).Invalidate(CacheLevel.Recreate);

				// Drops shadows computed for the previous type's geometry.
				if(renderCS != null && renderCS.ShadowScene != null)
				{
					this.renderCS.ShadowScene.Clear();
				}

				// Any highlight or tooltip refers to primitives of the old chart, so they are
				// removed before the new one is drawn.
				HideHilight();

				if(tooltip != null ) 
					tooltip.Hide();

				// Must follow the assignment to chartType, because the transform is chosen from
				// that field.
				ResizeDependentVariables();

				// ChartTypeChanged is private. Outside code attaches to it only through
				// IChartComponent.Subscribe.
				if(ChartTypeChanged != null)
					ChartTypeChanged(this, new EventArgs());
			}
		}

		//**********************************************************
		/// <summary>
		/// Determines whether to serialize the ChartType property.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializeChartType()
		{
			return this.ChartType !=  DefaultConstants.D_ChartType;
		}
		//**********************************************************
		/// <summary>
		/// Resets the ChartType property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetChartType()
		{
			ChartType =  DefaultConstants.D_ChartType;
		}

		void InitializeChartTypeAppearance(Infragistics.UltraChart.Shared.Styles.ChartType type)
		{
			// Before OnLoad the designer property list is left unchanged. OnLoad builds it once
			// ultraChartReady is set.
			if(this.ultraChartReady)
				this.UpdateComponentDesigner();
		}

		//**********************************************************
		/// <summary>
		/// The background color of the entire chart.
		/// </summary>
		[LocalizedCategory("SR_1")]
		[LocalizedDescription("SR_6")]
		public override System.Drawing.Color BackColor
		{
			get 
			{
				return this.borderLayer.GetBackgroundColor();
			}
			set 
			{
				// The event is raised before the border layer stores the colour, so handlers still
				// read the old value through the getter.
				this.OnBackColorChanged ( new ChartBackColorChangedEventArgs(value) );
				this.borderLayer.SetBackgroundColor(value);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}

		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the UltraWinChart object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializeBackColor()
		{
			// BackColor is stored on the border layer, so its default is the title-layer
			// background constant, not the Control default.
			return this.BackColor != DefaultConstants.D_TitleLayerBackgroundColor; 
		}
		//*********************************************************
		/// <summary>
		/// Resets the BackColor property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public override void ResetBackColor()
		{
			BackColor = DefaultConstants.D_TitleLayerBackgroundColor; 
		}
		//**********************************************************
		/// <summary>
		/// The 3D view transformation (rotation and scale) of the chart.
		/// </summary>
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		[NotifyParentProperty(true)]
		[LocalizedCategory("SR_1")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Editor(typeof(View3DEditor), typeof(System.Drawing.Design.UITypeEditor))]
		[LocalizedDescription("SR_7")]
		public View3DAppearance Transform3D
		{
			get
			{
				return this.view3dAppearance;
			}
			set
			{
				if(value == null)
				{
					value = new Infragistics.UltraChart.Resources.Appearance.View3DAppearance(this);
				}
				this.view3dAppearance = value;
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}
		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the View3DAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializeTransform3D()
		{
			return this.view3dAppearance.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the Transform3D property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetTransform3D()
		{
			view3dAppearance = new Infragistics.UltraChart.Resources.Appearance.View3DAppearance(this);
			((IChartComponent) this).Invalidate(CacheLevel.Recreate);
		}
		//**********************************************************
		/// <summary>
		/// Represents the background image of the chart.
		/// The background image is passed to the border layer.
		/// </summary>
		[LocalizedDescription("SR_8")]
		[LocalizedCategory("SR_1")]
		[TypeConverter(typeof(System.Drawing.ImageConverter))]
		public override System.Drawing.Image BackgroundImage
		{
			get {return this.borderLayer.GetBackgroundImage();}
			set 
			{
				this.OnBackgroundImageChanged (new ChartBackgroundImageChangedEventArgs(value));
				this.borderLayer.SetBackgroundImage(value);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}

		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the UltraWinChart object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializeBackgroundImage()
		{
			return this.borderLayer.GetBackgroundImage() != null; 
		}
		//*********************************************************
		/// <summary>
		/// Resets the BackgroundImage property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetBackgroundImage()
		{
			BackgroundImage = null; 
		}

		/// <summary>
		/// Setting EnableCrossHair to true shows crosshair lines that follow the mouse on 2D charts.
		/// </summary>
		[LocalizedDescription("SR_9")]
		[LocalizedCategory("SR_1")]
		public bool EnableCrossHair
		{
			get {return crosshair;}
			set
			{
				this.crosshair = value;
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}

		//*********************************************************
		protected System.Boolean ShouldSerializeEnableCrossHair()
		{
			return crosshair;
		}
		//*********************************************************
		/// <summary>
		/// Resets the EnableCrossHair property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetEnableCrossHair()
		{
			// Unlike the setter, this does not invalidate, so a visible crosshair stays on screen
			// until the next repaint.
			crosshair = false;
		}
		//*********************************************************
		/// <summary>
		/// Sets how the BackgroundImage should fit within the confines of the border. 
		/// </summary>
		[LocalizedCategory("SR_1")]
		[LocalizedDescription("SR_10")]
		public Infragistics.UltraChart.Shared.Styles.ImageFitStyle BackgroundImageStyle
		{
			get {return this.borderLayer.BackgroundImageStyle;}
			set
			{
				this.borderLayer.BackgroundImageStyle = value;
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}

		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the UltraWinChart object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializeBackgroundImageStyle()
		{
			return this.borderLayer.BackgroundImageStyle != DefaultConstants.D_BackImageFitStyle; 
		}
		//*********************************************************
		/// <summary>
		/// Resets the BackgroundImageStyle property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetBackgroundImageStyle()
		{
			this.borderLayer.BackgroundImageStyle = DefaultConstants.D_BackImageFitStyle; 
			((IChartComponent) this).Invalidate(CacheLevel.Recreate);
		}

		/// <summary>
		/// Determines the appearance of the border of the chart.
		/// </summary>
		[LocalizedCategory("SR_1")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[LocalizedDescription("SR_11")]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		public Infragistics.UltraChart.Resources.Appearance.BorderAppearance Border
		{
			get{return borderAppearance;}
			set {
				if(value == null)
				{
					// A null value is replaced by a fresh default. SetComponent binds the object
					// to this control, so an appearance taken from another chart reports its
					// changes here.
					value = new Infragistics.UltraChart.Resources.Appearance.BorderAppearance(this);
				}
				this.borderAppearance = value;
				this.borderAppearance.SetComponent(this);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);}
		}
		//*********************************************************
		/// <summary>
		/// Resets the Border property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetBorder()
		{
			borderAppearance = new Infragistics.UltraChart.Resources.Appearance.BorderAppearance(this);	
			((IChartComponent) this).Invalidate(CacheLevel.Recreate);
		}
		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the BorderAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializeBorder()
		{
			return this.borderAppearance.ShouldSerialize();
		}

		/// <summary>
		/// The appearance of the legend.
		/// </summary>
		[LocalizedCategory("SR_1")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[LocalizedDescription("SR_12")]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		public Infragistics.UltraChart.Resources.Appearance.LegendAppearance Legend
		{
			get { return legendAppearance; }
			set 
			{
				if(value == null)
				{
					value = new Infragistics.UltraChart.Resources.Appearance.LegendAppearance(this);
				}
				this.legendAppearance = value;
				this.legendAppearance.SetComponent(this);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}
		//*********************************************************
		/// <summary>
		/// Resets the Legend property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetLegend()
		{
			legendAppearance = new Infragistics.UltraChart.Resources.Appearance.LegendAppearance(this);
			((IChartComponent) this).Invalidate(CacheLevel.Recreate);
		}
		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the LegendAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializeLegend()
		{
			return this.legendAppearance.ShouldSerialize();
		}

		/// <summary>
		/// Specifies how the chart is data bound and how its data is manipulated.
		/// </summary>
		[LocalizedCategory("SR_1")]
		[LocalizedDescription("SR_13")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		public Infragistics.UltraChart.Resources.Appearance.DataAppearance Data
		{
			get
			{
				return this.dataAppearance;
			}
			set 
			{
				if(value == null)
				{
					value = new Infragistics.UltraChart.Resources.Appearance.DataAppearance(this);
				}
				this.dataAppearance = value;
				this.dataAppearance.SetComponent(this);
				// A new data object is marked dirty so the next paint binds it lazily, unless
				// DataBind has already been called.
				dataAppearance.SetDirty(true);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}
		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the DataAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializeData()
		{
			return this.dataAppearance.ShouldSerialize();
		}

		//*********************************************************
		/// <summary>
		/// Resets the Data property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetData()
		{
			this.Data = null;
		}
		//*********************************************************

		/// <summary>
		/// The appearance of the title at the top of the chart.
		/// </summary>
		[LocalizedCategory("SR_1")]
		[LocalizedDescription("SR_14")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		public Infragistics.UltraChart.Resources.Appearance.TitleAppearance TitleTop
		{
			get {return this.titleAppearance[(int) TitleLocation.Top];}
			set 
			{
				if(value == null)
				{
					value = new Infragistics.UltraChart.Resources.Appearance.TitleAppearance(this, TitleLocation.Top, TextOrientation.Horizontal);
				}
				this.titleAppearance[(int) TitleLocation.Top] = value;
				this.titleAppearance[(int) TitleLocation.Top].SetComponent(this);
				// Sets the location explicitly, because an assigned object may have been created
				// for a different side.
				this.titleAppearance[(int) TitleLocation.Top].SetTitleLocation(Infragistics.UltraChart.Shared.Styles.TitleLocation.Top);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}
		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the TitleAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializeTitleTop()
		{
			return TitleTop.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the TitleTop property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetTitleTop()
		{
			TitleTop = null;
		}

		/// <summary>
		/// The appearance of the title on the left of the chart.
		/// </summary>
		[LocalizedCategory("SR_1")]
		[LocalizedDescription("SR_14")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		public Infragistics.UltraChart.Resources.Appearance.TitleAppearance TitleLeft
		{
			get{return this.titleAppearance[(int) TitleLocation.Left];}
			set 
			{
				if(value == null)
				{
					value = new Infragistics.UltraChart.Resources.Appearance.TitleAppearance(this, TitleLocation.Left, TextOrientation.VerticalLeftFacing);
				}
				this.titleAppearance[(int) TitleLocation.Left] = value;
				this.titleAppearance[(int) TitleLocation.Left].SetComponent(this);
				this.titleAppearance[(int) TitleLocation.Left].SetTitleLocation(Infragistics.UltraChart.Shared.Styles.TitleLocation.Left);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}
		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the TitleAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializeTitleLeft()
		{
			return TitleLeft.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the TitleLeft property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetTitleLeft()
		{
			TitleLeft = null;			
		}

		/// <summary>
		/// The appearance of the title on the right of the chart.
		/// </summary>
		[LocalizedCategory("SR_1")]
		[LocalizedDescription("SR_14")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		public Infragistics.UltraChart.Resources.Appearance.TitleAppearance TitleRight
		{
			get {return this.titleAppearance[(int) TitleLocation.Right];}
			set 
			{
				if(value == null)
				{
					value = new Infragistics.UltraChart.Resources.Appearance.TitleAppearance(this, TitleLocation.Right, TextOrientation.VerticalRightFacing);
				}
				this.titleAppearance[(int) TitleLocation.Right] = value;
				this.titleAppearance[(int) TitleLocation.Right].SetComponent(this);
				this.titleAppearance[(int) TitleLocation.Right].SetTitleLocation(Infragistics.UltraChart.Shared.Styles.TitleLocation.Right);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}
		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the TitleAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializeTitleRight()
		{
			return TitleRight.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the TitleRight property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetTitleRight()
		{
			TitleRight = null;
		}

		/// <summary>
		/// The appearance of the title at the bottom of the chart.
		/// </summary>
		[LocalizedCategory("SR_1")]
		[Browsable(true)]
		[LocalizedDescription("SR_14")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		[EditorBrowsable(EditorBrowsableState.Always)]
		public Infragistics.UltraChart.Resources.Appearance.TitleAppearance TitleBottom
		{
			get {return this.titleAppearance[(int) TitleLocation.Bottom];}
			set 
			{
				if(value == null)
				{
					value = new Infragistics.UltraChart.Resources.Appearance.TitleAppearance(this, TitleLocation.Bottom, TextOrientation.Horizontal);
				}
				this.titleAppearance[(int) TitleLocation.Bottom] = value;
				this.titleAppearance[(int) TitleLocation.Bottom].SetComponent(this);
				this.titleAppearance[(int) TitleLocation.Bottom].SetTitleLocation(Infragistics.UltraChart.Shared.Styles.TitleLocation.Bottom);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}
		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the TitleAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializeTitleBottom()
		{
			return TitleBottom.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the TitleBottom property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetTitleBottom()
		{
			TitleBottom = null;
		}
		//**********************************************************
		/// <summary>
		/// The colors used by the chart.
		/// </summary>
		[LocalizedCategory("SR_1")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[LocalizedDescription("SR_15")]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		public Infragistics.UltraChart.Resources.Appearance.ColorAppearance ColorModel
		{
			get{return colorAppearance;}
			set 
			{
				if(value == null)
				{
					value = new Infragistics.UltraChart.Resources.Appearance.ColorAppearance(this);
				}
				this.colorAppearance = value;
				this.colorAppearance.SetComponent(this);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}
		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the ColorAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializeColorModel()
		{
			return this.colorAppearance.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the ColorModel property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetColorModel()
		{
			ColorModel = null;
		}
		//**********************************************************
		/// <summary>
		/// The appearance of the axes and grid of the chart.
		/// </summary>
		[LocalizedCategory("SR_1")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[LocalizedDescription("SR_16")]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		public Infragistics.UltraChart.Resources.Appearance.ChartGridAppearance Axis
		{
			get{ return gridAppearance; }
			set 
			{
				if(value == null)
				{
					value = new Infragistics.UltraChart.Resources.Appearance.ChartGridAppearance(this);
				}
				this.gridAppearance = value;
				this.gridAppearance.SetComponent(this);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}
		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the ChartGridAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializeAxis()
		{
			return this.gridAppearance.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the Axis property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetAxis()
		{
			Axis = null;
		}

		//*********************************************************
		/// <summary>
		/// The appearance of stacked charts.
		/// </summary>
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[LocalizedCategory("SR_1")]
		[LocalizedDescription("SR_16")]
		public Infragistics.UltraChart.Resources.Appearance.StackAppearance StackChart
		{
			get{return stackAppearance;}
			set 
			{
				if(value == null)
				{
					value = new Infragistics.UltraChart.Resources.Appearance.StackAppearance(this);
				}
				this.stackAppearance = value;
				this.stackAppearance.SetComponent(this);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}
		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the StackAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializeStackChart()
		{
			return this.stackAppearance.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the StackChart property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetStackChart()
		{
			this.StackChart = null;
		}
		//**********************************************************
		/// <summary>
		/// The appearance of line charts.
		/// </summary>
		[LocalizedDescription("SR_17")]
		[LocalizedCategory("SR_1")]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Infragistics.UltraChart.Resources.Appearance.LineChartAppearance LineChart
		{
			get{return (LineChartAppearance) this.chartTypeAppearance[(int) ChartType.LineChart];}	
			set 
			{
				if(value == null)
				{
					value = new Infragistics.UltraChart.Resources.Appearance.LineChartAppearance(this);
				}
				this.chartTypeAppearance[(int) ChartType.LineChart] = value;
				this.chartTypeAppearance[(int) ChartType.LineChart].SetComponent(this);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}

		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the LineChartAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializeLineChart()
		{
			return this.LineChart.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the LineChart property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetLineChart()
		{
			this.LineChart = null;
		}
		//**********************************************************
		/// <summary>
		/// The appearance of scatter charts.
		/// </summary>
		[LocalizedDescription("SR_18")]
		[LocalizedCategory("SR_1")]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Infragistics.UltraChart.Resources.Appearance.ScatterChartAppearance ScatterChart
		{
			get{return (ScatterChartAppearance) this.chartTypeAppearance[(int) ChartType.ScatterChart];}
			set 
			{
				if(value == null)
				{
					value = new ScatterChartAppearance(this);
				}
				this.chartTypeAppearance[(int) ChartType.ScatterChart] = value;
				this.chartTypeAppearance[(int) ChartType.ScatterChart].SetComponent(this);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}

		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the ScatterChartAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializeScatterChart()
		{
			return this.ScatterChart.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the ScatterChart property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetScatterChart()
		{
			this.ScatterChart = null;
		}
		//**********************************************************
		/// <summary>
		/// The appearance of pie charts.
		/// </summary>
		[LocalizedDescription("SR_20")]
		[LocalizedCategory("SR_1")]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Infragistics.UltraChart.Resources.Appearance.PieChartAppearance PieChart
		{
			get{return (PieChartAppearance) this.chartTypeAppearance[(int) ChartType.PieChart];}
			set 
			{
				if(value == null)
				{
					value = new PieChartAppearance(this);
				}
				this.chartTypeAppearance[(int) ChartType.PieChart] = value;
				this.chartTypeAppearance[(int) ChartType.PieChart].SetComponent(this);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}

		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the PieChartAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializePieChart()
		{
			return this.PieChart.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the PieChart property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetPieChart()
		{
			this.PieChart = null;
		}

		//**********************************************************
		/// <summary>
		/// The appearance of doughnut charts.
		/// </summary>
		[LocalizedDescription("SR_20")]
		[LocalizedCategory("SR_1")]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Infragistics.UltraChart.Resources.Appearance.DoughnutChartAppearance DoughnutChart
		{
			get{return (DoughnutChartAppearance) this.chartTypeAppearance[(int) ChartType.DoughnutChart];}
			set 
			{
				if(value == null)
				{
					value = new DoughnutChartAppearance(this);
				}
				this.chartTypeAppearance[(int) ChartType.DoughnutChart] = value;
				this.chartTypeAppearance[(int) ChartType.DoughnutChart].SetComponent(this);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}

		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the DoughnutChartAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializeDoughnutChart()
		{
			return this.DoughnutChart.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the DoughnutChart property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetDoughnutChart()
		{
			this.DoughnutChart = null;
		}

		//**********************************************************
		/// <summary>
		/// The appearance of spline charts, which are a smoothed version of a line chart.
		/// </summary>
		[LocalizedCategory("SR_1")]
		[LocalizedDescription("SR_20")]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Infragistics.UltraChart.Resources.Appearance.SplineChartAppearance SplineChart
		{
			get{return (SplineChartAppearance) this.chartTypeAppearance[(int) ChartType.SplineChart];}
			set 
			{
				if(value == null)
				{
					value = new SplineChartAppearance(this);
				}
				this.chartTypeAppearance[(int) ChartType.SplineChart] = value;
				this.chartTypeAppearance[(int) ChartType.SplineChart].SetComponent(this);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}

		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the SplineChartAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializeSplineChart()
		{
			return this.SplineChart.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the SplineChart property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetSplineChart()
		{
			this.SplineChart = null;
		}

		//**********************************************************
		/// <summary>
		/// The appearance of spline area charts, which are a smoothed version of an area chart.
		/// </summary>
		[LocalizedCategory("SR_1")]
		[LocalizedDescription("SR_20")]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Infragistics.UltraChart.Resources.Appearance.SplineAreaChartAppearance SplineAreaChart
		{
			get{return (SplineAreaChartAppearance) this.chartTypeAppearance[(int) ChartType.SplineAreaChart];}
			set 
			{
				if(value == null)
				{
					value = new SplineAreaChartAppearance(this);
				}
				this.chartTypeAppearance[(int) ChartType.SplineAreaChart] = value;
				this.chartTypeAppearance[(int) ChartType.SplineAreaChart].SetComponent(this);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}

		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the SplineAreaChartAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializeSplineAreaChart()
		{
			return this.SplineAreaChart.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the SplineAreaChart property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetSplineAreaChart()
		{
			this.SplineAreaChart = null;
		}

		//**********************************************************
		/// <summary>
		/// The appearance of radar charts.
		/// </summary>
		[LocalizedCategory("SR_1")]
		[LocalizedDescription("SR_20")]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Infragistics.UltraChart.Resources.Appearance.RadarChartAppearance RadarChart
		{
			get{return (RadarChartAppearance) this.chartTypeAppearance[(int) ChartType.RadarChart];}
			set 
			{
				if(value == null)
				{
					value = new RadarChartAppearance(this);
				}
				this.chartTypeAppearance[(int) ChartType.RadarChart] = value;
				this.chartTypeAppearance[(int) ChartType.RadarChart].SetComponent(this);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}

		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the RadarChartAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializeRadarChart()
		{
			return this.RadarChart.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the RadarChart property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetRadarChart()
		{
			this.RadarChart = null;
		}

		//**********************************************************
		/// <summary>
		/// The appearance of 3D pie charts; it shares its settings with PieChart.
		/// </summary>
		[LocalizedDescription("SR_20")]
		[LocalizedCategory("SR_1")]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Infragistics.UltraChart.Resources.Appearance.PieChartAppearance PieChart3D
		{
			// Shares the PieChart slot, so PieChart and PieChart3D are the same object and setting
			// one replaces the other.
			get{return (PieChartAppearance) this.chartTypeAppearance[(int) ChartType.PieChart];}
			set 
			{
				if(value == null)
				{
					value = new PieChartAppearance(this);
				}
				this.chartTypeAppearance[(int) ChartType.PieChart] = value;
				this.chartTypeAppearance[(int) ChartType.PieChart].SetComponent(this);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}

		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the PieChartAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializePieChart3D()
		{
			return this.PieChart3D.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the PieChart3D property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetPieChart3D()
		{
			this.PieChart3D = null;
		}
		//**********************************************************
		/// <summary>
		/// The appearance of 2D bar charts.
		/// </summary>
		[LocalizedDescription("SR_21")]
		[LocalizedCategory("SR_1")]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Infragistics.UltraChart.Resources.Appearance.BarChartAppearance BarChart
		{
			get{return (BarChartAppearance) this.chartTypeAppearance[(int) ChartType.BarChart];}
			set 
			{
				if(value == null)
				{
					value = new BarChartAppearance(this);
				}
				this.chartTypeAppearance[(int) ChartType.BarChart] = value;
				this.chartTypeAppearance[(int) ChartType.BarChart].SetComponent(this);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}

		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the BarChartAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializeBarChart()
		{
			return this.BarChart.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the BarChart property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetBarChart()
		{
			this.BarChart = null;
		}
		//**********************************************************
		/// <summary>
		/// The appearance of 3D bar charts.
		/// </summary>
		[LocalizedDescription("SR_21")]
		[LocalizedCategory("SR_1")]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Infragistics.UltraChart.Resources.Appearance.BarChart3DAppearance BarChart3D
		{
			get{return (BarChart3DAppearance) this.chartTypeAppearance[(int) ChartType.BarChart3D];}
			set 
			{
				if(value == null)
				{
					value = new BarChart3DAppearance(this);
				}
				this.chartTypeAppearance[(int) ChartType.BarChart3D] = value;
				this.chartTypeAppearance[(int) ChartType.BarChart3D].SetComponent(this);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}

		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the BarChart3DAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializeBarChart3D()
		{
			return this.BarChart3D.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the BarChart3D property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetBarChart3D()
		{
			this.BarChart3D = null;
		}
		//**********************************************************
		/// <summary>
		/// The appearance of 2D column charts.
		/// </summary>
		[LocalizedDescription("SR_22")]
		[LocalizedCategory("SR_1")]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Infragistics.UltraChart.Resources.Appearance.ColumnChartAppearance ColumnChart
		{
			get{return (ColumnChartAppearance) this.chartTypeAppearance[(int) ChartType.ColumnChart];}
			set 
			{
				if(value == null)
				{
					value = new ColumnChartAppearance(this);
				}
				this.chartTypeAppearance[(int) ChartType.ColumnChart] = value;
				this.chartTypeAppearance[(int) ChartType.ColumnChart].SetComponent(this);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}

		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the ColumnChartAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializeColumnChart()
		{
			return this.ColumnChart.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the ColumnChart property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetColumnChart()
		{
			this.ColumnChart = null;
		}
		//**********************************************************
		/// <summary>
		/// The appearance of 3D column charts.
		/// </summary>
		[LocalizedDescription("SR_23")]
		[LocalizedCategory("SR_1")]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Infragistics.UltraChart.Resources.Appearance.ColumnChart3DAppearance ColumnChart3D
		{
			get{return (ColumnChart3DAppearance) this.chartTypeAppearance[(int) ChartType.ColumnChart3D];}
			set 
			{
				if(value == null)
				{
					value = new ColumnChart3DAppearance(this);
				}
				this.chartTypeAppearance[(int) ChartType.ColumnChart3D] = value;
				this.chartTypeAppearance[(int) ChartType.ColumnChart3D].SetComponent(this);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}

		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the ColumnChart3DAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		protected System.Boolean ShouldSerializeColumnChart3D()
		{
			return this.ColumnChart3D.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the ColumnChart3D property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		public void ResetColumnChart3D()
		{
			this.ColumnChart3D = null;
		}
		//**********************************************************
		/// <summary>
		/// The appearance of area charts.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		[LocalizedCategory("SR_1")]
		[LocalizedDescription("SR_24")]
		public Infragistics.UltraChart.Resources.Appearance.AreaChartAppearance AreaChart
		{
			get{return (AreaChartAppearance) this.chartTypeAppearance[(int) ChartType.AreaChart];}
			set 
			{
				if(value == null)
				{
					value = new AreaChartAppearance(this);
				}
				this.chartTypeAppearance[(int) ChartType.AreaChart] = value;
				this.chartTypeAppearance[(int) ChartType.AreaChart].SetComponent(this);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}

		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the AreaChartAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected System.Boolean ShouldSerializeAreaChart()
		{
			return this.AreaChart.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the AreaChart property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetAreaChart()
		{
			AreaChart = null;
		}
		//**********************************************************
		/// <summary>
		/// The appearance of heat map charts.
		/// </summary>
		[LocalizedDescription("SR_26")]
		[LocalizedCategory("SR_1")]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Infragistics.UltraChart.Resources.Appearance.HeatMapChartAppearance HeatMapChart
		{
			get{return (HeatMapChartAppearance) this.chartTypeAppearance[(int) ChartType.HeatMapChart];}
			set 
			{
				if(value == null)
				{
					value = new HeatMapChartAppearance(this);
				}
				this.chartTypeAppearance[(int) ChartType.HeatMapChart] = value;
				this.chartTypeAppearance[(int) ChartType.HeatMapChart].SetComponent(this);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}

		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the HeatMapChartAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected System.Boolean ShouldSerializeHeatMapChart()
		{
			return this.HeatMapChart.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the HeatMapChart property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetHeatMapChart()
		{
			HeatMapChart = null;
		}
		//**********************************************************
		/// <summary>
		/// The appearance of scatter line charts, which overlay scatter charts with lines.
		/// </summary>
		[LocalizedDescription("SR_24")]
		[LocalizedCategory("SR_1")]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Infragistics.UltraChart.Resources.Appearance.ScatterLineAppearance ScatterLineChart
		{
			get{return (ScatterLineAppearance) this.chartTypeAppearance[(int) ChartType.ScatterLineChart];}
			set 
			{
				if(value == null)
				{
					value = new ScatterLineAppearance(this);
				}
				this.chartTypeAppearance[(int) ChartType.ScatterLineChart] = value;
				this.chartTypeAppearance[(int) ChartType.ScatterLineChart].SetComponent(this);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}
		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the ScatterLineAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected System.Boolean ShouldSerializeScatterLineChart()
		{
			return this.ScatterLineChart.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the ScatterLineChart property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetScatterLineChart()
		{
			ScatterLineChart = null;
		}
		//**********************************************************
		/// <summary>
		/// The appearance of column line charts, which overlay column charts with lines.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[LocalizedDescription("SR_24")]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		[LocalizedCategory("SR_1")]
		public Infragistics.UltraChart.Resources.Appearance.ColumnLineChartAppearance ColumnLineChart
		{
			get{return (ColumnLineChartAppearance) this.chartTypeAppearance[(int) ChartType.ColumnLineChart];}
			set 
			{
				if(value == null)
				{
					value = new ColumnLineChartAppearance(this);
				}
				this.chartTypeAppearance[(int) ChartType.ColumnLineChart] = value;
				this.chartTypeAppearance[(int) ChartType.ColumnLineChart].SetComponent(this);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}
		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the ColumnLineChartAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected System.Boolean ShouldSerializeColumnLineChart()
		{
			return this.ColumnLineChart.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the ColumnLineChart property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetColumnLineChart()
		{
			ColumnLineChart = null;
		}
		//**********************************************************
		/// <summary>
		/// The appearance of 3D heat map charts; it shares its settings with HeatMapChart.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[LocalizedDescription("SR_26")]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		[LocalizedCategory("SR_1")]
		public Infragistics.UltraChart.Resources.Appearance.HeatMapChartAppearance HeatMapChart3D
		{
			// Reads and writes the HeatMapChart slot, not the HeatMapChart3D slot filled in
			// CreateAppearanceObjects. Both properties therefore expose one shared object.
			get{return (HeatMapChartAppearance) this.chartTypeAppearance[(int) ChartType.HeatMapChart];}
			set 
			{
				if(value == null)
				{
					value = new HeatMapChartAppearance(this);
				}
				this.chartTypeAppearance[(int) ChartType.HeatMapChart] = value;
				this.chartTypeAppearance[(int) ChartType.HeatMapChart].SetComponent(this);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}
		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the HeatMapChartAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected System.Boolean ShouldSerializeHeatMapChart3D()
		{
			return this.HeatMapChart3D.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the HeatMapChart3D property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetHeatMapChart3D()
		{
			HeatMapChart3D = null;
		}
		//**********************************************************
		/// <summary>
		/// The appearance of bubble charts.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[LocalizedDescription("SR_27")]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		[LocalizedCategory("SR_1")]
		public Infragistics.UltraChart.Resources.Appearance.BubbleChartAppearance BubbleChart
		{
			get{return (BubbleChartAppearance) this.chartTypeAppearance[(int) ChartType.BubbleChart];}
			set 
			{
				if(value == null)
				{
					value = new BubbleChartAppearance(this);
				}
				this.chartTypeAppearance[(int) ChartType.BubbleChart] = value;
				this.chartTypeAppearance[(int) ChartType.BubbleChart].SetComponent(this);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}

		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the BubbleChartAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected System.Boolean ShouldSerializeBubbleChart()
		{
			return this.BubbleChart.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the BubbleChart property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetBubbleChart()
		{
			BubbleChart = null;
		}
		//**********************************************************
		/// <summary>
		/// The appearance of candle stick charts.
		/// </summary>
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[LocalizedCategory("SR_1")]
		[LocalizedDescription("SR_29")]
		public Infragistics.UltraChart.Resources.Appearance.CandleChartAppearance CandleChart
		{
			get{return (CandleChartAppearance) this.chartTypeAppearance[(int) ChartType.CandleChart];}
			set 
			{
				if(value == null)
				{
					value = new CandleChartAppearance(this);
				}
				this.chartTypeAppearance[(int) ChartType.CandleChart] = value;
				this.chartTypeAppearance[(int) ChartType.CandleChart].SetComponent(this);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}

		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the CandleChartAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected System.Boolean ShouldSerializeCandleChart()
		{
			return this.CandleChart.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the CandleChart property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetCandleChart()
		{
			CandleChart = null;
		}
		//**********************************************************

		/// <summary>
		/// The appearance and behavior of the tooltips of the chart.
		/// </summary>
		[LocalizedCategory("SR_1")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[LocalizedDescription("SR_30")]
		[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
		public Infragistics.UltraChart.Resources.Appearance.WinTooltipAppearance Tooltips
		{
			get { return tooltipAppearance; }
			set 
			{
				if(value == null)
				{
					value = new Infragistics.UltraChart.Resources.Appearance.WinTooltipAppearance(this);
				}
				this.tooltipAppearance = value;
				this.tooltipAppearance.SetComponent(this);
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}

		//*********************************************************
		/// <summary>
		/// Determines whether to serialize the specified property of the WinTooltipAppearance object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraWinChart control's default value for this property.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected System.Boolean ShouldSerializeTooltips()
		{
			return this.tooltipAppearance.ShouldSerialize();
		}
		//*********************************************************
		/// <summary>
		/// Resets the Tooltips property to the default value for Infragistics UltraWinChart. 
		/// NOTE: This method does NOT apply to other instances of UltraWinChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetTooltips()
		{
			Tooltips = null;
		}

		//**********************************************************
		/// <summary>
		/// Called when the chart type changes.
		/// Determines the set of appearance objects which are relevant to the current chart type;
		/// only those appear in the Properties Window.
		/// </summary>
		private void UpdateComponentDesigner()
		{
			// Builds the list of per-type appearance properties that the designer hides. It starts
			// with every ChartType name plus StackChart and removes the ones that apply. For
			// example, Stack3DColumnChart keeps StackChart, ColumnChart and Stack3DColumnChart
			// visible. ColumnLineChart keeps ColumnLineChart, LineChart and TimeAxisStyle.
			Infragistics.UltraChart.Shared.Styles.ChartType type = this.chartType;

			this.propsToRemove.Clear();
			this.propsToRemove.AddRange(System.Enum.GetNames(typeof(Infragistics.UltraChart.Shared.Styles.ChartType)));
			this.propsToRemove.Add("StackChart");

			String chartString = type.ToString();

			// Name matching is case-insensitive and looks for substrings, so any type name
			// containing "stack" takes this branch.
			if(chartString.ToLower().IndexOf("stack")>-1)
			{
				propsToRemove.Remove("StackChart");
				if(chartString.ToLower().IndexOf("bar")>-1)
				{
					propsToRemove.Remove("BarChart");
				}
				else if(chartString.ToLower().IndexOf("column")>-1)
				{
					propsToRemove.Remove("ColumnChart");
				}
			}
			if(type==ChartType.ColumnLineChart || type == ChartType.ScatterLineChart)
			{
				propsToRemove.Remove("LineChart");
				propsToRemove.Remove("TimeAxisStyle");
			}
			// Names that are not in the list are ignored by ArrayList.Remove, so a type with no
			// matching property raises no error.
			propsToRemove.Remove(chartString);

			// Makes the property grid fetch descriptors again so the new hidden set takes effect
			// immediately.
			System.ComponentModel.TypeDescriptor.Refresh(this);
		}

		private void SendEvents(Primitive p, int signal,MouseEventArgs e)
		{
			ChartDataEventArgs ev;

			// Hit-testing is done again at the click point and only when a handler is attached, so
			// with no listeners a click costs no lookup.
			if (ChartDataClicked != null && ChartDataClicked.GetInvocationList().Length >0)
			{
				ev = ((IChartComponent) this).GetChartInfoFromPoint(new Point(e.X, e.Y));

				if (ev != null) this.OnChartDataClicked(ev);
			}
		}
		//*********************************************************
		private void PositionsCrossHair(Primitive p, int signal,MouseEventArgs e)
		{
			// Only stores the position and repaints. Paint draws the crosshair later, using its
			// own checks for chart type.
			if(!this.chartCore.Is3D && this.EnableCrossHair)
			{
				this.crossHair.hairx = e.X;
				this.crossHair.hairy = e.Y;

				((IChartComponent) this).Invalidate(CacheLevel.Redraw);
			}
		}
		//*********************************************************
		private void ProcessTooltip(Primitive p, int signal, MouseEventArgs e)
		{
			// Does nothing until OnLoad has created the tooltip window.
			if (tooltip != null)
			{
				if((StateMove & signal) > 0)
				{
					tooltip.SetLocation(new Point(e.X, e.Y ) );
				}
				if( (StatePrimOut & signal) > 0)
				{
					tooltip.Hide();
					HideHilight();
				}

				if(p != null)
				{
					// Hover shows the tooltip only in PrimHover mode, and a press shows it only in
					// MouseClick mode.
					if( ((StatePrimOver & signal) > 0 && tooltipAppearance.Display == TooltipDisplay.PrimHover) ||
						((StatePrimLmb & signal) > 0 && tooltipAppearance.Display == TooltipDisplay.MouseClick))
					{
						if(!tooltipAppearance.UseControl)
						{
							// Primitives from another chart type, such as the line part of a
							// composite chart, hide the tooltip instead of showing stale text.
							if(this.chartCore.ChartType == p.Chart)
							{
								SceneGraph sc = new SceneGraph();
								this.ttplayer.FillSceneGraph(sc, p);
								this.ShowHilight(p,signal,e);

								// The tooltip is shown only when the layer produced text. It is
								// sized to the text bounds before it becomes visible.
								if(ttplayer.Text != string.Empty)
								{
									tooltip.Bounds = ttplayer.GetOuterBounds();
									tooltip.Show();

									tooltip.Scene = sc;
								}
							}
							else
							{
								this.tooltip.Hide();
								HideHilight();
							}
						}
						else
						{
							// With a user control as tooltip the layer does not build a scene
							// here. ttplayer.Text then still holds whatever the layer produced
							// last.
							this.ShowHilight(p,signal,e);

							if(ttplayer.Text != string.Empty)
							{
								this.tooltip.Show();
							}
						}
					} 
				}
			}
		}

		protected override void OnLoad(System.EventArgs e)
		{
			base.OnLoad (e);

			// Set before UpdateComponentDesigner so later chart-type changes refresh the designer
			// list too.
			this.ultraChartReady = true;

			this.UpdateComponentDesigner();

			// Created here rather than in the constructor, so tooltip stays null while the control
			// has no parent form. Every use checks for null.
			this.tooltip = new IGWinTooltip();
			this.tooltip.Attach(this);
			this.tooltip.Size = new Size(500,500);
			this.tooltip.Hide();

			this.tooltip.Renderer = this.renderCSForAdornments;

			this.tooltipAppearance.TooltipControl = this.tooltip;
		}

		void IChartComponent.ResetDemoData()
		{
			this.chartCore.ResetDemoData();
		}

		#region IChartComponent Members

		object Infragistics.UltraChart.Resources.IChartComponent.GetProperty(string propName)
		{
			return DVS.DigAndGetProperty(propName, this);
		}

		object Infragistics.UltraChart.Resources.IChartComponent.SetProperty(string propName, object newValue)
		{
			return DVS.DigAndSetProperty(propName, this, newValue);
		}

		void Infragistics.UltraChart.Resources.IChartComponent.Invalidate(Infragistics.UltraChart.Shared.Styles.CacheLevel cacheLevel)
		{
			// The level is stored so Paint knows how much to redo. A later, cheaper call before
			// the paint overwrites an earlier Recreate only at this field. chartCore.Dirty, set
			// only in the default branch, still forces the rebuild.
			this.cacheLevel = cacheLevel;

			switch (cacheLevel)
			{
				// Horizon and Redraw only repaint over the cached chart image, which is enough for
				// the highlight and the crosshair.
				case CacheLevel.Horizon: 
				case CacheLevel.Redraw: 
					this.Invalidate();
					break;
				case CacheLevel.Cellar: 
					this.Invalidate();
					break;
				// Recreate and any other level drop the adornment highlight and mark the core
				// dirty, so the next paint rebuilds the scene graph.
				default:
					if(this.adornmentLayer != null)
					{
						this.adornmentLayer.highlightPrimitive = null;
						this.adornmentLayer.Clear();
					}
					this.chartCore.Dirty = true;
					this.Invalidate();
					break;
			}
		}

		void IChartComponent.ResizeAll()
		{
			this.chartCore.ResizeAllLayers();
		}

		Infragistics.UltraChart.Shared.Events.ChartDataEventArgs Infragistics.UltraChart.Resources.IChartComponent.GetChartInfoFromPoint(System.Drawing.Point point)
		{
			Infragistics.UltraChart.Core.Primitives.Primitive p= this.chartCore.GetChartPrimitiveFromPoint(point);

			return this.chartCore.GetChartInfoFromPrimitive(p);
		}

		/// <summary>
		/// Rebinds every layer to this control and core, for example after LayerHash has been
		/// replaced through the Layer property.
		/// </summary>
		public void InvalidateLayers()
		{
			foreach (object obj in chartCore.LayerHash.Keys)
			{
				((ILayer) chartCore.LayerHash[obj]).ChartCore = this.chartCore;

				((ILayer) chartCore.LayerHash[obj]).ChartComponent = this;
			}
			this.Invalidate();
			this.chartCore.Invalidate();
		}

		Infragistics.UltraChart.Shared.Styles.ChartType Infragistics.UltraChart.Resources.IChartComponent.ChartType
		{
			get
			{
				return this.getChartType();	
			}
		}

		Infragistics.UltraChart.Resources.Appearance.ChartAppearance Infragistics.UltraChart.Resources.IChartComponent.GetChartAppearance(Infragistics.UltraChart.Resources.Appearance.ChartAppearanceTypes appearanceType)
		{
			switch (appearanceType)
			{
				case ChartAppearanceTypes.Area:
					return this.chartTypeAppearance[(int) ChartType.AreaChart];
				case ChartAppearanceTypes.Axis:
					return this.gridAppearance.X;
				case ChartAppearanceTypes.Axis2:
					return this.gridAppearance.X2;
				case ChartAppearanceTypes.AxisY:
					return this.gridAppearance.Y;
				case ChartAppearanceTypes.AxisY2:
					return this.gridAppearance.Y2;
				case ChartAppearanceTypes.AxisZ:
					return this.gridAppearance.Z;
				case ChartAppearanceTypes.AxisZ2:
					return this.gridAppearance.Z2;
				case ChartAppearanceTypes.Bar:
					return this.chartTypeAppearance[(int) ChartType.BarChart];
				case ChartAppearanceTypes.Bar3D:
					return this.chartTypeAppearance[(int) ChartType.BarChart3D];
				case ChartAppearanceTypes.Border:
					return this.borderAppearance;
				case ChartAppearanceTypes.Bubble:
					return this.chartTypeAppearance[(int) ChartType.BubbleChart];
				case ChartAppearanceTypes.Color:
					return this.colorAppearance;
				case ChartAppearanceTypes.Column:
					return this.chartTypeAppearance[(int) ChartType.ColumnChart];
				case ChartAppearanceTypes.Column3D:
					return this.chartTypeAppearance[(int) ChartType.ColumnChart3D];
				case ChartAppearanceTypes.Data:
					return this.dataAppearance;
				case ChartAppearanceTypes.HeatMap:
					return this.chartTypeAppearance[(int) ChartType.HeatMapChart];
				case ChartAppearanceTypes.Legend:
					return this.legendAppearance;
				case ChartAppearanceTypes.Line:
					return this.chartTypeAppearance[(int) ChartType.LineChart];
				case ChartAppearanceTypes.Pie:
					return this.chartTypeAppearance[(int) ChartType.PieChart];
				case ChartAppearanceTypes.Radar:
					return this.chartTypeAppearance[(int) ChartType.RadarChart];
				case ChartAppearanceTypes.ScatterPlot:
					return this.chartTypeAppearance[(int) ChartType.ScatterChart];
				case ChartAppearanceTypes.TitleBottom:
					return this.titleAppearance[(int) TitleLocation.Bottom];
				case ChartAppearanceTypes.TitleLeft:
					return this.titleAppearance[(int) TitleLocation.Left];
				case ChartAppearanceTypes.TitleRight:
					return this.titleAppearance[(int) TitleLocation.Right];
				case ChartAppearanceTypes.TitleTop:
					return this.titleAppearance[(int) TitleLocation.Top];
				case ChartAppearanceTypes.Tooltip:
					return this.tooltipAppearance;
				case ChartAppearanceTypes.View3D:
					return this.view3dAppearance;
				case ChartAppearanceTypes.Candle:
					return this.chartTypeAppearance[(int) ChartType.CandleChart];
				case ChartAppearanceTypes.AxisMain:
					return this.gridAppearance;
				case ChartAppearanceTypes.Stack:
					return this.stackAppearance;
				case ChartAppearanceTypes.Doughnut:
					return this.chartTypeAppearance[(int) ChartType.DoughnutChart];
				case ChartAppearanceTypes.Spline:
					return this.chartTypeAppearance[(int) ChartType.SplineChart];
				case ChartAppearanceTypes.SplineArea:
					return this.chartTypeAppearance[(int) ChartType.SplineAreaChart];
				case ChartAppearanceTypes.ColumnLine:
					return this.chartTypeAppearance[(int) ChartType.ColumnLineChart];
				case ChartAppearanceTypes.ScatterLine:
					return this.chartTypeAppearance[(int) ChartType.ScatterLineChart];
				case ChartAppearanceTypes.Skin:
					return this.colorAppearance.Skin;
				case ChartAppearanceTypes.DrillDown:
					return this.drillDownAppearance;
				default:
					return null;
			}
		}

		void Infragistics.UltraChart.Resources.IChartComponent.OnAppearanceChanged()
		{
			// Outside the designer, changes are not reported anywhere. Inside it, reporting marks
			// the form as modified so the change is serialized.
			if (this.DesignMode)
			{
				System.ComponentModel.Design.IComponentChangeService ics = this.GetService(typeof(System.ComponentModel.Design.IComponentChangeService)) as System.ComponentModel.Design.IComponentChangeService;
				if (ics != null)
				{
					ics.OnComponentChanged(this, null, null, null);
				}
			}
		}

		public bool IsDesignMode()
		{
			return this.DesignMode;
		}

		object Infragistics.UltraChart.Resources.IChartComponent.GetComponentInfo()
		{
			return this.propsToRemove;
		}

		void Infragistics.UltraChart.Resources.IChartComponent.Subscribe(String evtName, EventHandler handler)
		{
			// The first character selects the action: "+" attaches and "-" detaches. Unknown names
			// are ignored without error.
			if (evtName.StartsWith("+"))
			{
				switch (evtName)
				{
					case "+ChartTypeChanged":
						this.ChartTypeChanged += new ChartTypeChangedEventHandler(handler);
						break;
					default:
						break;
				}
			}
			else if (evtName.StartsWith("-"))
			{
				switch (evtName)
				{
					case "-ChartTypeChanged":
						this.ChartTypeChanged -= new ChartTypeChangedEventHandler(handler);
						break;
					default:
						break;
				}
			}
		}

		#endregion

		#region IUltraLicensedComponent Members

		/// <summary>
		/// The License property.
		/// </summary>
		UltraLicense IUltraLicensedComponent.License
		{
			get
			{
				return this.license;
			}
		}

		#endregion

		/// <summary>
		/// Shows license information about the UltraChart component.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[EditorAttribute(typeof(Infragistics.Win.UltraWinChart.WinChartHelper.Shared.AboutDialogEditor), typeof(System.Drawing.Design.UITypeEditor))]
		[EditorBrowsable(EditorBrowsableState.Never)]
		[ParenthesizePropertyName(true)]
		[DesignOnly(true)]
		[LocalizedDescription("SR_32")]
		[LocalizedCategory("SR_1")]
		public object About
		{
			get
			{
				return null;
			}
		}

		/// <summary>
		/// Tests which primitive is underneath the passed point. 
		/// </summary>
		/// <param name="p">Point to check for primitive underneath.</param>
		/// <returns>Primitive underneath provided point. Returns null if 
		/// nothing is underneath.</returns>
		private Primitive HitTest(Point p)
		{
			// 3D hit-testing asks the renderer, because only it knows the projected geometry. 2D
			// asks the core's scene.
			Primitive ret = null;
			if(this.chartCore.Is3D)
			{
				return this.renderCS.device3d.HitTest(p);
			}
			else
			{
				ret = this.chartCore.GetChartPrimitiveFromPoint(p);
				
				// Outside the plot area, primitives that carry a data value are ignored, so data
				// drawn past the inner bounds does not react. Primitives without a value, such as
				// scrollbar parts, still do.
				if(!this.IsInsideRect(p.X, p.Y, this.adornmentLayer.GetInnerBounds()))
				{
					if(ret != null)
					{
						if (ret.Value != null)
						{
							ret = null;
						}
					}
				}
				return ret;
			}
		}

		protected override void OnKeyDown(KeyEventArgs e)
		{
			if(this.chartCore.Is3D)
			{
				// Only Alt with no other modifier enables 3D rotate and zoom.
				if(e.Modifiers == System.Windows.Forms.Keys.Alt)
				{
					this.DFAState |= StateControl;
				}
			}
			base.OnKeyDown (e);
		}
		protected override void OnKeyUp(KeyEventArgs e)
		{
			// Any key release clears the control bit, even if Alt is still held.
			this.DFAState &= ~StateControl;
			base.OnKeyUp (e);
		}

		protected override void OnMouseMove(MouseEventArgs e)
		{
			this.DFAState |= StateMove;
			processState(e);
			base.OnMouseMove (e);
		}

		protected override void OnMouseWheel(MouseEventArgs e)
		{
			this.DFAState |= StateScroll;
			processState(e);
			base.OnMouseWheel (e);
		}

		protected override void OnMouseDown(MouseEventArgs e)
		{
			this.DFAState |= StateDown;
			processState(e);
			base.OnMouseDown (e);
		}

		protected override void OnMouseUp(MouseEventArgs e)
		{
			this.DFAState |= StateUp;
			processState(e);
			// Runs after processState, so the final release is dispatched before the repeater
			// stops.
			StopRepeating();
			base.OnMouseUp (e);
		}

		protected override void OnMouseLeave(EventArgs e)
		{
			if(tooltip != null)
				tooltip.Hide();
			base.OnMouseLeave (e);
		}
		
		protected override void OnLostFocus(EventArgs e)
		{
			// Losing focus is handled like the mouse leaving. This calls the base OnMouseLeave,
			// which raises MouseLeave but does not hide the tooltip.
			base.OnMouseLeave (e);
		}

		internal int DFAState = StateStart;

		/// <summary>
		/// All primitive bits together. Any of them means a handler may need to run.
		/// </summary>
		int ValidEndSignalMask = StatePrimOver | StatePrimOut | StatePrimLmb | StatePrimMove |
			StatePrimScroll | StatePrimClick | StatePrimRelease;
		int ValidTooltipSignalMask = 
			StateMove | StatePrimOver | StatePrimOut | StatePrimLmb;
		int ValidEventSignalMask = StatePrimClick;
		int ValidXhairSignalMask = StateMove;

		private int prevx, prevy;
		private float xtheta, ytheta, scale;

		/// <summary>
		/// Drives all mouse handling as a small state machine over the bit flags in DFAState. Raw
		/// input bits (move, scroll, down, up, control) come from the overrides. The switch below
		/// turns them into primitive bits (over, out, press, move, scroll, release, click) and
		/// calls itself once more, so one mouse event can run this method two or three levels deep.
		/// </summary>
		private void processState(MouseEventArgs e)
		{
			// Dispatches to interaction handlers only when some primitive bit is set. The two
			// exact combinations press+move and press+up are left out because the switch below
			// first turns them into StatePrimMove and StatePrimRelease, and those are dispatched
			// on the next pass.
			if((this.ValidEndSignalMask & this.DFAState) > 0 && this.DFAState != (StatePrimLmb | StateMove) && this.DFAState != (StatePrimLmb | StateUp))
			{
				// A press on a primitive, with nothing else set, starts the repeater. Holding the
				// button fires the same handler again and again until OnMouseUp calls
				// StopRepeating.
				if(this.DFAState == StatePrimLmb)
				{
					this.RepeatMouseDown.Parameters[0] = this.PrimitiveUnderConsideration;
					this.RepeatMouseDown.Parameters[1] = (InteractionEvent)this.DFAState;
					this.RepeatMouseDown.Parameters[2] = e;
					this.RepeatMouseDown.Repeating = true;
				}

				// On a leave signal PrimitiveUnderConsideration already holds the new primitive or
				// null, so the handler must get OldPrimitive, the one the mouse just left.
				if(this.DFAState != StatePrimOut)
				{
					TerminateEventSignal(this.PrimitiveUnderConsideration, (InteractionEvent)this.DFAState, e);
					ProcessCustomTooltip(this.PrimitiveUnderConsideration, (InteractionEvent)this.DFAState, e);
				}
				else
				{
					TerminateEventSignal(this.OldPrimitive, (InteractionEvent)this.DFAState, e);
					ProcessCustomTooltip(this.OldPrimitive, (InteractionEvent)this.DFAState, e);
				}
			}
			// Tooltip, click events and crosshair each run only when their own mask matches.
			// Several of them can run on the same pass.
			if((this.DFAState & this.ValidTooltipSignalMask) > 0)
			{
				ProcessTooltip (PrimitiveUnderConsideration, this.DFAState, e);
			}
			if((this.DFAState & this.ValidEventSignalMask) > 0)
			{
				SendEvents(PrimitiveUnderConsideration, this.DFAState, e);
			}
			if((this.DFAState & this.ValidXhairSignalMask) > 0)
			{
				PositionsCrossHair(PrimitiveUnderConsideration, this.DFAState, e);
			}
			if((this.DFAState & StatePrimOver) > 0)
			{
				ChartDataEventArgs ev;

				if (DataItemOver != null && DataItemOver.GetInvocationList().Length > 0)
				{
					ev = ((IChartComponent) this).GetChartInfoFromPoint(new Point(e.X, e.Y));

					if (ev != null) this.OnDataItemOver(ev);
				}
			}
			// When nothing is under the pointer any more, the leave event falls back to data from
			// OldPrimitive so handlers still learn which item was left. OldPrimitive is cleared
			// only after this pass returns.
			if((this.DFAState & StatePrimOut) > 0)
			{
				ChartDataEventArgs ev;

				if (DataItemOut != null && DataItemOut.GetInvocationList().Length > 0)
				{
					ev = ((IChartComponent) this).GetChartInfoFromPoint(new Point(e.X, e.Y));

					if (ev != null) 
						this.OnDataItemOut(ev);
					else
					{
						ev = chartCore.GetChartInfoFromPrimitive(this.OldPrimitive);
						this.OnDataItemOut(ev);
					}
				}
			}

			// The switch works on a copy taken before the transient bits are cleared, so the
			// recursive calls below start from a clean state. Only StateControl and StatePrimLmb
			// carry over to the next event.
			int tmpDFAState = this.DFAState;

			//Reset variables we do not want hanging past this
			this.DFAState &= ~StateScroll;
			this.DFAState &= ~StateMove;
			this.DFAState &= ~StateDown;
			this.DFAState &= ~StateUp;
			this.DFAState &= ~StatePrimOver;
			this.DFAState &= ~StatePrimOut;
			this.DFAState &= ~StatePrimMove;
			this.DFAState &= ~StatePrimScroll;
			this.DFAState &= ~StatePrimClick;
			this.DFAState &= ~StatePrimRelease;

			// Cases match the exact combined value, not single bits. For example, control held
			// during a move gives StateControl|StateMove, which is the rotate case and never the
			// plain hover case.
			switch (tmpDFAState)
			{
				// A value of zero here can only come from an event that set no raw bit. A hit is
				// then treated as a click.
				case StateStart:
					PrimitiveUnderConsideration = HitTest(new Point(e.X, e.Y));
					if (PrimitiveUnderConsideration != null)
					{
						this.DFAState |= StatePrimClick;
						processState(e);
					}
					break;

				// Leaving the old primitive is signalled before entering the new one, so with two
				// adjacent primitives DataItemOut fires before DataItemOver. OldPrimitive is
				// updated only after each nested pass.
				case StateMove: 
					PrimitiveUnderConsideration = HitTest(new Point(e.X, e.Y));	
					if(OldPrimitive != PrimitiveUnderConsideration)
					{
						if(OldPrimitive != null)
						{
							this.DFAState |= StatePrimOut;
							processState(e);
							this.OldPrimitive = null;
						}
						if (PrimitiveUnderConsideration != null)
						{
							this.DFAState |= StatePrimOver;
							processState(e);
							this.OldPrimitive = PrimitiveUnderConsideration;
						}
					}
					break;

				// Drag rotation while Alt is held on a 3D chart. Dragging across the full width
				// turns the view by 360 degrees. For example, with a width of 400 and a vertical
				// move of 20 pixels, XRotation changes by 20*360/400 = 18 degrees. The previous
				// position is stored even when no rotation happens, so the next delta is measured
				// from here.
				case StateControl | StateMove:
					if(this.chartCore.Is3D && (e.Button == MouseButtons.Left))
					{
						// The vertical mouse delta is divided by Width and the horizontal delta by
						// Height, as written.
						xtheta += ((prevy - e.Y) * 360f) / this.Width;
						ytheta += ((prevx - e.X) * 360f) / this.Height;
						view3dAppearance.XRotation = xtheta;
						view3dAppearance.YRotation = ytheta;
						((IChartComponent) this).Invalidate(CacheLevel.Recreate);
					}
					prevx = e.X;
					prevy = e.Y;
					break;

				case StateScroll:
					PrimitiveUnderConsideration = HitTest(new Point(e.X, e.Y));
					if (PrimitiveUnderConsideration != null)
					{
						this.DFAState |= StatePrimScroll;
						processState(e);
					}
					break;

				// Wheel zoom while Alt is held on a 3D chart. Each notch changes the scale by
				// D_View3DScaleDelta. Zooming out stops once the scale is no longer greater than
				// one delta, so the scale never drops to zero or below through this path.
				case StateControl | StateScroll:
					if(this.chartCore.Is3D)
					{
						float delta = DefaultConstants.D_View3DScaleDelta;
						this.scale = this.view3dAppearance.Scale;

						if(e.Delta < 0)
						{
							if(this.scale > delta)
							{
								scale -= delta;
							}
						}
						else
						{
							scale += delta;
						}
						view3dAppearance.Scale = this.scale;
						((IChartComponent) this).Invalidate(CacheLevel.Recreate);
					}
					break;

				case StateDown:
					PrimitiveUnderConsideration = HitTest(new Point(e.X, e.Y));
					if (PrimitiveUnderConsideration != null)
					{
						this.DFAState |= StatePrimLmb;
						processState(e);
					}
					break;

				// Alt+press records the anchor point and the current rotation and scale. The
				// rotate case above starts from these values, not from stale ones.
				case StateControl | StateDown:
					prevx = e.X;
					prevy = e.Y;
					if(this.chartCore.Is3D)
					{
						xtheta = view3dAppearance.XRotation;
						ytheta = view3dAppearance.YRotation;
						scale = this.view3dAppearance.Scale;
					}
					break;

				case StatePrimLmb | StateMove:
					PrimitiveUnderConsideration = HitTest(new Point(e.X, e.Y));
					if (PrimitiveUnderConsideration != null)
					{
						this.DFAState |= StatePrimMove;
						processState(e);
					}
					break;

				// Pressed bit is cleared here so that releasing ends the press. A release over a
				// primitive becomes StatePrimRelease, and the StatePrimRelease case below turns
				// that into a click.
				case StatePrimLmb | StateUp:
					this.DFAState &= ~StatePrimLmb;
					PrimitiveUnderConsideration = HitTest(new Point(e.X, e.Y));
					if (PrimitiveUnderConsideration != null)
					{
						this.DFAState |= StatePrimRelease;
						processState(e);
					}
					break;

				// Release is always followed by a click signal. A click therefore reaches the
				// handlers and ChartDataClicked only when the button goes up over a primitive.
				case StatePrimRelease:
					this.DFAState |= StatePrimClick;
					processState(e);
					break;

				default:
					break;
			}
		}
		#region Interaction Support

		private void TerminateEventSignal(Primitive p, InteractionEvent ie, MouseEventArgs e)
		{
			if (p != null)
			{
				// With drill-down enabled, a click drills down and no interaction handler runs.
				if ((int)ie == StatePrimClick && this.drillDownAppearance.Enabled)
					this.drillDownAppearance.DrillDownHandler(p.Path, ((IChartComponent) this).GetChartInfoFromPoint(new Point(e.X, e.Y)));
				else
					if (p.Path != null)
					{
						Delegate handler = null;
						// Only the first element whose mask and pattern match is used, so the
						// array order decides priority.
						foreach (InteractionElement ip in Interactions)
						{
							if (((int) ip.FireMask & (int)ie) > 0 && ip.FireExp.Match(p.Path).Success)
							{
								handler = ip.Handler;
								break;
							}
						}
						// Handlers are called with the primitive, the signal and the mouse
						// arguments. A signature mismatch shows up only when the handler is
						// called.
						if (handler != null)
							handler.DynamicInvoke(new object[] { p, ie, e });
					}
			}
		}

		private void SetupRepeater()
		{
			this.RepeatMouseDown = new Repeater();
			// Repeat intervals come from ExpDecay. Parameters hold the primitive, signal and mouse
			// arguments that are passed again on each repeat.
			this.RepeatMouseDown.DelayClass = new ExpDecay();
			this.RepeatMouseDown.Repeating = false;
			this.RepeatMouseDown.Parameters = new Object[3];
			this.RepeatMouseDown.Function = new RepeaterHandler(this.TerminateEventSignal);
		}

		private void StopRepeating()
		{
			this.RepeatMouseDown.Repeating = false;
		}

		private void SetupCustomTooltips()
		{
			this.CustomTooltips = new InteractionElement[]
				{
					new InteractionElement((InteractionEvent)StatePrimOver, new Regex(@"ScrollBar.Scroll"), "Please use thumwheel to scroll."),
					new InteractionElement((InteractionEvent)StatePrimOver, new Regex(@"ScrollBar.Scale"), "Please use thumwheel to scale.\nOr click on +/-")
				};
		}

		private void ProcessCustomTooltip(Primitive p, InteractionEvent ie, MouseEventArgs e)
		{
		}

		private void SetupInteractions()
		{
			// Press and wheel both drive scrollbar parts. The patterns are unanchored regexes
			// matched against the primitive path, so any path containing the text matches. In a
			// regex an unescaped "." matches any character.
			this.Interactions = new InteractionElement[]
				{
					new InteractionElement((InteractionEvent)(StatePrimLmb | StatePrimScroll), new Regex(@"ScrollBar.Scroll.BoxBottomRight"), new InteractionHandler(this.HandleScroll)),
					new InteractionElement((InteractionEvent)(StatePrimLmb | StatePrimScroll), new Regex(@"ScrollBar.Scroll.BoxTopLeft"), new InteractionHandler(this.HandleScroll)),
					new InteractionElement((InteractionEvent)(StatePrimLmb | StatePrimScroll), new Regex(@"ScrollBar.Scale.Plus"), new InteractionHandler(this.HandlePlusMinus)),
					new InteractionElement((InteractionEvent)(StatePrimLmb | StatePrimScroll), new Regex(@"ScrollBar.Scale.Minus"), new InteractionHandler(this.HandlePlusMinus))
				};

			HilightPE = new PaintElement();
			HilightPE.Fill = Color.Yellow;
		}

		internal int lastX = 0;
		internal int lastY = 0;
		const double ScaleDelta = 0.05;
		object HandleScroll(object sender, InteractionEvent ie, MouseEventArgs e)
		{
			Layer chl = (Layer) ((Primitive) sender).Layer;
			AxisAppearance aap = (AxisAppearance) chl.GetAppearance();

			// Without a wheel, the arrow that was hit sets the direction: the bottom-right box
			// moves forward. A wheel event uses its direction instead: scrolling down moves
			// forward.
			bool dir = ((Primitive) sender).Path.IndexOf("BoxBottomRight") > -1;

			if ((int)ie == StatePrimScroll)
				dir = e.Delta < 0 ? true : false;

			// Scroll is a fraction from 0 to 1 moved in steps of ScaleDelta. For example, 0.5
			// becomes 0.55 and 0.98 is capped at 1.
			double newscroll = aap.ScrollScale.Scroll + ((dir ? 1 : -1) * ScaleDelta);
			if (newscroll < 0) newscroll = 0;
			if (newscroll > 1) newscroll = 1;

			aap.ScrollScale.Scroll = newscroll;

			((IChartComponent)this).Invalidate(CacheLevel.Recreate);

			return null;
		}
		object HandlePlusMinus(object sender, InteractionEvent ie, MouseEventArgs e)
		{
			Layer chl = (Layer) ((Primitive) sender).Layer;
			AxisAppearance aap = (AxisAppearance) chl.GetAppearance();

			bool dir = ((Primitive) sender).Path.IndexOf("Scale.Plus") > -1;

			if ((int)ie == StatePrimScroll)
				dir = e.Delta < 0 ? true : false;

			// Plus zooms in by lowering Scale. For example, 0.3 goes to 0.25.
			double newscale = aap.ScrollScale.Scale + ((dir ? -1 : 1) * ScaleDelta);
			if (newscale < 0) newscale = 0;
			// A full-range scale shows everything, so the scroll offset is reset to 0.
			if (newscale >= 1)
			{
				newscale = 1;
				aap.ScrollScale.Scroll = 0;
			}

			aap.ScrollScale.Scale = newscale;

			((IChartComponent)this).Invalidate(CacheLevel.Recreate);

			return null;
		}

		object ScrollerDrag(object sender, InteractionEvent ie, MouseEventArgs e)
		{
			// A press records the start point. A press while moving adjusts the scale by one step
			// per event, whatever the distance moved.
			if ((int)ie == StatePrimLmb)
			{
				lastX = e.X;
				lastY = e.Y;
			}
			else if ((int)ie == (StatePrimLmb | StatePrimMove))
			{
				int curX = e.X;
				int curY = e.Y;

				Layer chl = (Layer) ((Primitive) sender).Layer;
				AxisAppearance aap = (AxisAppearance) chl.GetAppearance();

				bool dir = ((Primitive) sender).Path.IndexOf("Scale.Plus") > -1;

				double newscale = aap.ScrollScale.Scale + ((dir ? -1 : 1) * ScaleDelta);
				if (newscale < 0) newscale = 0;
				if (newscale > 1) newscale = 1;
				aap.ScrollScale.Scale = newscale;

				((IChartComponent)this).Invalidate(CacheLevel.Recreate);
			}

			return null;
		}
		#endregion

		#region Events

		/// <summary>
		/// The event raised when the developer flags the chart data as invalid.
		/// </summary>
		public event InvalidDataEventHandler invalidData = null;

		///<summary>The event raised when a data element in the chart, such as a slice of a pie chart, is clicked.</summary>
		[LocalizedCategory("SR_1")]
		[LocalizedDescription("SR_2")]
		public event ChartDataClickedEventHandler ChartDataClicked = null;

		/// <summary>
		/// The event is raised when a drill down element in the chart, e.g. a pie, is clicked
		/// </summary>
		[LocalizedCategory("SR_1")]
		[LocalizedDescription("SR_2")]
		public event DrillDownEventHandler DrilledDown = null;

		/// <summary>
		/// The event raised when the mouse moves over a data element of the chart
		/// such as a slice of a pie chart.
		/// </summary>
		[LocalizedCategory("SR_1")]
		[LocalizedDescription("SR_2")]
		public event DataItemOverEventHandler DataItemOver = null;

		/// <summary>
		/// The event raised when the mouse moves off a data element
		/// such as a slice of a pie.
		/// </summary>
		[LocalizedCategory("SR_1")]
		[LocalizedDescription("SR_2")]
		public event DataItemOutEventHandler DataItemOut = null;

		/// <summary>
		/// Raised when the ChartType property is changed.
		/// </summary>
		private event ChartTypeChangedEventHandler ChartTypeChanged = null;
		#endregion

		#region On events
		/// <summary>
		/// Called when the <see cref="ChartDataClicked"/> event is raised.
		/// </summary>
		/// <param name="e">The event parameters</param>
		protected void OnChartDataClicked(ChartDataEventArgs e)
		{
			if (this.ChartDataClicked != null) this.ChartDataClicked(this, e);
		}

		/// <summary>
		/// Called when the <see cref="DataItemOver"/> event is raised.
		/// </summary>
		/// <param name="e">The event parameters</param>
		protected void OnDataItemOver(ChartDataEventArgs e)
		{
			if (this.DataItemOver != null) this.DataItemOver(this, e);
		}

		/// <summary>
		/// Called when the <see cref="DataItemOut"/> event is raised.
		/// </summary>
		/// <param name="e">The event parameters</param>
		protected void OnDataItemOut(ChartDataEventArgs e)
		{
			if (this.DataItemOut != null) this.DataItemOut(this, e);
		}

		/// <summary>
		/// Called when the <see cref="invalidData"/> event is raised.
		/// </summary>
		/// <param name="info">The message describing the problem</param>
		protected void OnInvalidData(String info)
		{
			if (this.invalidData != null) this.invalidData(this, info);
		}

		/// <summary>
		/// Called when the <see cref="DrilledDown"/> event is raised.
		/// </summary>
		/// <param name="e">The event parameters</param>
		protected void OnDrilledDown(ChartDataEventArgs e)
		{
			if (this.DrilledDown != null) this.DrilledDown(this, e);
		}
		
		#endregion On events

		#region Public methods.
		/// <summary>
		/// Saves the chart as an image to the file at the given path.
		/// </summary>
		/// <param name="filePath"></param>
		/// <param name="imageType"></param>
		public void SaveTo(System.String filePath, System.Drawing.Imaging.ImageFormat imageType)
		{
			try
			{
				// The file is closed only on success. If writing to the stream throws, the stream
				// is left open.
				FileStream fs  = System.IO.File.Create(filePath);
				this.SaveTo(fs, imageType);
				fs.Close();
			}
			catch (Infragistics.UltraChart.Shared.Exceptions.PathInvalidException pie)
			{
				throw pie;
			}	
			catch(System.Exception ex)
			{
				throw ex;
			}
		}
		/// <summary>
		/// Flags validity of data. If the developer determines data is invalid,
		/// the developer can provide the validity flag as well as a message to notify
		/// the user via the invalidData event that is raised.
		/// </summary>
		/// <param name="validity">bool determining validity of chart data</param>
		/// <param name="invalidMessage">A message sometimes sent to notify the user about validity problem</param>
		public void DataValidity(bool validity, System.String invalidMessage)
		{
			if(!validity)
			{
				OnInvalidData(invalidMessage);
			}
		}

		/// <summary>
		/// Saves the chart as an image in the output stream that is passed to it.
		/// </summary>
		/// <param name="stream"></param>
		/// <param name="imageType"></param>
		public void SaveTo(System.IO.Stream stream, System.Drawing.Imaging.ImageFormat imageType)
		{
			// Re-lays out the chart at the control size and renders it fresh, so the saved image
			// matches the screen even if no paint has happened yet.
			chartCore.SetSize(Width, Height);

			chartCore.DrawChart();

			renderCS.device3d.WorldTransform = this.stackXform;
			renderCS.RenderChart(this.chartCore.SceneGraph,this.Width, this.Height);

			try
			{
				Bitmap b = renderCS.GetImage();

				b.Save(stream,imageType); 
			}
			catch(Infragistics.UltraChart.Shared.Exceptions.PathInvalidException pie)
			{
				throw pie;
			}
			catch(System.Exception ex )
			{
				throw ex;
			}
		}
		#endregion

		/// <summary>
		/// Serializes the config of this control
		/// </summary>
		/// <param name="component"> The object that implements the support for serialization</param>
		/// <param name="filePath"> The xml file containing the config</param>
		public void SaveLayout(Object component, String filePath)
		{
			XmlPersist.Persist(component, filePath);
		}
		/// <summary>
		/// Serializes the config of this control
		/// </summary>
		/// <param name="component"> The object that implements the support for serialization</param>
		/// <param name="textWriter"> The writer receiving the config</param>
		public void SaveLayout(Object component, System.IO.TextWriter textWriter)
		{
			XmlPersist.Persist(component, textWriter);
		}
		/// <summary>
		/// Serializes the config of this control
		/// </summary>
		/// <param name="component"> The object that implements the support for serialization</param>
		/// <param name="xmlW"> The xml writer receiving the config</param>
		public void SaveLayout(Object component, XmlTextWriter xmlW)
		{
			XmlPersist.Persist(component, xmlW);
		}

		/// <summary>
		/// Deserializes a config
		/// </summary>
		/// <param name="component"> The object that implements the support for serialization and deserialization</param>
		/// <param name="filePath"> The file containing the config</param>
		public void LoadLayout(Object component, String filePath)
		{
			XmlPersist.UnPersist(component, filePath);
		}

		/// <summary>
		/// Deserializes a config
		/// </summary>
		/// <param name="component"> The object that implements the support for serialization and deserialization</param>
		/// <param name="streamReader"> The reader containing the config</param>
		public void LoadLayout(Object component, System.IO.StreamReader streamReader)
		{
			XmlPersist.UnPersist(component, streamReader);
		}
		/// <summary>
		/// Deserializes a config
		/// </summary>
		/// <param name="component"> The object that implements the support for serialization and deserialization</param>
		/// <param name="xmlW"> The xml reader containing the config</param>
		public void LoadLayout(Object component, XmlTextReader xmlW)
		{
			XmlPersist.UnPersist(component, xmlW);
		}

		#region Non-supported base class members
		/// <summary>
		/// This member is not supported.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public new bool CausesValidation
		{
			get { return base.CausesValidation; }
			set { base.CausesValidation = value; }
		}

		/// <summary>See Control.Font for details.</summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public override Font Font
		{
			get { return base.Font; }
			set { base.Font = value; }
		}

		/// <summary>
		/// The hashtable used to store layers.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[LocalizedDescription("SR_43")]
		[LocalizedCategory("SR_1")]
		[Browsable(false)]
		public System.Collections.Hashtable Layer
		{
			get {return this.chartCore.LayerHash;}
			set {this.chartCore.LayerHash = value;}
		}		

		/// <summary>
		/// This member is not supported.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public override System.Drawing.Color ForeColor
		{
			get { return base.ForeColor; }
			set { base.ForeColor = value; }
		}

		/// <summary>
		/// This member is not supported.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public override bool AutoScroll
		{
			get { return base.AutoScroll; }
			set { base.AutoScroll = value; }
		}

		/// <summary>
		/// This member is not supported.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public new System.Drawing.Size AutoScrollMargin
		{
			get { return base.AutoScrollMargin; }
			set { base.AutoScrollMargin = value; }
		}

		/// <summary>
		/// This member is not supported.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public new System.Drawing.Point AutoScrollPosition
		{
			get { return base.AutoScrollPosition; }
			set { base.AutoScrollPosition = value; }
		}

		/// <summary>
		/// This member is not supported.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public new System.Drawing.Size AutoScrollMinSize
		{
			get { return base.AutoScrollMinSize; }
			set { base.AutoScrollMinSize = value; }
		}

		/// <summary>
		/// The string array to store layer indices.
		/// </summary>
		[LocalizedCategory("SR_1")]
		[LocalizedDescription("SR_44")]
		public System.String [] UserLayerIndex
		{
			get {return userLayerIndex;}
			set 
			{
				// Null is ignored, so the previous array is kept.
				if(value != null)
				{
					userLayerIndex = value;
				}
			}
		}
		private String [] userLayerIndex;

		/// <summary>
		/// This member is not supported.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public new int TabIndex
		{
			get { return base.TabIndex; }
			set { base.TabIndex = value; }
		}
		
		/// <summary>
		/// This member is not supported.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public new bool TabStop
		{
			get { return base.TabStop; }
			set { base.TabStop = value; }
		}

		/// <summary>
		/// This member is not supported.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public new event System.EventHandler TabIndexChanged;

		/// <summary>
		/// This member is not supported.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public new event System.EventHandler TabStopChanged;

		/// <summary>
		/// This member is not supported.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public new event System.EventHandler Enter;

		/// <summary>
		/// This member is not supported.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public new event System.EventHandler Leave;

		/// <summary>
		/// This member is not supported.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public new event System.EventHandler Validating;

		/// <summary>
		/// This member is not supported.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public new event System.EventHandler Validated;

		/// <summary>
		/// This member is not supported.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public new event System.EventHandler CausesValidationChanged;

		/// <summary>
		/// This member is not supported.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public new event System.EventHandler TextChanged;

		/// <summary>
		/// This member is not supported.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public new event System.EventHandler KeyDown;

		/// <summary>
		/// This member is not supported.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public new event System.EventHandler KeyPress;

		/// <summary>
		/// This member is not supported.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public new event System.EventHandler KeyUp;

		#endregion

		#region Primitives

		/// <summary>
		/// Exposes the collection of rendered primitives.
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Infragistics.UltraChart.Core.IProvidePrimitives Primitives
		{
			get
			{
				// Reflects the scene graph of the most recent draw. The chart can rebuild it
				// during any later paint, print or save.
				return this.chartCore.SceneGraph;
			}
		}
		#endregion Primitives		

		#region LocalProps
		/// <summary>
		/// The image used for the scroll bars of the chart.
		/// </summary>
		[TypeConverter(typeof(System.Drawing.ImageConverter))]
		[LocalizedDescription("SR_41")]
		[LocalizedCategory("SR_1")]
		public System.Drawing.Bitmap ScrollBarImage
		{
			get
			{
				return this.chartCore.SkinImage;
			}
			set
			{
				this.chartCore.SkinImage = value;
				((IChartComponent) this).Invalidate(CacheLevel.Recreate);
			}
		}

		/// <summary>
		/// Determines whether to serialize the specified property of the UltraChart object.
		/// </summary>
		/// <returns>true, if values for this property should be serialized; otherwise, false, if value is same as the Infragistics UltraChart control's default value for this property.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected System.Boolean ShouldSerializeScrollBarImage()
		{
			// Serialized only when a scrollbar image has been set.
			return this.chartCore.SkinImage != null; 
		}
		/// <summary>
		/// Resets the ScrollBarImage property to the default value for Infragistics UltraChart. 
		/// NOTE: This method does NOT apply to other instances of UltraChart. 
		/// This method applies only to the instance that calls it. 
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetScrollBarImage()
		{
			ScrollBarImage = null;
		}

		#endregion
	}
}
