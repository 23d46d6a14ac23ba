using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using AxSHDocVw;

/// <summary>
/// Import client adjustments functionality extracted fromm the PAYE-Master application
/// </summary>
namespace BRAROZO.SME.ClientSynch
{
	/// <summary>
	/// Form for selecting and importing client adjustments.
	/// </summary>
	public class fmClientSynch : System.Windows.Forms.Form
	{
		#region Constants

		const string _aboutBlank = "about:blank";
		const string _proceedMessage = "Proceed with import?";
		const string _customer = "customers";
		const string _supplier = "suppliers";
		const string _bank = "banks";
		const string _bankAcct = "bank accounts";
		const string _ledgerEnt = "ledger entries";
		const string _quote = "quote";
		const string _receipt = "receipts";
		const string _remittance = "remittances";
		const string _purchase = "purchase invoices";
		const string _sales = "sales invoices";
		const string _nomAccounts = "nominal accounts";
		const string _stockTrans = "stock movement";

		#endregion	// Constants

		#region Private Declarations
		
		private bool _imported = false;
		private string _rootLabel = "Items to import";
		private TreeNode _rootNode = null;
		private string _htmlPath = "";
		private bool _isNoAmendments = false;
		private bool fromPayeMaster = false;

		private bool _clearCustomerNode = true;
		private bool _clearSupplierNode = true;
		private bool _clearBankNode = true;
		private bool _clearBankAccNode = true;
		private bool _clearLedgerEntNode = true;
		private bool _clearQuoteNode = true;
		private bool _clearReceiptNode = true;
		private bool _clearRemittanceNode = true;
		private bool _clearPurchaseNode = true;
		private bool _clearSalesNode = true;
		private bool _clearNomAccNode = true;
		private bool _clearStockTransNode = true;

		private object _nullLVal;

		#endregion	// Private Declarations

		private System.Windows.Forms.ComboBox	cboFilesAvail;
		private AxSHDocVw.AxWebBrowser axItemDisp;
		private System.Windows.Forms.Label		lblFileCaption;
		private System.Windows.Forms.Button		cmdOK;
		private System.Windows.Forms.Button		cmdCancel;
		private System.Windows.Forms.HelpProvider helpProvider1;
		public System.Windows.Forms.CheckBox	chkAmend;

		#region Events

		public event ImportEvent NodeSelected;
		public event ImportEvent GroupSelected;
		public event ImportEvent ListItemSelected;
		public event ItemCheckEventHandler ListItemChecked;
		public event ImportEvent FileSelected;
		public event EventHandler DoImport;	//System.EventHandler delegate
		public event EventHandler CancelImport;

		#endregion	// Events

		#region Properties

		/// <summary>
		/// Sets the html to be displayed on the webBrowser control
		/// </summary>
		public string HtmlPath
		{
			get { return _htmlPath; }
			set 
			{
				// The ActiveX Navigate method takes every optional argument by ref, so each one
				// needs its own object variable.
				object nullObjectVal = null;
				object targetFrame	 = null;
				object postDataStr	 = null;
				object headerStr	 = null;

				_htmlPath = value;

				//If file does not exist, show blank page
				if (_htmlPath == "" || !System.IO.File.Exists(_htmlPath))
					_htmlPath = _aboutBlank;

				axItemDisp.Navigate(_htmlPath, ref nullObjectVal, ref targetFrame, ref postDataStr, ref headerStr);
			}
		}

		public bool isNoAmendments 
		{
			get { return _isNoAmendments; }
			set { _isNoAmendments = value; }
		}

		public bool  FromPayeMaster
		{
			get { return fromPayeMaster; }
			set 
			{
				fromPayeMaster = value;
				// Only the form's direct children are visited, not the controls nested inside the
				// panels.
				foreach(Control ctl in this.Controls)
				{
					if(fromPayeMaster)
					{
						helpProvider1.SetHelpKeyword(ctl, "Import_from_BRAROZO_PAYE-Master.htm");
						helpProvider1.SetHelpNavigator(ctl, HelpNavigator.Topic);
					}
					else
					{
						helpProvider1.SetHelpKeyword(ctl, "retrieve_amendments_from_accountant.htm");
						helpProvider1.SetHelpNavigator(ctl, HelpNavigator.Topic);
					}
				}
			}
		}

