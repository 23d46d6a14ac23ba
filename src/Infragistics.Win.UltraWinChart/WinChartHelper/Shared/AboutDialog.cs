/*
 * Builds an About window for a licensed component: the constructor stores the component,
 * InitializeComponent lays out the controls with placeholder text, and the Load handler replaces
 * that text with license data and localized strings before fading the window in. Load checks the
 * component's type and its License first, then fills the product-information panel and the three
 * feature comments, and hides rows whose header text is empty. Paint handlers draw a vertical blue
 * gradient behind the form and the information panel. Hover handlers tint one feature's title,
 * text and bullet together, and the Layout handler packs the bottom link row left to right.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Diagnostics;
using System.Drawing.Drawing2D;
using System.Reflection;

namespace Infragistics.Win.UltraWinChart.WinChartHelper.Shared
{
	[EditorBrowsable(EditorBrowsableState.Never)]
	public sealed class AboutDialog : System.Windows.Forms.Form
	{
		private LinkLabel linkLabel1;
		private Label label1;
        private Button cmdOK;
		private Label lblProductName;
		private Label lblComponentName;
		/// <summary>
		/// Source of every value shown in the information panel. It is read only in About_Load, and
		/// it must be non-null there, because its GetType is the first call made.
		/// </summary>
		private IUltraLicensedComponent licensedComponent;
		private Label lblProductKey;
		private Label lblUserName;
		private Label lblVersion;
		private Label lblStatus;
        private Label lblCompanyName;
        private PictureBox pictureBox1;
        private Label lblExpirationDate;
        private Button cmdCxl;
        private Label lblCommentsTitle;
        private Label lblComment1Title;
        private Label lblComment2Title;
        private Label lblComment2Text;
        private Label lblComment3Text;
        private Label lblComment1Text;
        private Label lblComment3Title;
        private Label lblCommentsSummary;
		private Label lblComment1Bullet;
        private Label lblComment2Bullet;
        private Label lblComment3Bullet;
        private Label labelProductInformationHeader;
        private Label labelProductKeyHeader;
        private Label labelRegisteredToHeader;
        private Label labelVersionHeader;
        private Label labelStatusHeader;
        private Label labelExpirationHeader;
        private Label labelVisitUsAt;
        private Panel panelProductInformation;
        private Panel panelHeader;
        private LinkLabel linkLabelSecondary;
		private Label lblSecondaryLink;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Address opened by the primary link. The link's visible text is assigned separately in
		/// InitializeComponent, so changing this field does not change what the label displays.
		/// </summary>
		private readonly string defaultInfragisticsURL = "http://www.infragistics.example";	

		/// <summary>
		/// Created by FadeIn and disposed by the tick handler once the form is fully opaque. It
		/// stays null until Load runs.
		/// </summary>
		private System.Windows.Forms.Timer fadeInTimer = null;

		public AboutDialog(IUltraLicensedComponent licensedComponent)
		{
            // Stored before InitializeComponent. Nothing reads it until the Load event, so the
            // order of these two lines does not matter to the layout.
            this.licensedComponent = licensedComponent;

			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}


		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(AboutDialog));
            this.cmdOK = new System.Windows.Forms.Button();
            this.panelHeader = new System.Windows.Forms.Panel();
            this.lblComponentName = new System.Windows.Forms.Label();
            this.lblProductName = new System.Windows.Forms.Label();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.label1 = new System.Windows.Forms.Label();
            this.linkLabel1 = new System.Windows.Forms.LinkLabel();
            this.lblCommentsTitle = new System.Windows.Forms.Label();
            this.lblComment2Text = new System.Windows.Forms.Label();
            this.lblComment3Text = new System.Windows.Forms.Label();
            this.lblComment1Text = new System.Windows.Forms.Label();
            this.lblCommentsSummary = new System.Windows.Forms.Label();
            this.lblComment1Title = new System.Windows.Forms.Label();
            this.lblComment2Title = new System.Windows.Forms.Label();
            this.lblComment3Title = new System.Windows.Forms.Label();
            this.panelProductInformation = new System.Windows.Forms.Panel();
            this.labelProductInformationHeader = new System.Windows.Forms.Label();
            this.labelProductKeyHeader = new System.Windows.Forms.Label();
            this.lblProductKey = new System.Windows.Forms.Label();
            this.labelRegisteredToHeader = new System.Windows.Forms.Label();
            this.lblUserName = new System.Windows.Forms.Label();
            this.labelVersionHeader = new System.Windows.Forms.Label();
            this.lblVersion = new System.Windows.Forms.Label();
            this.lblStatus = new System.Windows.Forms.Label();
            this.labelStatusHeader = new System.Windows.Forms.Label();
            this.lblCompanyName = new System.Windows.Forms.Label();
            this.labelExpirationHeader = new System.Windows.Forms.Label();
            this.lblExpirationDate = new System.Windows.Forms.Label();
            this.labelVisitUsAt = new System.Windows.Forms.Label();
            this.cmdCxl = new System.Windows.Forms.Button();
            this.lblComment1Bullet = new System.Windows.Forms.Label();
            this.lblComment2Bullet = new System.Windows.Forms.Label();
            this.lblComment3Bullet = new System.Windows.Forms.Label();
            this.lblSecondaryLink = new System.Windows.Forms.Label();
            this.linkLabelSecondary = new System.Windows.Forms.LinkLabel();
            this.panelHeader.SuspendLayout();
            this.panelProductInformation.SuspendLayout();
            this.SuspendLayout();
            // 
            // cmdOK
            // 
            this.cmdOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdOK.BackColor = System.Drawing.Color.Transparent;
            this.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
            this.cmdOK.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.cmdOK.ForeColor = System.Drawing.Color.Cyan;
            this.cmdOK.Location = new System.Drawing.Point(466, 326);
            this.cmdOK.Name = "cmdOK";
            this.cmdOK.Size = new System.Drawing.Size(84, 28);
            this.cmdOK.TabIndex = 1;
            this.cmdOK.Text = "OK";
            this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
            // 
            // panelHeader
            // 
            this.panelHeader.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(236)), ((System.Byte)(233)), ((System.Byte)(216)));
            this.panelHeader.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                                      this.lblComponentName,
                                                                                      this.lblProductName,
                                                                                      this.pictureBox1});
            this.panelHeader.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelHeader.Name = "panelHeader";
            this.panelHeader.Size = new System.Drawing.Size(562, 65);
            this.panelHeader.TabIndex = 0;
            this.panelHeader.Paint += new System.Windows.Forms.PaintEventHandler(this.panel1_Paint);
            // 
            // lblComponentName
            // 
            this.lblComponentName.BackColor = System.Drawing.Color.Transparent;
            this.lblComponentName.Font = new System.Drawing.Font("Tahoma", 13F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.lblComponentName.Location = new System.Drawing.Point(29, 37);
            this.lblComponentName.Name = "lblComponentName";
            this.lblComponentName.Size = new System.Drawing.Size(355, 21);
            this.lblComponentName.TabIndex = 2;
            this.lblComponentName.Text = "Component Name";
            this.lblComponentName.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
            // 
            // lblProductName
            // 
            this.lblProductName.BackColor = System.Drawing.Color.Transparent;
            this.lblProductName.Font = new System.Drawing.Font("Arial", 18F, System.Drawing.FontStyle.Bold);
            this.lblProductName.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblProductName.Location = new System.Drawing.Point(9, 4);
            this.lblProductName.Name = "lblProductName";
            this.lblProductName.Size = new System.Drawing.Size(375, 29);
            this.lblProductName.TabIndex = 1;
            this.lblProductName.Text = "Product Name";
            // 
            // pictureBox1
            // 
            this.pictureBox1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.pictureBox1.Image = ((System.Drawing.Bitmap)(resources.GetObject("pictureBox1.Image")));
            this.pictureBox1.Location = new System.Drawing.Point(419, 17);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(121, 33);
            this.pictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pictureBox1.TabIndex = 3;
            this.pictureBox1.TabStop = false;
            // 
            // label1
            // 
            this.label1.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.label1.BackColor = System.Drawing.Color.Transparent;
            this.label1.Font = new System.Drawing.Font("Tahoma", 12F, System.Drawing.FontStyle.Bold);
            this.label1.Location = new System.Drawing.Point(124, 368);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(167, 20);
            this.label1.TabIndex = 3;
            this.label1.Text = "Infragistics, Inc.";
            // 
            // linkLabel1
            // 
            this.linkLabel1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.linkLabel1.AutoSize = true;
            this.linkLabel1.BackColor = System.Drawing.Color.Transparent;
            this.linkLabel1.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.linkLabel1.ForeColor = System.Drawing.Color.Cyan;
            this.linkLabel1.LinkColor = System.Drawing.Color.Cyan;
            this.linkLabel1.Location = new System.Drawing.Point(70, 336);
            this.linkLabel1.Name = "linkLabel1";
            this.linkLabel1.Size = new System.Drawing.Size(143, 14);
            this.linkLabel1.TabIndex = 4;
            this.linkLabel1.TabStop = true;
            this.linkLabel1.Text = "http://www.infragistics.example";
            this.linkLabel1.VisitedLinkColor = System.Drawing.Color.Cyan;
            this.linkLabel1.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkLabel1_LinkClicked);
            this.linkLabel1.MouseEnter += new System.EventHandler(this.linkLabel1_MouseEnter);
            this.linkLabel1.MouseLeave += new System.EventHandler(this.linkLabel1_MouseLeave);
            // 
            // lblCommentsTitle
            // 
            this.lblCommentsTitle.BackColor = System.Drawing.Color.Transparent;
            this.lblCommentsTitle.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.lblCommentsTitle.ForeColor = System.Drawing.Color.WhiteSmoke;
            this.lblCommentsTitle.Location = new System.Drawing.Point(14, 77);
            this.lblCommentsTitle.Name = "lblCommentsTitle";
            this.lblCommentsTitle.Size = new System.Drawing.Size(322, 31);
            this.lblCommentsTitle.TabIndex = 7;
            this.lblCommentsTitle.Text = "All Infragistics WinForms components include support for:";
            // 
            // lblComment2Text
            // 
            this.lblComment2Text.BackColor = System.Drawing.Color.Transparent;
            this.lblComment2Text.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.lblComment2Text.ForeColor = System.Drawing.Color.WhiteSmoke;
            this.lblComment2Text.Location = new System.Drawing.Point(176, 163);
            this.lblComment2Text.Name = "lblComment2Text";
            this.lblComment2Text.Size = new System.Drawing.Size(160, 40);
            this.lblComment2Text.TabIndex = 7;
            this.lblComment2Text.Text = "this is a multi-line description for feature 2 (up to 3 lines of text)";
            this.lblComment2Text.MouseEnter += new System.EventHandler(this.lblComment2Text_MouseEnter);
            this.lblComment2Text.MouseLeave += new System.EventHandler(this.lblComment2Text_MouseLeave);
            // 
            // lblComment3Text
            // 
            this.lblComment3Text.BackColor = System.Drawing.Color.Transparent;
            this.lblComment3Text.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.lblComment3Text.ForeColor = System.Drawing.Color.WhiteSmoke;
            this.lblComment3Text.Location = new System.Drawing.Point(176, 211);
            this.lblComment3Text.Name = "lblComment3Text";
            this.lblComment3Text.Size = new System.Drawing.Size(160, 40);
            this.lblComment3Text.TabIndex = 7;
            this.lblComment3Text.Text = "this is a multi-line description for feature 3 (up to 3 lines of text)";
            this.lblComment3Text.MouseEnter += new System.EventHandler(this.lblComment3Text_MouseEnter);
            this.lblComment3Text.MouseLeave += new System.EventHandler(this.lblComment3Text_MouseLeave);
            // 
            // lblComment1Text
            // 
            this.lblComment1Text.BackColor = System.Drawing.Color.Transparent;
            this.lblComment1Text.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.lblComment1Text.ForeColor = System.Drawing.Color.WhiteSmoke;
            this.lblComment1Text.Location = new System.Drawing.Point(176, 115);
            this.lblComment1Text.Name = "lblComment1Text";
            this.lblComment1Text.Size = new System.Drawing.Size(160, 40);
            this.lblComment1Text.TabIndex = 7;
            this.lblComment1Text.Text = "this is a multi-line description for feature 1.  (up to 3 lines of text)";
            this.lblComment1Text.MouseEnter += new System.EventHandler(this.lblComment1Text_MouseEnter);
            this.lblComment1Text.MouseLeave += new System.EventHandler(this.lblComment1Text_MouseLeave);
            // 
            // lblCommentsSummary
            // 
            this.lblCommentsSummary.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.lblCommentsSummary.BackColor = System.Drawing.Color.Transparent;
            this.lblCommentsSummary.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.lblCommentsSummary.ForeColor = System.Drawing.Color.WhiteSmoke;
            this.lblCommentsSummary.Location = new System.Drawing.Point(14, 270);
            this.lblCommentsSummary.Name = "lblCommentsSummary";
            this.lblCommentsSummary.Size = new System.Drawing.Size(322, 56);
            this.lblCommentsSummary.TabIndex = 7;
            this.lblCommentsSummary.Text = "This a multi-line area where a bunch of descriptive text can be placed.  Four lin" +
                "es of text can fit comfortably here. asd as das d asd asd as d as da sd as da s" +
                " das da sd as da sd as da sd as da sd as da sd asd a sd asd as da";
            // 
            // lblComment1Title
            // 
            this.lblComment1Title.BackColor = System.Drawing.Color.Transparent;
            this.lblComment1Title.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.lblComment1Title.ForeColor = System.Drawing.Color.WhiteSmoke;
            this.lblComment1Title.Location = new System.Drawing.Point(48, 115);
            this.lblComment1Title.Name = "lblComment1Title";
            this.lblComment1Title.Size = new System.Drawing.Size(120, 32);
            this.lblComment1Title.TabIndex = 7;
            this.lblComment1Title.Text = "Feature 1";
            this.lblComment1Title.MouseEnter += new System.EventHandler(this.lblComment1Title_MouseEnter);
            this.lblComment1Title.MouseLeave += new System.EventHandler(this.lblComment1Title_MouseLeave);
            // 
            // lblComment2Title
            // 
            this.lblComment2Title.BackColor = System.Drawing.Color.Transparent;
            this.lblComment2Title.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.lblComment2Title.ForeColor = System.Drawing.Color.WhiteSmoke;
            this.lblComment2Title.Location = new System.Drawing.Point(48, 163);
            this.lblComment2Title.Name = "lblComment2Title";
            this.lblComment2Title.Size = new System.Drawing.Size(120, 32);
            this.lblComment2Title.TabIndex = 7;
            this.lblComment2Title.Text = "Feature 2";
            this.lblComment2Title.MouseEnter += new System.EventHandler(this.lblComment2Title_MouseEnter);
            this.lblComment2Title.MouseLeave += new System.EventHandler(this.lblComment2Title_MouseLeave);
            // 
            // lblComment3Title
            // 
            this.lblComment3Title.BackColor = System.Drawing.Color.Transparent;
            this.lblComment3Title.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.lblComment3Title.ForeColor = System.Drawing.Color.WhiteSmoke;
            this.lblComment3Title.Location = new System.Drawing.Point(48, 211);
            this.lblComment3Title.Name = "lblComment3Title";
            this.lblComment3Title.Size = new System.Drawing.Size(120, 32);
            this.lblComment3Title.TabIndex = 7;
            this.lblComment3Title.Text = "Feature 3";
            this.lblComment3Title.MouseEnter += new System.EventHandler(this.lblComment3Title_MouseEnter);
            this.lblComment3Title.MouseLeave += new System.EventHandler(this.lblComment3Title_MouseLeave);
            // 
            // panelProductInformation
            // 
            this.panelProductInformation.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.panelProductInformation.BackColor = System.Drawing.Color.Transparent;
            this.panelProductInformation.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                                                  this.labelProductInformationHeader,
                                                                                                  this.labelProductKeyHeader,
                                                                                                  this.lblProductKey,
                                                                                                  this.labelRegisteredToHeader,
                                                                                                  this.lblUserName,
                                                                                                  this.labelVersionHeader,
                                                                                                  this.lblVersion,
                                                                                                  this.lblStatus,
                                                                                                  this.labelStatusHeader,
                                                                                                  this.lblCompanyName,
                                                                                                  this.labelExpirationHeader,
                                                                                                  this.lblExpirationDate});
            this.panelProductInformation.Location = new System.Drawing.Point(344, 74);
            this.panelProductInformation.Name = "panelProductInformation";
            this.panelProductInformation.Size = new System.Drawing.Size(208, 222);
            this.panelProductInformation.TabIndex = 9;
            this.panelProductInformation.Paint += new System.Windows.Forms.PaintEventHandler(this.panel2_Paint);
            // 
            // labelProductInformationHeader
            // 
            this.labelProductInformationHeader.BackColor = System.Drawing.Color.Transparent;
            this.labelProductInformationHeader.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.labelProductInformationHeader.ForeColor = System.Drawing.Color.Silver;
            this.labelProductInformationHeader.Location = new System.Drawing.Point(8, 8);
            this.labelProductInformationHeader.Name = "labelProductInformationHeader";
            this.labelProductInformationHeader.Size = new System.Drawing.Size(176, 16);
            this.labelProductInformationHeader.TabIndex = 7;
            this.labelProductInformationHeader.Text = "Product Information";
            // 
            // labelProductKeyHeader
            // 
            this.labelProductKeyHeader.BackColor = System.Drawing.Color.Transparent;
            this.labelProductKeyHeader.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.labelProductKeyHeader.ForeColor = System.Drawing.Color.Silver;
            this.labelProductKeyHeader.Location = new System.Drawing.Point(8, 128);
            this.labelProductKeyHeader.Name = "labelProductKeyHeader";
            this.labelProductKeyHeader.Size = new System.Drawing.Size(144, 16);
            this.labelProductKeyHeader.TabIndex = 7;
            this.labelProductKeyHeader.Text = "PRODUCT KEY";
            // 
            // lblProductKey
            // 
            this.lblProductKey.BackColor = System.Drawing.Color.Transparent;
            this.lblProductKey.Font = new System.Drawing.Font("Tahoma", 7F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.lblProductKey.ForeColor = System.Drawing.Color.Silver;
            this.lblProductKey.Location = new System.Drawing.Point(16, 144);
            this.lblProductKey.Name = "lblProductKey";
            this.lblProductKey.Size = new System.Drawing.Size(184, 16);
            this.lblProductKey.TabIndex = 7;
            this.lblProductKey.Text = "N/A";
            // 
            // labelRegisteredToHeader
            // 
            this.labelRegisteredToHeader.BackColor = System.Drawing.Color.Transparent;
            this.labelRegisteredToHeader.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.labelRegisteredToHeader.ForeColor = System.Drawing.Color.Silver;
            this.labelRegisteredToHeader.Location = new System.Drawing.Point(8, 160);
            this.labelRegisteredToHeader.Name = "labelRegisteredToHeader";
            this.labelRegisteredToHeader.Size = new System.Drawing.Size(144, 16);
            this.labelRegisteredToHeader.TabIndex = 7;
            this.labelRegisteredToHeader.Text = "REGISTERED TO";
            // 
            // lblUserName
            // 
            this.lblUserName.BackColor = System.Drawing.Color.Transparent;
            this.lblUserName.Font = new System.Drawing.Font("Tahoma", 7F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.lblUserName.ForeColor = System.Drawing.Color.Silver;
            this.lblUserName.Location = new System.Drawing.Point(16, 176);
            this.lblUserName.Name = "lblUserName";
            this.lblUserName.Size = new System.Drawing.Size(184, 16);
            this.lblUserName.TabIndex = 7;
            this.lblUserName.Text = "N/A";
            // 
            // labelVersionHeader
            // 
            this.labelVersionHeader.BackColor = System.Drawing.Color.Transparent;
            this.labelVersionHeader.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.labelVersionHeader.ForeColor = System.Drawing.Color.Silver;
            this.labelVersionHeader.Location = new System.Drawing.Point(8, 64);
            this.labelVersionHeader.Name = "labelVersionHeader";
            this.labelVersionHeader.Size = new System.Drawing.Size(144, 16);
            this.labelVersionHeader.TabIndex = 7;
            this.labelVersionHeader.Text = "VERSION";
            // 
            // lblVersion
            // 
            this.lblVersion.BackColor = System.Drawing.Color.Transparent;
            this.lblVersion.Font = new System.Drawing.Font("Tahoma", 7F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.lblVersion.ForeColor = System.Drawing.Color.Silver;
            this.lblVersion.Location = new System.Drawing.Point(16, 80);
            this.lblVersion.Name = "lblVersion";
            this.lblVersion.Size = new System.Drawing.Size(184, 16);
            this.lblVersion.TabIndex = 7;
            this.lblVersion.Text = "9999.9999.9999.9999";
            // 
            // lblStatus
            // 
            this.lblStatus.BackColor = System.Drawing.Color.Transparent;
            this.lblStatus.Font = new System.Drawing.Font("Tahoma", 7F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.lblStatus.ForeColor = System.Drawing.Color.White;
            this.lblStatus.Location = new System.Drawing.Point(16, 48);
            this.lblStatus.Name = "lblStatus";
            this.lblStatus.Size = new System.Drawing.Size(184, 16);
            this.lblStatus.TabIndex = 7;
            this.lblStatus.Text = "XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX";
            // 
            // labelStatusHeader
            // 
            this.labelStatusHeader.BackColor = System.Drawing.Color.Transparent;
            this.labelStatusHeader.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.labelStatusHeader.ForeColor = System.Drawing.Color.Silver;
            this.labelStatusHeader.Location = new System.Drawing.Point(8, 32);
            this.labelStatusHeader.Name = "labelStatusHeader";
            this.labelStatusHeader.Size = new System.Drawing.Size(144, 16);
            this.labelStatusHeader.TabIndex = 7;
            this.labelStatusHeader.Text = "STATUS";
            // 
            // lblCompanyName
            // 
            this.lblCompanyName.BackColor = System.Drawing.Color.Transparent;
            this.lblCompanyName.Font = new System.Drawing.Font("Tahoma", 7F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.lblCompanyName.ForeColor = System.Drawing.Color.Silver;
            this.lblCompanyName.Location = new System.Drawing.Point(16, 192);
            this.lblCompanyName.Name = "lblCompanyName";
            this.lblCompanyName.Size = new System.Drawing.Size(184, 16);
            this.lblCompanyName.TabIndex = 7;
            // 
            // labelExpirationHeader
            // 
            this.labelExpirationHeader.BackColor = System.Drawing.Color.Transparent;
            this.labelExpirationHeader.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.labelExpirationHeader.ForeColor = System.Drawing.Color.Silver;
            this.labelExpirationHeader.Location = new System.Drawing.Point(8, 96);
            this.labelExpirationHeader.Name = "labelExpirationHeader";
            this.labelExpirationHeader.Size = new System.Drawing.Size(144, 16);
            this.labelExpirationHeader.TabIndex = 7;
            this.labelExpirationHeader.Text = "EXPIRATION";
            // 
            // lblExpirationDate
            // 
            this.lblExpirationDate.BackColor = System.Drawing.Color.Transparent;
            this.lblExpirationDate.Font = new System.Drawing.Font("Tahoma", 7F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.lblExpirationDate.ForeColor = System.Drawing.Color.Silver;
            this.lblExpirationDate.Location = new System.Drawing.Point(16, 112);
            this.lblExpirationDate.Name = "lblExpirationDate";
            this.lblExpirationDate.Size = new System.Drawing.Size(184, 16);
            this.lblExpirationDate.TabIndex = 7;
            this.lblExpirationDate.Text = "N/A";
            // 
            // labelVisitUsAt
            // 
            this.labelVisitUsAt.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.labelVisitUsAt.AutoSize = true;
            this.labelVisitUsAt.BackColor = System.Drawing.Color.Transparent;
            this.labelVisitUsAt.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.labelVisitUsAt.ForeColor = System.Drawing.Color.WhiteSmoke;
            this.labelVisitUsAt.Location = new System.Drawing.Point(14, 336);
            this.labelVisitUsAt.Name = "labelVisitUsAt";
            this.labelVisitUsAt.Size = new System.Drawing.Size(53, 14);
            this.labelVisitUsAt.TabIndex = 7;
            this.labelVisitUsAt.Text = "Visit us at";
            // 
            // cmdCxl
            // 
            this.cmdCxl.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.cmdCxl.Location = new System.Drawing.Point(344, 368);
            this.cmdCxl.Name = "cmdCxl";
            this.cmdCxl.Size = new System.Drawing.Size(80, 32);
            this.cmdCxl.TabIndex = 10;
            this.cmdCxl.TabStop = false;
            this.cmdCxl.Text = "Cancel";
            // 
            // lblComment1Bullet
            // 
            this.lblComment1Bullet.BackColor = System.Drawing.Color.WhiteSmoke;
            this.lblComment1Bullet.Location = new System.Drawing.Point(32, 118);
            this.lblComment1Bullet.Name = "lblComment1Bullet";
            this.lblComment1Bullet.Size = new System.Drawing.Size(8, 8);
            this.lblComment1Bullet.TabIndex = 11;
            // 
            // lblComment2Bullet
            // 
            this.lblComment2Bullet.BackColor = System.Drawing.Color.WhiteSmoke;
            this.lblComment2Bullet.Location = new System.Drawing.Point(32, 166);
            this.lblComment2Bullet.Name = "lblComment2Bullet";
            this.lblComment2Bullet.Size = new System.Drawing.Size(8, 8);
            this.lblComment2Bullet.TabIndex = 11;
            // 
            // lblComment3Bullet
            // 
            this.lblComment3Bullet.BackColor = System.Drawing.Color.WhiteSmoke;
            this.lblComment3Bullet.Location = new System.Drawing.Point(32, 214);
            this.lblComment3Bullet.Name = "lblComment3Bullet";
            this.lblComment3Bullet.Size = new System.Drawing.Size(8, 8);
            this.lblComment3Bullet.TabIndex = 11;
            // 
            // lblSecondaryLink
            // 
            this.lblSecondaryLink.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.lblSecondaryLink.AutoSize = true;
            this.lblSecondaryLink.BackColor = System.Drawing.Color.Transparent;
            this.lblSecondaryLink.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.lblSecondaryLink.ForeColor = System.Drawing.Color.WhiteSmoke;
            this.lblSecondaryLink.Location = new System.Drawing.Point(224, 336);
            this.lblSecondaryLink.Name = "lblSecondaryLink";
            this.lblSecondaryLink.Size = new System.Drawing.Size(53, 14);
            this.lblSecondaryLink.TabIndex = 12;
            this.lblSecondaryLink.Text = "Visit us at";
            // 
            // linkLabelSecondary
            // 
            this.linkLabelSecondary.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.linkLabelSecondary.AutoSize = true;
            this.linkLabelSecondary.BackColor = System.Drawing.Color.Transparent;
            this.linkLabelSecondary.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.linkLabelSecondary.ForeColor = System.Drawing.Color.Cyan;
            this.linkLabelSecondary.LinkColor = System.Drawing.Color.Cyan;
            this.linkLabelSecondary.Location = new System.Drawing.Point(280, 336);
            this.linkLabelSecondary.Name = "linkLabelSecondary";
            this.linkLabelSecondary.Size = new System.Drawing.Size(143, 14);
            this.linkLabelSecondary.TabIndex = 13;
            this.linkLabelSecondary.TabStop = true;
            this.linkLabelSecondary.Text = "http://www.infragistics.example";
            this.linkLabelSecondary.VisitedLinkColor = System.Drawing.Color.Cyan;
            this.linkLabelSecondary.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkLabelSecondary_LinkClicked);
            // 
            // AboutDialog
            // 
            this.AcceptButton = this.cmdOK;
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.BackColor = System.Drawing.Color.Blue;
            this.CancelButton = this.cmdCxl;
            this.ClientSize = new System.Drawing.Size(562, 365);
            this.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                          this.linkLabelSecondary,
                                                                          this.lblSecondaryLink,
                                                                          this.lblComment1Bullet,
                                                                          this.cmdCxl,
                                                                          this.panelProductInformation,
                                                                          this.lblCommentsTitle,
                                                                          this.linkLabel1,
                                                                          this.label1,
                                                                          this.cmdOK,
                                                                          this.panelHeader,
                                                                          this.lblComment2Text,
                                                                          this.lblComment3Text,
                                                                          this.lblComment1Text,
                                                                          this.lblCommentsSummary,
                                                                          this.lblComment1Title,
                                                                          this.lblComment2Title,
                                                                          this.lblComment3Title,
                                                                          this.labelVisitUsAt,
                                                                          this.lblComment2Bullet,
                                                                          this.lblComment3Bullet});
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "AboutDialog";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "About";
            this.Load += new System.EventHandler(this.About_Load);
            this.Layout += new System.Windows.Forms.LayoutEventHandler(this.AboutDialog_Layout);
            this.Paint += new System.Windows.Forms.PaintEventHandler(this.AboutDialog_Paint);
            this.panelHeader.ResumeLayout(false);
            this.panelProductInformation.ResumeLayout(false);
            this.ResumeLayout(false);

        }
		#endregion

		private void cmdOK_Click(object sender, System.EventArgs e)
		{
			Close();
		}

		private void linkLabel1_LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
		{
			linkLabel1.LinkVisited = true;
			Process.Start(this.defaultInfragisticsURL);
		}

        private void About_Load(object sender, System.EventArgs e)
        {
            // Refuses to show information for a component whose type fails
            // DisposableObject.HasSamePublicKey. The exception escapes from the Load handler.
            if( DisposableObject.HasSamePublicKey( this.licensedComponent.GetType() ) == false )
                throw new NotSupportedException(SR.GetString("LE_NotSupportedException_0"));

			// All licensing-related UI should use the UltraLicense class
			// to retrieve status information.
			//
			// Otherwise the information will not be updated appropriately if
			// an evaluation license expires on us while we're using the control
			// so that we can get updated information.
			//

			UltraLicense license = licensedComponent.License;
            // All status text comes from this UltraLicense object, so a component without one
            // cannot be described and is rejected here.
            if( license == null )
                throw new NotSupportedException(SR.GetString("LE_NotSupportedException_1"));

            // The version shown is read from the assembly that defines the licensed component's
            // type, not from the assembly holding this dialog.
            Assembly executingAssembly = Assembly.GetAssembly( this.licensedComponent.GetType() );

            lblVersion.Text = executingAssembly.GetName().Version.ToString();

            lblProductName.Text = license.ProductInfo.ProductName; 
            lblComponentName.Text = license.ComponentName;

			// The window caption is a localized format filled with the component name. It replaces
			// the designer's fixed caption.
			this.Text = SR.GetString("AboutDialogDialogTitle", license.ComponentName);

			// Order matters here. The license values are written first and SetupComments picks the
			// feature texts. InitializeLiterals runs last because it sets the header texts that
			// HideEmptyLabelControl then tests.
			SetProductInformationLiterals(license);

			SetupComments(license);
			
			InitializeLiterals();

			// set initial opacity
			Opacity = 0.0d;

			// Opacity is 0 at this point, so the window appears only as the timer raises it.
			FadeIn();
		}

		private void InitializeLiterals()
		{
			// Set all control literals
			//
			cmdOK.Text = SR.GetString("AboutDialogOkCaption");

			// Each header comes from a string resource. A resource that is empty or whitespace
			// makes the matching row disappear in the calls below.
			labelExpirationHeader.Text = SR.GetString("AboutDialogExpirationHeader");
			labelProductInformationHeader.Text = SR.GetString("AboutDialogProductInformationHeader");
			labelProductKeyHeader.Text = SR.GetString("AboutDialogProductKeyHeader");
			labelRegisteredToHeader.Text = SR.GetString("AboutDialogRegisteredToHeader");
			labelStatusHeader.Text = SR.GetString("AboutDialogStatusHeader");
			labelVersionHeader.Text = SR.GetString("AboutDialogVersionHeader");
			labelVisitUsAt.Text = SR.GetString("AboutDialogVisitUsAtHeader");
			lblSecondaryLink.Text = SR.GetString("AboutDialogLink2Header");

			linkLabelSecondary.Text = SR.GetString("AboutDialogLink2URLDisplayText");

			// Each call pairs a header with its value label. Only the header text is tested, so a
			// row is hidden even when its value is filled, and kept even when its value is empty.
			HideEmptyLabelControl(labelStatusHeader, lblStatus);
			HideEmptyLabelControl(labelVersionHeader, lblVersion);
			HideEmptyLabelControl(labelExpirationHeader, lblExpirationDate);
			HideEmptyLabelControl(labelProductKeyHeader, lblProductKey);
			HideEmptyLabelControl(labelRegisteredToHeader, lblUserName);
			// The secondary link is hidden together with its caption when the caption resource is
			// blank. LinkLabel derives from Label, so the same helper accepts it.
			HideEmptyLabelControl(lblSecondaryLink, linkLabelSecondary);

			// The company name has no header of its own. It is shown or hidden with the
			// registered-to row.
			lblCompanyName.Visible = lblUserName.Visible;
		}

		private void HideEmptyLabelControl(Label labelHeader, Label labelValue)
		{
			string s = labelHeader.Text;
			// Null and whitespace-only text count as empty. For example, "  " trims to length 0
			// and hides both labels.
			if (null == s || 0 == s.Trim().Length)
			{
				labelHeader.Visible = false;
				labelValue.Visible = false;
			}
		}

		private void FadeIn()
		{
			// Create timer.
			fadeInTimer = new System.Windows.Forms.Timer();
			fadeInTimer.Tick += new EventHandler(OnFadeInTimerTick);
			// Each tick adds 0.15 to Opacity. Going from 0 to fully opaque takes about seven ticks
			// (0.15 × 7 = 1.05), roughly 700 ms.
			fadeInTimer.Interval = 100;	// milisec.
			fadeInTimer.Enabled = true;
		}

		private void OnFadeInTimerTick(object source, EventArgs e)
		{
			Opacity += 0.15d;	// increase opacity
			// The comparison uses >= because the sum overshoots 1.0 rather than landing on it.
			if (Opacity >= 1.0d)
			{
				// Stop the timer.
				fadeInTimer.Enabled = false;
				// The handler is detached and the timer is disposed, so no further ticks change
				// Opacity after the fade completes.
				fadeInTimer.Tick -= new EventHandler(OnFadeInTimerTick);
				fadeInTimer.Dispose();
			}
		}

		private void SetupComments(UltraLicense license)
		{
			// Only the WinForms and WebForms product types have comment texts. Any other
			// ProductType leaves the texts that InitializeComponent assigned.
			switch(license.ProductInfo.Type)
			{
				case ProductType.WinFormsComponent:
					lblCommentsTitle.Text = SR.GetString("AboutDialogWinFormsCommentsTitle");
					lblComment1Title.Text = SR.GetString("AboutDialogWinFormsCommentsTitle1");
					lblComment1Text.Text = SR.GetString("AboutDialogWinFormsCommentsBody1");
					lblComment2Title.Text = SR.GetString("AboutDialogWinFormsCommentsTitle2");
					lblComment2Text.Text = SR.GetString("AboutDialogWinFormsCommentsBody2");
					lblComment3Title.Text = SR.GetString("AboutDialogWinFormsCommentsTitle3");
					lblComment3Text.Text = SR.GetString("AboutDialogWinFormsCommentsBody3");

					lblCommentsSummary.Text = SR.GetString("AboutDialogWinFormsCommentsSummary");
					break;
				case ProductType.WebFormsComponent:
					lblCommentsTitle.Text = SR.GetString("AboutDialogWebFormsCommentsTitle");
					lblComment1Title.Text = SR.GetString("AboutDialogWebFormsCommentsTitle1");
					lblComment1Text.Text = SR.GetString("AboutDialogWebFormsCommentsBody1");
					lblComment2Title.Text = SR.GetString("AboutDialogWebFormsCommentsTitle2");
					lblComment2Text.Text = SR.GetString("AboutDialogWebFormsCommentsBody2");
					lblComment3Title.Text = SR.GetString("AboutDialogWebFormsCommentsTitle3");
					lblComment3Text.Text = SR.GetString("AboutDialogWebFormsCommentsBody3");

					lblCommentsSummary.Text = SR.GetString("AboutDialogWebFormsCommentsSummary");
					break;
			}
		}

		private void SetProductInformationLiterals(UltraLicense license)
		{
			// The expiration text is copied as given by ProductInfo, with no formatting.
			lblExpirationDate.Text = license.ProductInfo.Expiration;

			switch (license.ProductInfo.Status)
			{
				// Maps each license status to a localized description. Only Licensed and
				// CDKeyValid also fill the product key, from license.LicenseKey.
				case LicenseStatus.ActivationGracePeriodExpired:
					lblStatus.Text = SR.GetString("LDR_About_GraceExpired");
					break;
				case LicenseStatus.ActivationGracePeriodValid:
					lblStatus.Text = SR.GetString("LDR_About_InGrace");
					break;
				case LicenseStatus.BetaExpired:
					lblStatus.Text = SR.GetString("AboutDialogLicenseDescriptionBetaExpired");
					break;
				case LicenseStatus.BetaValid:
					lblStatus.Text = SR.GetString("AboutDialogLicenseDescriptionBeta");
					break;
				case LicenseStatus.TrialExpired:
					lblStatus.Text = SR.GetString("AboutDialogLicenseDescriptionTrialExpired");
					break;
				case LicenseStatus.TrialValid:
					lblStatus.Text = SR.GetString("AboutDialogLicenseDescriptionTrial");
					break;
				case LicenseStatus.Licensed:
				case LicenseStatus.CDKeyValid:
					lblStatus.Text = SR.GetString("AboutDialogLicenseDescriptionLicensed");
					lblProductKey.Text = license.LicenseKey;
					break;
				case LicenseStatus.RegKeyNotFound:
				case LicenseStatus.CDKeyInvalid:
				case LicenseStatus.Unchecked:
					lblStatus.Text = SR.GetString("AboutDialogLicenseDescriptionUnknown");
					break;
				default:
					// Debug.Fail has an effect only in debug builds. Otherwise the status label
					// keeps its earlier text.
					Debug.Fail("Unknown license type for aboutbox - " + license.ProductInfo.Status);
					break;
			}
						
			// A non-empty ProductInfo.Key replaces any key set by the status switch above, for
			// every status.
			if (null != license.ProductInfo.Key && 0 < license.ProductInfo.Key.Length)
			{
				// An 18-character key is split into groups of 4, 7 and 7 joined by dashes, so
				// "ABCDEFGHIJKLMNOPQR" becomes "ABCD-EFGHIJK-LMNOPQR". Keys of any other length
				// are shown unchanged.
				if (license.ProductInfo.Key.Length != 18)
					lblProductKey.Text = license.ProductInfo.Key;
				else
					lblProductKey.Text = license.ProductInfo.Key.Substring(0, 4) + "-" + license.ProductInfo.Key.Substring(4, 7) + "-" + license.ProductInfo.Key.Substring(11, 7);
			}
			
			// A null or empty user name leaves the "N/A" text that the designer set.
			if (null != license.ProductInfo.UserName && 0 < license.ProductInfo.UserName.Length)
				lblUserName.Text = license.ProductInfo.UserName;

			if (null != license.ProductInfo.CompanyName && 0 < license.ProductInfo.CompanyName.Length)
				lblCompanyName.Text = license.ProductInfo.CompanyName;
		}

		private void AboutDialog_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
		{
			// Fills the client area from a dark blue at the top to a lighter blue at the bottom.
			// The transparent child labels show this gradient behind them.
			LinearGradientBrush gradientBrush = 	
				new LinearGradientBrush(this.DisplayRectangle, 
					Color.FromArgb(38,57,147),
					Color.FromArgb(86,124, 254),
					LinearGradientMode.Vertical);
   
			e.Graphics.FillRectangle(gradientBrush,
				this.DisplayRectangle);	
		}

		private void panel1_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
		{
		}

		private void linkLabel1_MouseEnter(object sender, System.EventArgs e)
		{
			linkLabel1.ForeColor = Color.White;
		}

		private void linkLabel1_MouseLeave(object sender, System.EventArgs e)
		{
			linkLabel1.ForeColor = Color.Cyan;

		}

		private void panel2_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
		{
			// Uses the same two colors as the form. The rectangle is in panel coordinates, so the
			// gradient spans the panel's own height rather than continuing the form's.
			LinearGradientBrush gradientBrush = 	
				new LinearGradientBrush(panelProductInformation.DisplayRectangle, 
					Color.FromArgb(38,57,147),
					Color.FromArgb(86,124, 254),
					LinearGradientMode.Vertical);
   
			e.Graphics.FillRectangle(gradientBrush,
				panelProductInformation.DisplayRectangle);		
		}

		private void lblComment1Title_MouseEnter(object sender, System.EventArgs e)
		{
			this.HighlightComment1(true);
		}

		private void lblComment1Title_MouseLeave(object sender, System.EventArgs e)
		{
			this.HighlightComment1(false);
		}

		/// <summary>
		/// Hovering over either a feature's title or its text calls this method, so the three
		/// controls change together. The 8×8 bullet label shows its colour only through BackColor.
		/// The off state restores WhiteSmoke, the colour the designer set.
		/// </summary>
		private void HighlightComment1(bool turnOn)
		{
			if (turnOn)
			{
				this.lblComment1Title.ForeColor = Color.Cyan;
				this.lblComment1Text.ForeColor = Color.Cyan;
				this.lblComment1Bullet.BackColor = Color.Cyan;
			}
			else
			{
				this.lblComment1Title.ForeColor = Color.WhiteSmoke;
				this.lblComment1Text.ForeColor = Color.WhiteSmoke;
				this.lblComment1Bullet.BackColor = Color.WhiteSmoke;
			}

		}

		private void HighlightComment2(bool turnOn)
		{
			if (turnOn)
			{
				this.lblComment2Title.ForeColor = Color.Cyan;
				this.lblComment2Text.ForeColor = Color.Cyan;
				this.lblComment2Bullet.BackColor = Color.Cyan;
			}
			else
			{
				this.lblComment2Title.ForeColor = Color.WhiteSmoke;
				this.lblComment2Text.ForeColor = Color.WhiteSmoke;
				this.lblComment2Bullet.BackColor = Color.WhiteSmoke;
			}

		}

		private void HighlightComment3(bool turnOn)
		{
			if (turnOn)
			{
				this.lblComment3Title.ForeColor = Color.Cyan;
				this.lblComment3Text.ForeColor = Color.Cyan;
				this.lblComment3Bullet.BackColor = Color.Cyan;
			}
			else
			{
				this.lblComment3Title.ForeColor = Color.WhiteSmoke;
				this.lblComment3Text.ForeColor = Color.WhiteSmoke;
				this.lblComment3Bullet.BackColor = Color.WhiteSmoke;
			}

		}

		private void lblComment2Title_MouseEnter(object sender, System.EventArgs e)
		{
			this.HighlightComment2(true);
		}

		private void lblComment2Title_MouseLeave(object sender, System.EventArgs e)
		{
			this.HighlightComment2(false);
		}

		private void lblComment1Text_MouseEnter(object sender, System.EventArgs e)
		{
			this.HighlightComment1(true);
		}

		private void lblComment1Text_MouseLeave(object sender, System.EventArgs e)
		{
			this.HighlightComment1(false);
		}

		private void lblComment2Text_MouseEnter(object sender, System.EventArgs e)
		{
			this.HighlightComment2(true);
		}

		private void lblComment2Text_MouseLeave(object sender, System.EventArgs e)
		{
			this.HighlightComment2(false);
		}

		private void lblComment3Title_MouseEnter(object sender, System.EventArgs e)
		{
			this.HighlightComment3(true);
		}

		private void lblComment3Title_MouseLeave(object sender, System.EventArgs e)
		{
			this.HighlightComment3(false);
		}

		private void lblComment3Text_MouseEnter(object sender, System.EventArgs e)
		{
			this.HighlightComment3(true);
		}

		private void lblComment3Text_MouseLeave(object sender, System.EventArgs e)
		{
			this.HighlightComment3(false);
		}

		private void AboutDialog_Layout(object sender, System.Windows.Forms.LayoutEventArgs e)
		{
			int top = this.labelVisitUsAt.Top;
			// Packs the bottom row from the left, because the AutoSize labels change width with
			// localized text. With the designer sizes, "Visit us at" ends at 14 + 53 = 67, the
			// first link spans 67 to 210, the second caption starts at 220, and the second link
			// starts at 273.
			this.linkLabel1.Location = new Point(this.labelVisitUsAt.Right, top);
			this.lblSecondaryLink.Location = new Point(this.linkLabel1.Right + 10, top);
			this.linkLabelSecondary.Location = new Point(this.lblSecondaryLink.Right, top);
		}

		private void linkLabelSecondary_LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
		{
			linkLabelSecondary.LinkVisited = true;
			// The secondary address comes from a string resource, unlike the primary link, which
			// uses the field above.
			Process.Start(SR.GetString("AboutDialogLink2URL"));
		}
	}
}