		#endregion	// Properties

		#region UIHelpers

		/// <summary>
		/// Helper function to add a treenode to the tree view
		/// </summary>
		/// <param name="newNode">new node to be added to get treeView</param>
		/// <param name="parentKey"></param>

		public void AddNode(TreeNode newNode, string parentKey)
		{
			
			if (tvImport.Nodes.Count > 0) 
			{
				// Every group visited before the match is cleared on its first visit. Groups after
				// the matching one are not reached in this call.
				foreach (TreeNode node in tvImport.Nodes[0].Nodes) 
				{					
					//clear the parent node of any child nodes in tree if the child nodes are different
					//from the new nodes
					ClearNode(node);
					// Group tags must be strings, because any other tag type makes this cast
					// throw.
					if ( (string)node.Tag == parentKey) 
					{
						node.Nodes.Add(newNode);
						// The count is rebuilt by keeping the first Tag.Length characters of the
						// text, so a group's text must begin with its tag. For example, "customers
						// (2)" with tag "customers" becomes "customers (3)" once the third child
						// is added.
						node.Text = node.Text.Substring(0, ((string)node.Tag).Length) +
									" (" + node.Nodes.Count + ")";
						break;
					}
				}
			}
		}//AddNode

		/// <summary>
		/// Initialises the 'clear child nodes' flags when an item is selected from the
		/// tree view or a new file is to be loaded
		/// </summary>
		public void InitialiseNode() 
		{

			// Call this before loading a file or a new selection. Otherwise the groups already
			// visited keep their old children and new ones are added to them.
			_clearCustomerNode		= true;
			_clearSupplierNode		= true;
			_clearBankNode			= true;
			_clearBankAccNode		= true;
			_clearLedgerEntNode		= true;
			_clearQuoteNode			= true;
			_clearReceiptNode		= true;
			_clearRemittanceNode	= true;
			_clearPurchaseNode		= true;
			_clearSalesNode			= true;
			_clearNomAccNode		= true;	
			_clearStockTransNode	= true;
		}//InitialiseNode

		/// <summary>
		/// Helper function to clear all nodes in the root if an item is not found in any child node;
		/// this function differs from 'TreeView::TreeNodeCollection::Clear' in that all nodes are
		/// cleared, not just the selected node (and its children).
		/// </summary>
		/// <param name="groupNode">the node to be checked for child nodes</param>
		
		public void ClearNode(TreeNode groupNode) 
		{

			// A null Tag throws here. Tags that match none of the constants are left untouched.
			switch (groupNode.Tag.ToString())
			{
				case _customer:
					if (_clearCustomerNode) 
						groupNode.Nodes.Clear();
					// The flag stays false after the first visit, so later AddNode calls for the
					// same load keep the children already added. Only InitialiseNode makes a group
					// clearable again.
					_clearCustomerNode = false;
					break;

				case _supplier:
					if (_clearSupplierNode) 
						groupNode.Nodes.Clear();
					_clearSupplierNode = false;
					break;

				case _bank:
					if (_clearBankNode) 
						groupNode.Nodes.Clear();
					_clearBankNode = false;
					break;

				case _bankAcct:
					if (_clearBankAccNode) 
						groupNode.Nodes.Clear();
					_clearBankAccNode = false;
					break;

				case _ledgerEnt:
					if (_clearLedgerEntNode) 
						groupNode.Nodes.Clear();
					_clearLedgerEntNode = false;
					break;

				case _quote:
					if (_clearQuoteNode) 
						groupNode.Nodes.Clear();
					_clearQuoteNode = false;
					break;

				case _receipt:
					if (_clearReceiptNode) 
						groupNode.Nodes.Clear();
					_clearReceiptNode = false;
					break;

				case _remittance:
					if (_clearRemittanceNode) 
						groupNode.Nodes.Clear();
					_clearRemittanceNode = false;
					break;

				case _purchase:
					if (_clearPurchaseNode) 
						groupNode.Nodes.Clear();
					_clearPurchaseNode = false;
					break;

				case _sales:
					if (_clearSalesNode) 
						groupNode.Nodes.Clear();
					_clearSalesNode = false;
					break;

				case _nomAccounts:
					if (_clearNomAccNode) 
						groupNode.Nodes.Clear();
					_clearNomAccNode = false;
					break;

				case _stockTrans:
					if (_clearStockTransNode) 
						groupNode.Nodes.Clear();
					_clearStockTransNode = false;
					break;
			}
		}//ClearNode

		/// <summary>
		/// Helper function to add a new group node in the tree view - which has default contents
		/// </summary>
		/// <param name="groupNode"></param>

		public void AddGroupNode(TreeNode groupNode) 
		{
		
			if (tvImport.Nodes.Count > 0) 
			{
				// AddNode relies on this text being the tag followed by " (0)". The text passed in
				// should therefore equal the tag. Nothing is added if the root node is missing.
				groupNode.Text = groupNode.Text + " (0)";

				tvImport.Nodes[0].Nodes.Add(groupNode);
			}
		}//AddGroupNode

		/// <summary>
		/// Clear the tree to initial default values
		/// </summary>

		public void ClearTree() 
		{
			
			// The group nodes are removed but the root is kept.
			if (tvImport.Nodes.Count > 0) 
				tvImport.Nodes[0].Nodes.Clear();
		}//ClearTree

		/// <summary>
		/// Expand the root node in the tree view
		/// </summary>

		public void ExpandRoot() 
		{
			
			if (tvImport.Nodes.Count > 0) 
				tvImport.Nodes[0].Expand();
		}//ExpandRoot

		/// <summary>
		/// Clear the content of the detail list
		/// </summary>

		public void ClearList() 
		{
		
			if (lvItems.Items.Count > 0) 
				lvItems.Items.Clear();
		}//ClearList

		/// <summary>
		/// Set the contents of the detail list
		/// </summary>
		/// <param name="newList"></param>

		public void BindList(ListViewItem[] newList) 
		{

			ClearList();
			// newList must not be null.
			if (newList.Length > 0) 
				lvItems.Items.AddRange(newList);
		}//BindList

		/// <summary>
		/// Clear the columns in the detail list
		/// </summary>

		public void ClearListColumns() 
		{
				lvItems.Columns.Clear();
		}//ClearListColumns

		public void SetListColumns(ColumnHeader[] newColumns) 
		{

			try 
			{
				// The columns are cleared first, so if AddRange throws the list is left with no
				// columns.
				ClearListColumns();

				if (newColumns != null && newColumns.Length > 0) 
					lvItems.Columns.AddRange(newColumns);
			}

			catch 
			{
			// Do nothing
			}
		}//SetListColumns

		/// <summary>
		/// Clear the items in the 'Files to import' combobox
		/// </summary>

		public void ClearFileList() 
		{

			cboFilesAvail.Items.Clear();
		}//ClearFileList

		/// <summary>
		/// Add a file to the 'Files to import' combobox
		/// </summary>	
		/// <param name="fileName"></param>

		public void AddItemFileList(string fileName) 
		{

			cboFilesAvail.Items.Add(fileName);
		}//AddItemFileList

		/// <summary>
		/// Helper function to add item html content to the item summary box
		/// </summary>

		public void ShowItemSummary() 
		{

			this.axItemDisp.Refresh();
		}//ShowItemSummary

		#endregion	// UIHelpers

		private System.Windows.Forms.Panel pnlTree;
		private System.Windows.Forms.Splitter splTree;
		private System.Windows.Forms.Panel pnlWSpace;
		private System.Windows.Forms.Panel pnlOptions;
		private System.Windows.Forms.Panel pnlList;
		private System.Windows.Forms.Splitter splList;
		private System.Windows.Forms.Panel pnlDetail;
		private System.Windows.Forms.TreeView tvImport;
		private System.Windows.Forms.ListView lvItems;
			
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public fmClientSynch()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			// The root must exist before any helper runs, since they all work under Nodes[0].
			OnStartUp(new object(), new EventArgs());

			// _nullLVal is never assigned, so null is passed for every optional argument.
			this.axItemDisp.Navigate(_aboutBlank, ref _nullLVal, ref _nullLVal, ref _nullLVal, ref _nullLVal);
			helpProvider1.HelpNamespace = Application.StartupPath + @"\bkhelp.chm";

			// fromPayeMaster is always false at this point, so every control gets the accountant
			// topic until FromPayeMaster is set.
			foreach (Control ctl in this.Controls)
			{
				if(fromPayeMaster)
				{
					helpProvider1.SetHelpKeyword(ctl, "Import_from_BRAROZO_Paye-Master.htm");
					helpProvider1.SetHelpNavigator(ctl, HelpNavigator.Topic);
				}
				else
				{
					helpProvider1.SetHelpKeyword(ctl, "retrieve_amendments_from_accountant.htm");
					helpProvider1.SetHelpNavigator(ctl, HelpNavigator.Topic);
				}
			}

		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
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
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(fmClientSynch));
			this.pnlTree = new System.Windows.Forms.Panel();
			this.tvImport = new System.Windows.Forms.TreeView();
			this.pnlWSpace = new System.Windows.Forms.Panel();
			this.pnlDetail = new System.Windows.Forms.Panel();
			this.chkAmend = new System.Windows.Forms.CheckBox();
			this.cmdCancel = new System.Windows.Forms.Button();
			this.cmdOK = new System.Windows.Forms.Button();
			this.axItemDisp = new AxSHDocVw.AxWebBrowser();
			this.splList = new System.Windows.Forms.Splitter();
			this.pnlList = new System.Windows.Forms.Panel();
			this.lvItems = new System.Windows.Forms.ListView();
			this.pnlOptions = new System.Windows.Forms.Panel();
			this.lblFileCaption = new System.Windows.Forms.Label();
			this.cboFilesAvail = new System.Windows.Forms.ComboBox();
			this.splTree = new System.Windows.Forms.Splitter();
			this.helpProvider1 = new System.Windows.Forms.HelpProvider();
			this.pnlTree.SuspendLayout();
			this.pnlWSpace.SuspendLayout();
			this.pnlDetail.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.axItemDisp)).BeginInit();
			this.pnlList.SuspendLayout();
			this.pnlOptions.SuspendLayout();
			this.SuspendLayout();
			// 
			// pnlTree
			// 
			this.pnlTree.Controls.Add(this.tvImport);
			this.pnlTree.Dock = System.Windows.Forms.DockStyle.Left;
			this.pnlTree.Location = new System.Drawing.Point(0, 0);
			this.pnlTree.Name = "pnlTree";
			this.pnlTree.Size = new System.Drawing.Size(200, 536);
			this.pnlTree.TabIndex = 0;
			// 
			// tvImport
			// 
			this.tvImport.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.tvImport.ImageIndex = -1;
			this.tvImport.Location = new System.Drawing.Point(2, 4);
			this.tvImport.Name = "tvImport";
			this.tvImport.SelectedImageIndex = -1;
			this.tvImport.ShowLines = false;
			this.tvImport.Size = new System.Drawing.Size(196, 528);
			this.tvImport.TabIndex = 0;
			this.tvImport.AfterExpand += new System.Windows.Forms.TreeViewEventHandler(this.tvImport_AfterSelect);
			this.tvImport.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.tvImport_AfterSelect);
			// 
			// pnlWSpace
			// 
			this.pnlWSpace.Controls.Add(this.pnlDetail);
			this.pnlWSpace.Controls.Add(this.splList);
			this.pnlWSpace.Controls.Add(this.pnlList);
			this.pnlWSpace.Controls.Add(this.pnlOptions);
			this.pnlWSpace.Dock = System.Windows.Forms.DockStyle.Fill;
			this.pnlWSpace.Location = new System.Drawing.Point(200, 0);
			this.pnlWSpace.Name = "pnlWSpace";
			this.pnlWSpace.Size = new System.Drawing.Size(572, 536);
			this.pnlWSpace.TabIndex = 2;
			// 
			// pnlDetail
			// 
			this.pnlDetail.Controls.Add(this.chkAmend);
			this.pnlDetail.Controls.Add(this.cmdCancel);
			this.pnlDetail.Controls.Add(this.cmdOK);
			this.pnlDetail.Controls.Add(this.axItemDisp);
			this.pnlDetail.Dock = System.Windows.Forms.DockStyle.Fill;
			this.pnlDetail.Location = new System.Drawing.Point(0, 243);
			this.pnlDetail.Name = "pnlDetail";
			this.pnlDetail.Size = new System.Drawing.Size(572, 293);
			this.pnlDetail.TabIndex = 4;
			// 
			// chkAmend
			// 
			this.chkAmend.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
			this.chkAmend.Location = new System.Drawing.Point(18, 270);
			this.chkAmend.Name = "chkAmend";
			this.chkAmend.Size = new System.Drawing.Size(108, 16);
			this.chkAmend.TabIndex = 5;
			this.chkAmend.Text = "No amendments";
			// 
			// cmdCancel
			// 
			this.cmdCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.cmdCancel.Location = new System.Drawing.Point(404, 268);
			this.cmdCancel.Name = "cmdCancel";
			this.cmdCancel.TabIndex = 2;
			this.cmdCancel.Text = "Cancel";
			this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
			// 
			// cmdOK
			// 
			this.cmdOK.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.cmdOK.Location = new System.Drawing.Point(484, 268);
			this.cmdOK.Name = "cmdOK";
			this.cmdOK.TabIndex = 1;
			this.cmdOK.Text = "OK";
			this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
			// 
			// axItemDisp
			// 
			this.axItemDisp.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.axItemDisp.ContainingControl = this;
			this.axItemDisp.Enabled = true;
			this.axItemDisp.Location = new System.Drawing.Point(8, 8);
			this.axItemDisp.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axItemDisp.OcxState")));
			this.axItemDisp.Size = new System.Drawing.Size(558, 252);
			this.axItemDisp.TabIndex = 0;
			// 
			// splList
			// 
			this.splList.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.splList.Cursor = System.Windows.Forms.Cursors.SizeNS;
			this.splList.Dock = System.Windows.Forms.DockStyle.Top;
			this.splList.Location = new System.Drawing.Point(0, 240);
			this.splList.Name = "splList";
			this.splList.Size = new System.Drawing.Size(572, 3);
			this.splList.TabIndex = 3;
			this.splList.TabStop = false;
			// 
			// pnlList
			// 
			this.pnlList.Controls.Add(this.lvItems);
			this.pnlList.Dock = System.Windows.Forms.DockStyle.Top;
			this.pnlList.Location = new System.Drawing.Point(0, 44);
			this.pnlList.Name = "pnlList";
			this.pnlList.Size = new System.Drawing.Size(572, 196);
			this.pnlList.TabIndex = 2;
			// 
			// lvItems
			// 
			this.lvItems.Activation = System.Windows.Forms.ItemActivation.OneClick;
			this.lvItems.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.lvItems.CheckBoxes = true;
			this.lvItems.FullRowSelect = true;
			this.lvItems.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
			this.lvItems.Location = new System.Drawing.Point(6, 2);
			this.lvItems.MultiSelect = false;
			this.lvItems.Name = "lvItems";
			this.lvItems.Size = new System.Drawing.Size(560, 192);
			this.lvItems.TabIndex = 0;
			this.lvItems.View = System.Windows.Forms.View.Details;
			this.lvItems.ItemActivate += new System.EventHandler(this.ItemSelected);
			this.lvItems.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.ItemChecked);
			// 
			// pnlOptions
			// 
			this.pnlOptions.Controls.Add(this.lblFileCaption);
			this.pnlOptions.Controls.Add(this.cboFilesAvail);
			this.pnlOptions.Dock = System.Windows.Forms.DockStyle.Top;
			this.pnlOptions.Location = new System.Drawing.Point(0, 0);
			this.pnlOptions.Name = "pnlOptions";
			this.pnlOptions.Size = new System.Drawing.Size(572, 44);
			this.pnlOptions.TabIndex = 1;
			// 
			// lblFileCaption
			// 
			this.lblFileCaption.Location = new System.Drawing.Point(17, 10);
			this.lblFileCaption.Name = "lblFileCaption";
			this.lblFileCaption.Size = new System.Drawing.Size(212, 20);
			this.lblFileCaption.TabIndex = 1;
			this.lblFileCaption.Text = "File to import:";
			this.lblFileCaption.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// cboFilesAvail
			// 
			this.cboFilesAvail.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.cboFilesAvail.Location = new System.Drawing.Point(232, 10);
			this.cboFilesAvail.Name = "cboFilesAvail";
			this.cboFilesAvail.Size = new System.Drawing.Size(332, 21);
			this.cboFilesAvail.TabIndex = 0;
			this.cboFilesAvail.Text = "<select a file to import>";
			this.cboFilesAvail.SelectedIndexChanged += new System.EventHandler(this.cboFilesAvail_SelectedIndexChanged);
			// 
			// splTree
			// 
			this.splTree.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.splTree.Cursor = System.Windows.Forms.Cursors.SizeWE;
			this.splTree.Location = new System.Drawing.Point(200, 0);
			this.splTree.MinExtra = 100;
			this.splTree.MinSize = 75;
			this.splTree.Name = "splTree";
			this.splTree.Size = new System.Drawing.Size(3, 536);
			this.splTree.TabIndex = 4;
			this.splTree.TabStop = false;
			// 
			// fmClientSynch
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.BackColor = System.Drawing.Color.GhostWhite;
			this.ClientSize = new System.Drawing.Size(772, 536);
			this.Controls.Add(this.splTree);
			this.Controls.Add(this.pnlWSpace);
			this.Controls.Add(this.pnlTree);
			this.Name = "fmClientSynch";
			this.Text = "Import adjustments - select a file to import";
			this.Closing += new System.ComponentModel.CancelEventHandler(this.onFormClose);
			this.pnlTree.ResumeLayout(false);
			this.pnlWSpace.ResumeLayout(false);
			this.pnlDetail.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.axItemDisp)).EndInit();
			this.pnlList.ResumeLayout(false);
			this.pnlOptions.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// The main entry point for the application.
		/// </summary>

		[STAThread]
		static void Main() 
		{
			Application.Run(new fmClientSynch());
		}

		#region UI_Event_Handlers

		/// <summary>
		/// Add the root node to the tree view
		/// </summary>

		private void OnStartUp(object sender, EventArgs e) 
		{	
			_rootNode = new TreeNode(_rootLabel);
			tvImport.Nodes.AddRange(new TreeNode[] {_rootNode});
		}//OnStartUp

		/// <summary>
		/// If a node is selected in the tree view OR detail list display the selected item
		/// based on the following precendence:
		/// 
		/// Selected item in the detail list; 
		/// selected item in the tree view
		/// </summary>

		private void onTreeItemClick(object sender, EventArgs e) 
		{
			//Clear current HTML browser contents
			axItemDisp.Navigate(_aboutBlank, ref _nullLVal, ref _nullLVal, ref _nullLVal, ref _nullLVal);
			// The page is blanked before the events are raised. A group selection shows nothing
			// unless a handler sets HtmlPath.
			this.axItemDisp.Refresh();

			//if root node is selected / return;
			if (tvImport.SelectedNode.Text == _rootLabel)
				return;

			//initially handle any nodes that refer to groups, i.e. Contacts, Invoices
			if (tvImport.SelectedNode.Tag is string) 
			{

				if (null != GroupSelected)
					GroupSelected(tvImport.SelectedNode.Tag);

			}

			else if (tvImport.SelectedNode.Tag is IObject) 
			{

				if (null != NodeSelected)
					NodeSelected(tvImport.SelectedNode);
			}

		}//onTreeItemClick

		/// <summary>
		/// When the adjustment is checked, write the data to the appropriate table
		/// </summary>

		private void ItemChecked(object sender, ItemCheckEventArgs e) 
		{

			if (null != ListItemChecked)
				ListItemChecked(lvItems.Items[e.Index], e);
			
		}//ItemChecked

		/// <summary>
		/// When the adjustment is selected populate the appropriate HTML document
		/// </summary>

		private void ItemSelected(object sender, EventArgs e) 
		{

			if (null != ListItemSelected)
				ListItemSelected(lvItems.SelectedItems[0]);
			
		}//ItemSelected

		/// <summary>
		/// Populate the detail list with the selected file's contents
		/// </summary>

		private void cboFilesAvail_SelectedIndexChanged(object sender, EventArgs e) 
		{

			if (null != FileSelected)
				FileSelected(cboFilesAvail.SelectedItem);
		}//cboFilesAvail_SelectedIndexChanged

		/// <summary>
		/// Form has been closed - execute the cancel event callbacks causing
		/// the tempory data structures to be removed
		/// </summary>

		private void onFormClose(object sender, System.ComponentModel.CancelEventArgs e) 
		{

			if (null != CancelImport)
				CancelImport(sender, e);

			_imported = true;
		}//onFormClose

		/// <summary>
		/// Commit data callbacks to write tempory data structures to the database tables
		/// </summary>

		private void cmdOK_Click(object sender, EventArgs e) 
		{
			// The box is read before the confirmation prompt, so isNoAmendments is updated even
			// when the user answers No. DoImport handlers can rely on it.
			_isNoAmendments = chkAmend.Checked;

			if (DialogResult.No == MessageBox.Show(_proceedMessage,
							"Import Adjustments",
							MessageBoxButtons.YesNo,
							MessageBoxIcon.Question))
				return;

			if (null != DoImport)
				DoImport(sender, new EventArgs());

			_imported = true;
			return;
		}//cmdOK_Click

		#endregion //UI_Event_Handlers

		#region Cancel_Btn_Handler

		/// <summary>
		/// Close the form - executing cancel event callbacks for cleanup
		/// </summary>

		private void cmdCancel_Click(object sender, EventArgs e) 
		{

			if (null != CancelImport)
				CancelImport(sender, e);

			_imported = true;
		}//cmdCancel_Click

		#endregion //Cancel_Btn_Handler

		#region Tv_Event_Handlers

		/// <summary>
		/// Get the treeNode selected; show its associated contents in the detail lv
		/// </summary>

		private void tvImport_AfterSelect(object sender, TreeViewEventArgs e)
		{
			// AfterExpand is routed here too, so expanding a node also selects it and raises the
			// matching selection event.
			tvImport.SelectedNode = e.Node;
			onTreeItemClick(sender, e);

		}//tvImport_AfterSelect

		#endregion //Tv_Event_Handlers

	}//class fmClientSynch

	/// <summary>
	/// Class used to pass 'checked' state through event
	/// </summary>

	public class ImportEventArgs 
	{
		private bool _currVal = false;
		/// <summary>
		/// sender is never null unless a caller sets it to null.
		/// </summary>
		private object _sender = new object();
		
		public ImportEventArgs() 
		{
		}//ImportEventArgs

		public bool CurrentValue 
		{
			get { return _currVal; }
			set { _currVal = value; }
		}//CurrentValue

		/// <summary>
		/// Tag newly added object to the argument
		/// </summary>

		public object sender 
		{
			get { return _sender; }
			set { _sender = value; }
		}//sender
	}//Class ImportEventArgs
}//Namespace ClientSynch
