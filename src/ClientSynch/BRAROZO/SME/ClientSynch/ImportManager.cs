/*
 * Drives a Windows Forms review of an XML import before it is applied. It lists the XML files in
 * the import folder whose text matches the current mode, and hands the chosen file to XMLImport,
 * whose twelve entity events are all routed to AddTreeNode. It shows the entities by group in a
 * tree, with per-group column headers and cached list rows, and writes the selected entity to an
 * HTML file that the form displays. Check changes and the final import decision go back to the
 * caller through events. Construct it with an existing folder, set senderKey, GUID and
 * ConnectString, then call Show.
 */
using System;
using System.Collections.Specialized;
using System.IO;
using System.Net;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using BRAROZO.SME.Codes;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Invoice;
using BRAROZO.SME.Ledger;
using cStockTrans = BRAROZO.SME.Stock.stockTrans;
using StockTransList = BRAROZO.SME.Stock.StockTransList;

namespace BRAROZO.SME.ClientSynch {
	public partial class ImportManager
	{
		
		#region private variables

		/// <summary>
		/// Guards GrabImportManagerEvents so one XMLImport instance is subscribed only once; it is
		/// cleared whenever a new XMLImport is created, so the next call subscribes that new
		/// instance.
		/// </summary>
		private bool _registeredImportEventHandlers = false;

		/// <summary>
		/// Passed unchanged to XMLImport.Import when a file is selected.
		/// </summary>
		private string _connectString        = "";
		private string _importPath           = "";
		/// <summary>
		/// The preview file, deleted and rewritten for every item shown; the constructor points it
		/// at the user's Personal folder.
		/// </summary>
		private string _htmlPath			 = "";
		/// <summary>
		/// In ClientSync mode a file is listed only if its raw text contains this value.
		/// </summary>
		private string _guid				 = "";

		private const string _urlPreface          = "file:///";
		/// <summary>
		/// Starts with a backslash because it is appended directly to a folder path that has no
		/// trailing separator.
		/// </summary>
		private const string _basicFileName       = "\\ClientSynch.html";
		private const string _xmlPattern          = "*.xml";
		/// <summary>
		/// Matched against raw file text, not parsed XML, so it must appear exactly as written in
		/// the file.
		/// </summary>
		private const string _contentPattern      = "SourceApplicationID>2</";
		private const string _cancelImportMessage = "Do you want to abandon this import?";
		/// <summary>
		/// Inlined at the start of every generated preview page.
		/// </summary>
		private const string _styleSheet          = "<style> BODY {font-family:Microsoft Sans Serif;Arial, Helvetica, Sans Serif; } P {line-height:0px; font-size:8.25pt;} title {font-weight: bold;} table {font-family:Microsoft Sans Serif;Arial, Helvetica, Sans Serif;font-size: 8.25pt;}  </style>";
		/// <summary>
		/// Group names serve as tree node tags and as the keys onGroupSelected switches on;
		/// BuildTreeGroups shows the same text with the first letter upper-cased.
		/// </summary>
		private const string _customer            = "customers";
		private const string _supplier            = "suppliers";
		private const string _bank                = "banks";
		private const string _bankAcct            = "bank accounts";
		private const string _ledgerEnt           = "ledger entries";
		private const string _quote               = "quote";
		private const string _receipt             = "receipts";
		private const string _remittance          = "remittances";
		private const string _purchase            = "purchase invoices";
		private const string _sales               = "sales invoices";
		private const string _nomAccounts         = "nominal accounts";
		private const string _stockTrans          = "stock movement";
		/// <summary>
		/// Keys for BuildColumnHeaders; several groups share one key and so share one column
		/// layout.
		/// </summary>
		private const string _codeType            = "code";
		private const string _contactType         = "contact";
		private const string _invoiceType         = "invoice";
		private const string _ledgerType          = "ledger";
		private const string _accountType         = "account";
		private const string _paymentType         = "payment";
		private const string _stockType           = "stock";
		/// <summary>
		/// Column header captions used by BuildColumnHeaders.
		/// </summary>
		private const string _code                = "Code";
		private const string _name                = "Name";
		private const string _contact             = "Contact";
		private const string _tel                 = "Telephone";
		private const string _email               = "e-mail";
		private const string _date                = "Date";
		private const string _ref                 = "Reference";
		private const string _amount              = "Net";
		private const string _lines               = "No. of Lines";
		private const string _desc                = "Description";
		private const string _sortCode            = "Sort Code";
		private const string _acctNo              = "Account Number";
		private const string _invoice             = "Invoice No.";
		private const string _vatCode             = "VAT Code";
		private const string _quantity            = "Quantity";
		private const string _vat_total           = "VAT Total";
		private const string _transaction_type    = "Transaction Type";
		
		/// <summary>
		/// Copied from the form in onDoImport and passed to onImport subscribers.
		/// </summary>
		private bool _isNoAmendments = false;

		/// <summary>
		/// Replaced by InitialiseUI each time the form is opened while hidden, and all form event
		/// handlers are attached to the new instance.
		/// </summary>
		private fmClientSynch _clientSynchForm = new fmClientSynch();
		/// <summary>
		/// Entity containers shown in the tree and list; ResetListContainers replaces them all with
		/// empty lists on each file selection.
		/// </summary>
		private cCustomerList _custList = new cCustomerList();
		private cSupplierList _suppList = new cSupplierList();
		private cBankList _bankList = new cBankList();
		private cBankAccountList _acctList = new cBankAccountList();
		private cLedger    _ledger = new cLedger();
		private cPurchaseInvoiceList _invList = new cPurchaseInvoiceList();
		private cSalesInvoiceList _salesList = new cSalesInvoiceList();
		private cReceiptList _receiptList = new cReceiptList();
		private cRemittanceList _remittanceList = new cRemittanceList();
		private cQuoteList _quoteList = new cQuoteList();
		private cNominalList _nominalList = new cNominalList();
		private StockTransList _movementList = new StockTransList();
		/// <summary>
		/// Reused for every file; its content is replaced by assigning InnerXml in onFileSelected.
		/// </summary>
		private XmlDocument _importDoc = new XmlDocument();

		//rows for caching the listviews
		private ListViewItem[] _nomListItems = null;
		/// <summary>
		/// Like the other arrays here, it is null until its group is first opened. onGroupSelected
		/// then keeps the built rows, and later selections rebind the same ListViewItem objects, so
		/// their checked state carries over.
		/// </summary>
		private ListViewItem[] _ledgerEntItems = null;
		private ListViewItem[] _bankAcctItems = null;
		private ListViewItem[] _receiptItems = null;
		private ListViewItem[] _remittanceItems = null;
		private ListViewItem[] _quoteItems = null;
		private ListViewItem[] _salesItems = null;
		private ListViewItem[] _bankItems = null;
		private ListViewItem[] _supplierItems = null;
		private ListViewItem[] _stockTransItems = null;
		private ListViewItem[] _purchaseItems = null;
		private ListViewItem[] _customerItems = null;

		/// <summary>
		/// "ToolsMenuPMWIntegration" selects PAYE-Master mode and "ToolsMenuClientSyncImport"
		/// selects GUID filtering; other values list no files.
		/// </summary>
		private string _senderKey = "";

		/// <summary>
		/// Replaced in InitialiseUI; any instance assigned here gets handlers only through
		/// GrabImportManagerEvents while the flag is false.
		/// </summary>
		XMLImport _smeImport;
		/// <summary>
		/// Set to the nominal accounts node and then to the suppliers node while the groups are
		/// built.
		/// </summary>
		private TreeNode _currentList;

		/// <summary>
		/// Dialog caption; onCancelImport switches it to the PAYE-Master wording in that mode.
		/// </summary>
		private string _clientSynchHeader = "Import adjustments from accountant";

		#endregion

		#region public events

		/// <summary>
		/// Raised from onDoImport with the no-amendments choice and the import option, which is 0
		/// normally and 2 in PAYE-Master mode.
		/// </summary>
		public event NoAmendmentsEventHandler onImport;
		public event ImportEventHandler onItemSelected;
		/// <summary>
		/// Raised from onListItemChecked with a type label, the entity and its new checked state.
		/// </summary>
		public event ImportEventHandlerClientSync onItemSelectedClientSync;
		#endregion

		#region public variables

		/// <summary>
		/// The setter copies the mode to the current form straight away. InitialiseUI repeats this
		/// because it creates a fresh form that would otherwise not know the mode.
		/// </summary>
		public string senderKey
		{
			get { return _senderKey; }
			set
			{
				_senderKey = value;

				if (_clientSynchForm != null)
				{
					if (_senderKey == "ToolsMenuPMWIntegration")
						_clientSynchForm.FromPayeMaster = true;
					else
						_clientSynchForm.FromPayeMaster = false;
				}
			}
		}

		#endregion

		#region constructor

		/// <summary>
		/// Throws DirectoryNotFoundException for an empty or missing folder. _htmlPath is still ""
		/// here, so the test below always passes during construction, and a placeholder preview of
		/// an empty customer is written under the Personal folder.
		/// </summary>
		public ImportManager(string documentPath)
		{

			if (documentPath == "" || !Directory.Exists(documentPath))
				throw new DirectoryNotFoundException(documentPath + " does not exist or no path supplied");

			_importPath = documentPath;	
			_smeImport = new XMLImport();
			
			_registeredImportEventHandlers = false;

			// Subscribes the XMLImport created just above; InitialiseUI later replaces it and
			// clears the flag.
			GrabImportManagerEvents();

			if (!File.Exists(_htmlPath) || _htmlPath == ""  )
			{
				_htmlPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + _basicFileName;
				GenerateHtmlFile(new cCustomer());
			}
		}

		/// <summary>
		/// Sends all twelve XMLImport entity events to the one AddTreeNode handler. Without the
		/// flag check, repeated file selections would subscribe again, and AddTreeNode would run
		/// more than once per imported entity.
		/// </summary>
		private void GrabImportManagerEvents()
		{
			if (_registeredImportEventHandlers) return;

			_smeImport.ImportBank          += new EventHandler(AddTreeNode);
			_smeImport.ImportSupplier      += new EventHandler(AddTreeNode);
			_smeImport.ImportCustomer      += new EventHandler(AddTreeNode);
			_smeImport.ImportBankAccount   += new EventHandler(AddTreeNode);
			_smeImport.ImportLedgerEntry   += new EventHandler(AddTreeNode);
			_smeImport.ImportPurchaseInvoice += new EventHandler(AddTreeNode);
			_smeImport.ImportQuote         += new EventHandler(AddTreeNode);
			_smeImport.ImportReceipt       += new EventHandler(AddTreeNode);
			_smeImport.ImportRemittance    += new EventHandler(AddTreeNode);
			_smeImport.ImportSalesInvoice    += new EventHandler(AddTreeNode);
			_smeImport.ImportNominalAccount += new EventHandler(AddTreeNode);
			_smeImport.ImportStockTrans    += new EventHandler(AddTreeNode);

			_registeredImportEventHandlers = true;
		}

		#endregion

		#region public properties

		/// <summary>
		/// The setter does not touch the subscription flag, so a replacement instance is subscribed
		/// only if the flag is false when GrabImportManagerEvents next runs.
		/// </summary>
		public XMLImport SMEImport
		{
			get{ return _smeImport;}
			set{_smeImport = value ;}
		}

		#endregion

		#region public methods

		/// <summary>
		/// InitialiseUI must run first because it may create a new form, and the amend checkbox is
		/// hidden on that new form in PAYE-Master mode.
		/// </summary>
		public void Show()
		{
			InitialiseUI();
			if (_senderKey == "ToolsMenuPMWIntegration")
				_clientSynchForm.chkAmend.Visible = false;
			this._clientSynchForm.Show();
		}

		#endregion

		#region private methods
		#region public

		public string ConnectString
		{
			get { return _connectString; }
			set { _connectString = value; }
		}

		public string ImportPath
		{
			get { return _importPath; }
			set { _importPath = value; }
		}

		public string GUID
		{
			get { return _guid; }
			set { _guid = value; }
		}

		public string HtmlPath
		{
			get{return _htmlPath;}
			set{_htmlPath = value;}
		}

		public bool isNoAmendments
		{
			get {return _isNoAmendments;}
			set {_isNoAmendments = value;}
		}

		
		
		/// <summary>
		/// If the form is already visible it only shows the cancel question and keeps the current
		/// form. Otherwise it builds a fresh form, fills the file list and group tree on that form,
		/// then creates a new XMLImport with the flag cleared. The new XMLImport is subscribed only
		/// when a file is selected, which calls GrabImportManagerEvents.
		/// </summary>
		private void InitialiseUI()
		{
			if (_clientSynchForm.Visible)
			{
				MessageBox.Show(_clientSynchForm, _cancelImportMessage,_clientSynchHeader, MessageBoxButtons.YesNo);
			}
			else
			{
				this._clientSynchForm = null;
				this._clientSynchForm = new fmClientSynch();

				// Must follow the form creation because it adds file entries to the new form.
				FilterFileList();
				BuildTreeGroups();
				_clientSynchForm.ExpandRoot();

				_smeImport = null;
				_smeImport = new XMLImport();
				_registeredImportEventHandlers = false;

				if (_senderKey == "ToolsMenuPMWIntegration")
					_clientSynchForm.FromPayeMaster = true;
				else
					_clientSynchForm.FromPayeMaster = false;

				// Handlers are attached only to the form created just above; earlier forms are
				// dropped.
				_clientSynchForm.NodeSelected        += new ImportEvent(onNodeSelected);
				_clientSynchForm.GroupSelected       += new ImportEvent(onGroupSelected);
				_clientSynchForm.ListItemSelected    += new ImportEvent(onListItemSelected);
				_clientSynchForm.ListItemChecked     += new ItemCheckEventHandler(onListItemChecked); 
				_clientSynchForm.FileSelected        += new ImportEvent(onFileSelected);
				_clientSynchForm.DoImport            += new EventHandler(onDoImport);
				_clientSynchForm.CancelImport        += new EventHandler(onCancelImport);
			}
		}

		#endregion

		#endregion

		#region event handlers

		/// <summary>
		/// Reads isNoAmendments from the form before raising onImport, so subscribers can read
		/// either the argument or the property. The form is hidden only after subscribers have run.
		/// </summary>
		public void onDoImport(Object sender, EventArgs e)
		{
			int ImportOption = 0;
			if (_senderKey == "ToolsMenuPMWIntegration")
			{
				ImportOption = 2;
				_clientSynchForm.FromPayeMaster = true;
			}

			_isNoAmendments = _clientSynchForm.isNoAmendments;
			if (onImport != null)
				onImport(sender, e, _isNoAmendments, ImportOption);
			if (_clientSynchForm != null)
				_clientSynchForm.Hide();
			
		}

		/// <summary>
		/// Asks for confirmation and hides the form only on Yes; No leaves the review open.
		/// </summary>
		public void onCancelImport(Object sender, EventArgs e)
		{
			if (senderKey == "ToolsMenuPMWIntegration")
				_clientSynchHeader = "Import adjustments from PAYE-Master";

			if (MessageBox.Show(_clientSynchForm, _cancelImportMessage,_clientSynchHeader, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
				_clientSynchForm.Hide();
		}

		/// <summary>
		/// Writes an exclusion_report document with a system_exclusions element for each entry of
		/// exQueue, then a manual_exclusions element for each entry of clientExQueue. For example,
		/// exQueue {"A","B"} and an empty clientExQueue give two system_exclusions elements.
		/// Nothing is saved when both are empty or when either is null, because a null collection
		/// throws inside the try. Errors are only written to the console.
		/// </summary>
		public void GenerateExclusionReport(StringCollection exQueue, StringCollection clientExQueue, string fullPath )
		{
			XmlDocument document = new XmlDocument();

			try
			{
				if (exQueue != null || clientExQueue != null)
					if (exQueue.Count >0 || clientExQueue.Count >0)
					{
						document.LoadXml("<exclusion_report></exclusion_report>");
						
						XmlNode node;
						XmlElement root = document.DocumentElement;

						for (int i=0;i<exQueue.Count;i++)
						{
							node = document.CreateNode(XmlNodeType.Element, "system_exclusions","");
							node.InnerText = exQueue[i].ToString();
							root.AppendChild(node);
							
						}

						for (int i=0;i<clientExQueue.Count;i++)
						{
							node = document.CreateNode(XmlNodeType.Element, "manual_exclusions","");
							node.InnerText = clientExQueue[i].ToString();
							root.AppendChild(node);
							
						}
						
						// Overwrites any existing file at fullPath.
						document.Save(fullPath);
					}
			}
			catch (Exception exc)
			{
				Console.WriteLine(exc.Message);
			}
		}

		#region Tree logic

		/// <summary>
		/// Clears the tree and adds the twelve group nodes in a fixed order. Each node's text is
		/// its key with the first letter capitalised, e.g. "bank accounts" becomes "Bank accounts".
		/// The tag keeps the lower-case key used for matching.
		/// </summary>
		public void BuildTreeGroups()
		{
			if (this._clientSynchForm == null) return;
			this._clientSynchForm.ClearTree();

			TreeNode node;

			node = new TreeNode(_nomAccounts.Substring(0,1).ToUpper() + _nomAccounts.Substring(1));
			node.Tag = _nomAccounts;
			this._clientSynchForm.AddGroupNode(node);
			this._currentList = node ;
			node = null;

			node = new TreeNode(_supplier.Substring(0,1).ToUpper() + _supplier.Substring(1));
			node.Tag = _supplier;
			this._clientSynchForm.AddGroupNode(node);
			this._currentList = node ;
			node = null;

			node = new TreeNode(_customer.Substring(0,1).ToUpper() + _customer.Substring(1));
			node.Tag = _customer;
			this._clientSynchForm.AddGroupNode(node);
			node = null;

			node = new TreeNode(_bank.Substring(0,1).ToUpper() + _bank.Substring(1));
			node.Tag = _bank;
			this._clientSynchForm.AddGroupNode(node);
			node = null;

			node = new TreeNode(_bankAcct.Substring(0,1).ToUpper() + _bankAcct.Substring(1));
			node.Tag = _bankAcct;
			this._clientSynchForm.AddGroupNode(node);
			node = null;

			node = new TreeNode(_ledgerEnt.Substring(0,1).ToUpper() + _ledgerEnt.Substring(1));
			node.Tag = _ledgerEnt;
			this._clientSynchForm.AddGroupNode(node);
			node = null;

			node = new TreeNode(_stockTrans.Substring(0,1).ToUpper() + _stockTrans.Substring(1));
			node.Tag = _stockTrans;
			this._clientSynchForm.AddGroupNode(node);
			node = null;

			node = new TreeNode(_quote.Substring(0,1).ToUpper() + _quote.Substring(1));
			node.Tag = _quote;
			this._clientSynchForm.AddGroupNode(node);
			node = null;

			node = new TreeNode(_receipt.Substring(0,1).ToUpper() + _receipt.Substring(1));
			node.Tag = _receipt;
			this._clientSynchForm.AddGroupNode(node);
			node = null;

			node = new TreeNode(_remittance.Substring(0,1).ToUpper() + _remittance.Substring(1));
			node.Tag = _remittance;
			this._clientSynchForm.AddGroupNode(node);
			node = null;

			node = new TreeNode(_purchase.Substring(0,1).ToUpper() + _purchase.Substring(1));
			node.Tag = _purchase;
			this._clientSynchForm.AddGroupNode(node);
			node = null;

			node = new TreeNode(_sales.Substring(0,1).ToUpper() + _sales.Substring(1));
			node.Tag = _sales;
			this._clientSynchForm.AddGroupNode(node);
			node = null;
		}

		#endregion

		#region Import logic

		/// <summary>
		/// Reads the full text of every *.xml file in the import folder. In PAYE-Master mode the
		/// content pattern must be found after the first character. In ClientSync mode the GUID
		/// must be found. Any other mode lists nothing, and a missing folder returns quietly.
		/// </summary>
		private void FilterFileList()
		{
			if (_importPath == "" || !Directory.Exists(_importPath)) return;
			
			String xmlString;
			String[] files = Directory.GetFiles(_importPath, _xmlPattern);

			for (int i=0;i<files.Length;i++)
			{				
				using (StreamReader sReader = File.OpenText(files[i]))
				{
					xmlString = sReader.ReadToEnd();
					if (_senderKey == "ToolsMenuPMWIntegration" && xmlString.IndexOf(_contentPattern) > 0 )
						_clientSynchForm.AddItemFileList(files[i]);
					else if (_senderKey == "ToolsMenuClientSyncImport" && xmlString.IndexOf(_guid) > 0 )
						_clientSynchForm.AddItemFileList(files[i]);
				}
				
			}
		}

		/// <summary>
		/// Runs the steps in this order: reset the stock list, rebuild and expand the tree, replace
		/// every entity container, and make sure the current XMLImport is subscribed. Only then is
		/// the file parsed and imported, so the events fill the fresh tree. If the file does not
		/// exist, the tree is reset but nothing is imported.
		/// </summary>
		private void onFileSelected(object selection)
		{
			ResetList();
			this._clientSynchForm.InitialiseNode();
			string xmlstring = "";
			string fname = selection.ToString();
			BuildTreeGroups();
			_clientSynchForm.ExpandRoot();
			ResetListContainers();
			GrabImportManagerEvents();

			if (File.Exists(fname))
			{
				using (StreamReader sReader = File.OpenText(fname))
				{
					xmlstring = sReader.ReadToEnd();
				}
				
				// Clearing the resolver stops the parser from fetching external DTDs or entities
				// named in the file.
				_importDoc.XmlResolver = null;
				_importDoc.InnerXml = xmlstring;
				
				//using the SME XML import
				try
				{
					// Import errors are only logged to the console, so the form keeps whatever was
					// added before the failure.
					_smeImport.Import(_importDoc, _connectString);
				}
				catch (Exception exc)
				{
					Console.WriteLine(exc.Message);
				}
			}
		}
		
		/// <summary>
		/// Gives each entity type an empty list so entities from a previously selected file are not
		/// mixed in.
		/// </summary>
		private void ResetListContainers()
		{
			_custList = new cCustomerList();
			_suppList = new cSupplierList();
			_bankList = new cBankList();
			_acctList = new cBankAccountList();
			_ledger = new cLedger();
			_invList = new cPurchaseInvoiceList();
			_salesList = new cSalesInvoiceList();
			_receiptList = new cReceiptList();
			_remittanceList = new cRemittanceList();
			_quoteList = new cQuoteList();
			_nominalList = new cNominalList();
			_movementList = new StockTransList();
		}

		/// <summary>
		/// Replaces only the stock movement list; on the onFileSelected path ResetListContainers
		/// replaces it again right after.
		/// </summary>
		private void ResetList()
		{
			_movementList = null;
			_movementList = new StockTransList();
		}

		#endregion

		#region Binding and data setting

		/// <summary>
		/// Returns a new array on every call, so callers such as onGroupSelected can rename a
		/// column without affecting other groups. Each column is built fresh and cloned into the
		/// array. Columns without an explicit width keep the ColumnHeader default. An unknown key
		/// returns null.
		/// </summary>
		private ColumnHeader[] BuildColumnHeaders(string listType)
		{
			ColumnHeader[] colHeaders = null;
			ColumnHeader col = null;
			switch (listType)
			{
				case _codeType:
					colHeaders = new ColumnHeader[3];
					col = new ColumnHeader();
					col.Text = _code;
					colHeaders[0] = (ColumnHeader)col.Clone();
					
					col = new ColumnHeader();
					col.Width = 80;
					col.Text = _desc;
					colHeaders[1] = (ColumnHeader)col.Clone();
					
					col = new ColumnHeader();
					col.Width = 80;
					col.Text = _vatCode;
					colHeaders[2] = (ColumnHeader)col.Clone();
					
					break;

				case _stockType:
					colHeaders = new ColumnHeader[4];
					col = new ColumnHeader();
					col.Text = _code;
					colHeaders[0] = (ColumnHeader)col.Clone();
					
					col = new ColumnHeader();
					col.Text = _quantity;
					colHeaders[1] = (ColumnHeader)col.Clone();

					col = new ColumnHeader();
					col.Text = _date;
					colHeaders[2] = (ColumnHeader)col.Clone();

					col = new ColumnHeader();
					col.Text = _transaction_type;
					colHeaders[3] = (ColumnHeader)col.Clone();
					break;

				case _contactType:
					colHeaders = new ColumnHeader[5];
					col = new ColumnHeader();
					col.Text = _code;
					colHeaders[0] = (ColumnHeader)col.Clone();

					col = new ColumnHeader();
					col.Text = _name;
					colHeaders[1] = (ColumnHeader)col.Clone();
					
					col = new ColumnHeader();
					col.Text = _contact;
					colHeaders[2] = (ColumnHeader)col.Clone();
					
					col = new ColumnHeader();
					col.Width = 80;
					col.Text = _tel ;
					colHeaders[3] = (ColumnHeader)col.Clone();

					col = new ColumnHeader();
					col.Width = 120;
					col.Text = _email ;
					colHeaders[4] = (ColumnHeader)col.Clone();

					break;

				// Six columns: Date, Reference, Contact, Net, VAT Total, No. of Lines; the Contact
				// caption is renamed per group by onGroupSelected.
				case _invoiceType:
					colHeaders = new ColumnHeader[6];
					col = new ColumnHeader();
					col.Text = _date;
					colHeaders[0] = (ColumnHeader)col.Clone();
					
					col = new ColumnHeader();
					col.Width = 80;
					col.Text = _ref;
					colHeaders[1] = (ColumnHeader)col.Clone();
					
					col = new ColumnHeader();
					col.Text = _contact;
					colHeaders[2] = (ColumnHeader)col.Clone();

					col = new ColumnHeader();
					col.Text = _amount;
					colHeaders[3] = (ColumnHeader)col.Clone();
					
					col = new ColumnHeader();
					col.Width =80;
					col.Text = _vat_total;
					colHeaders[4] = (ColumnHeader)col.Clone();

					col = new ColumnHeader();
					col.Width = 80;
					col.Text = _lines ;
					colHeaders[5] = (ColumnHeader)col.Clone();

					break;
				
				case _ledgerType:
					colHeaders = new ColumnHeader[4];
					col = new ColumnHeader();
					col.Text = _code;
					colHeaders[0] = (ColumnHeader)col.Clone();

					col = new ColumnHeader();
					col.Text = _amount;
					colHeaders[1] = (ColumnHeader)col.Clone();
					
					col = new ColumnHeader();
					col.Width = 80;
					col.Text = _desc ;
					colHeaders[2] = (ColumnHeader)col.Clone();
					
					col = new ColumnHeader();
					col.Width = 80;
					col.Text = _ref ;
					colHeaders[3] = (ColumnHeader)col.Clone();

					col = new ColumnHeader();
					break;

				case _accountType:
					colHeaders = new ColumnHeader[3];
					col = new ColumnHeader();
					col.Text = _code;
					colHeaders[0] = (ColumnHeader)col.Clone();

					col = new ColumnHeader();
					col.Width = 80;
					col.Text = _sortCode;
					colHeaders[1] = (ColumnHeader)col.Clone();
					
					col = new ColumnHeader();
					col.Width = 100;
					col.Text = _acctNo;
					colHeaders[2] = (ColumnHeader)col.Clone();
					break;
				
				case _paymentType:
					colHeaders = new ColumnHeader[4];
					col = new ColumnHeader();
					col.Text = _contact;
					colHeaders[0] = (ColumnHeader)col.Clone();

					col = new ColumnHeader();
					col.Width = 80;
					col.Text = _invoice;
					colHeaders[1] = (ColumnHeader)col.Clone();
					
					col = new ColumnHeader();
					col.Text = _amount;
					colHeaders[2] = (ColumnHeader)col.Clone();
					
					col = new ColumnHeader();
					col.Text = _date ;
					colHeaders[3] = (ColumnHeader)col.Clone();
					break;

				default:
					colHeaders = null;
					break;
			}
			return colHeaders;
		}

		/// <summary>
		/// Builds one row per entity, each checked by default, with the entity in Tag so the check
		/// and preview handlers can reach it. Sub-items follow the contact layout: code, name,
		/// primary contact, telephone, e-mail.
		/// </summary>
		private ListViewItem[] BindCustomers()
		{
			ListViewItem[] items = new ListViewItem[_custList.Count];
			for (int i=0;i<_custList.Count;i++)
			{
				items[i] = new ListViewItem();
				items[i].Text = _custList[i].Code;
				items[i].SubItems.Add(_custList[i].Name);
				items[i].SubItems.Add(_custList[i].PrimaryContact);
				items[i].SubItems.Add(_custList[i].Telephone);
				items[i].SubItems.Add(_custList[i].Email);
				items[i].Tag = _custList[i];
				items[i].Checked = true;
			}
			
			return items;
		}

		/// <summary>
		/// Same row layout as customers, built from the supplier list.
		/// </summary>
		private ListViewItem[] BindSuppliers()
		{
			ListViewItem[] items = new ListViewItem[_suppList.Count];
			for (int i=0;i<_suppList.Count;i++)
			{
				items[i] = new ListViewItem();
				items[i].Text = _suppList[i].Code;
				items[i].SubItems.Add(_suppList[i].Name);
				items[i].SubItems.Add(_suppList[i].PrimaryContact);
				items[i].SubItems.Add(_suppList[i].Telephone);
				items[i].SubItems.Add(_suppList[i].Email);
				items[i].Tag = _suppList[i];
				items[i].Checked = true;
			}
			
			return items;
		}

		/// <summary>
		/// Same row layout as customers, built from the bank list.
		/// </summary>
		private ListViewItem[] BindBanks()
		{
			ListViewItem[] items = new ListViewItem[_bankList.Count];
			for (int i=0;i<_bankList.Count;i++)
			{
				items[i] = new ListViewItem();
				items[i].Text = _bankList[i].Code;
				items[i].SubItems.Add(_bankList[i].Name);
				items[i].SubItems.Add(_bankList[i].PrimaryContact);
				items[i].SubItems.Add(_bankList[i].Telephone);
				items[i].SubItems.Add(_bankList[i].Email);
				items[i].Tag = _bankList[i];
				items[i].Checked = true;
			}
			
			return items;
		}

		/// <summary>
		/// Row text is the linked nominal account's analysis code, followed by its description,
		/// then sort code and account number joined by a space into one sub-item.
		/// </summary>
		private ListViewItem[] BindAccounts()
		{
			ListViewItem[] items = new ListViewItem[this._acctList.Count];
			for (int i=0;i<_acctList.Count;i++)
			{
				items[i] = new ListViewItem();
				items[i].Text = _acctList[i].NominalAccount.AnalysisCode;
				items[i].SubItems.Add(_acctList[i].NominalAccount.Description);
				items[i].SubItems.Add(_acctList[i].SortCode + " " + _acctList[i].AccountNumber);
				items[i].Tag = _acctList[i];
				items[i].Checked =true;
			}
			
			return items;
		}

		/// <summary>
		/// The base amount is shown with its sign flipped, e.g. a stored -150 appears as 150;
		/// Ledger2Html applies the same flip.
		/// </summary>
		private ListViewItem[] BindLedger()
		{
			ListViewItem[] items = new ListViewItem[this._ledger.Count];
			for (int i=0;i<_ledger.Count;i++)
			{
				items[i] = new ListViewItem();
				items[i].Text = _ledger[i].NominalAccount.AnalysisCode;
				items[i].SubItems.Add((_ledger[i].BaseAmount * -1).ToString());
				items[i].SubItems.Add(_ledger[i].LedgerRef);
				items[i].SubItems.Add(_ledger[i].UserReference);
				items[i].Tag = _ledger[i];
				items[i].Checked =true;
			}
			
			return items;
		}

		/// <summary>
		/// Shows analysis code, description and VAT code for each nominal account, each row checked
		/// by default.
		/// </summary>
		private ListViewItem[] BindNominalCodes()
		{
			ListViewItem[] items = new ListViewItem[_nominalList.Count];
			for (int i=0;i<_nominalList.Count;i++)
			{
				items[i] = new ListViewItem();
				items[i].Text = ((cNominalAccount)_nominalList[i]).AnalysisCode;
				items[i].SubItems.Add(((cNominalAccount)_nominalList[i]).Description);
				items[i].SubItems.Add(((cNominalAccount)_nominalList[i]).VATCode.ToString());
				items[i].Tag = _nominalList[i];
				items[i].Checked =true;
			}
			
			return items;
		}

		/// <summary>
		/// Dates use the long format here, unlike the short dates used for payments and quotes.
		/// </summary>
		private ListViewItem[] BindStockTrans()
		{
			ListViewItem[] items = new ListViewItem[_movementList.Count];
			for (int i=0;i<_movementList.Count;i++)
			{
				items[i] = new ListViewItem();
				items[i].Text = ((cStockTrans)_movementList[i]).Code;
				items[i].SubItems.Add(((cStockTrans)_movementList[i]).Quantity.ToString());
				items[i].SubItems.Add(((cStockTrans)_movementList[i]).TransDate.ToLongDateString());
				items[i].SubItems.Add(((cStockTrans)_movementList[i]).TransactionType);
				items[i].Tag = _movementList[i];
				items[i].Checked =true;
			}
			
			return items;
		}

		/// <summary>
		/// Values follow the payment layout: customer name, invoice reference, base value, and the
		/// short transaction date.
		/// </summary>
		private ListViewItem[] BindReceipt()
		{
			ListViewItem[] items = new ListViewItem[_receiptList.Count];
			for (int i=0;i<_receiptList.Count;i++)
			{
				items[i] = new ListViewItem();
				items[i].Text = ((cReceipt)_receiptList[i]).Customer.Name;
				items[i].SubItems.Add(((cReceipt)_receiptList[i]).Invoice.Reference);
				items[i].SubItems.Add(((cReceipt)_receiptList[i]).BaseValue.ToString());
				items[i].SubItems.Add(((cReceipt)_receiptList[i]).TransDate.ToShortDateString());
				items[i].Tag = _receiptList[i];
				items[i].Checked =true;
			}
			
			return items;
		}

		/// <summary>
		/// Same payment layout as receipts, with the supplier's name as the row text.
		/// </summary>
		private ListViewItem[] BindRemittance()
		{
			ListViewItem[] items = new ListViewItem[_remittanceList.Count];
			for (int i=0;i<_remittanceList.Count;i++)
			{
				items[i] = new ListViewItem();
				items[i].Text = ((cRemittance)_remittanceList[i]).Supplier.Name;
				items[i].SubItems.Add(((cRemittance)_remittanceList[i]).Invoice.Reference);
				items[i].SubItems.Add(((cRemittance)_remittanceList[i]).BaseValue.ToString());
				items[i].SubItems.Add(((cRemittance)_remittanceList[i]).TransDate.ToShortDateString());
				items[i].Tag = _remittanceList[i];
				items[i].Checked =true;
			}
			
			return items;
		}

		/// <summary>
		/// Fills the invoice layout with date, reference, contact name, base net and the number of
		/// quote lines, giving five values for the six invoice columns.
		/// </summary>
		private ListViewItem[] BindQuotes()
		{
			ListViewItem[] items = new ListViewItem[_quoteList.Count];
			for (int i=0;i<_quoteList.Count;i++)
			{
				items[i] = new ListViewItem();
				items[i].Text = ((cQuote)_quoteList[i]).TransDate.ToShortDateString();
				items[i].SubItems.Add(((cQuote)_quoteList[i]).Reference);
				items[i].SubItems.Add(((cQuote)_quoteList[i]).Contact.Name);
				items[i].SubItems.Add(((cQuote)_quoteList[i]).BaseQuoteNet.ToString());
				items[i].SubItems.Add(((cQuote)_quoteList[i]).Lines.Count.ToString());
				items[i].Tag = _quoteList[i];
				items[i].Checked =true;
			}
			
			return items;
		}

		#endregion

		#region Event Handlers
		
		/// <summary>
		/// Shows the parent group's list first, then writes the preview for the node's own tag, so
		/// list and preview stay in step.
		/// </summary>
		private void onNodeSelected(object node)
		{
			onGroupSelected(((TreeNode)node).Parent);
			GenerateHtmlFile(((TreeNode)node).Tag);
			
		}

		/// <summary>
		/// The selection's string form must equal one of the group-name constants; anything else
		/// returns without touching the list. Each group's rows are built once and cached. For
		/// example, opening Customers twice calls BindCustomers only the first time and rebinds the
		/// same rows after that.
		/// </summary>
		private	void onGroupSelected(object node)
		{
			string group = node.ToString();
			ColumnHeader[]	headers;
			ListViewItem[]  items;

			#region Build expression
			switch (group)
			{
				case _nomAccounts:
					headers = this.BuildColumnHeaders(_codeType);
					
					if (_nomListItems != null)
						items = _nomListItems;
					else
					{
						items = this.BindNominalCodes();
						_nomListItems = items;
					}
					break;
				
				case _stockTrans:
					headers = this.BuildColumnHeaders(_stockType);
					if (_stockTransItems != null)
						items = _stockTransItems;
					else
					{
						items = this.BindStockTrans();
						_stockTransItems = items;
					}
					break;
				
				case _customer:
					headers = this.BuildColumnHeaders(_contactType);
					if (_customerItems != null)
						items = _customerItems;
					else
					{
						items = this.BindCustomers();
						_customerItems = items;
					}
					break;
				
				case _supplier:
					headers = this.BuildColumnHeaders(_contactType);
					if (_supplierItems != null)
						items = _supplierItems;
					else
					{
						items = this.BindSuppliers();
						_supplierItems = items;
					}
					break;
				
				case _bank:
					headers = this.BuildColumnHeaders(_contactType);
					if (_bankItems != null)
						items = _bankItems;
					else
					{
						items = this.BindBanks();
						_bankItems = items;
					}
					break;
				
				// Headers are a new array from BuildColumnHeaders, so renaming the contact column
				// to "Customer" affects only this binding.
				case _sales:
					headers = this.BuildColumnHeaders(_invoiceType);
					headers[2].Text = "Customer";
					if (_salesItems != null)
						items = _salesItems;
					else
					{
						items = this.BindSalesInvoice() ;
						_salesItems = items;
					}
					break;
				
				case _purchase:
					headers = this.BuildColumnHeaders(_invoiceType);
					headers[2].Text = "Supplier";
					if (_purchaseItems != null)
						items = _purchaseItems;
					else
					{
						items = this.BindPurchInvoice();
						_purchaseItems = items;
					}
					break;
				
				case _quote:
					headers = this.BuildColumnHeaders(_invoiceType);
					headers[2].Text = "Customer";
					if (_quoteItems != null)
						items = _quoteItems;
					else
					{
						items = this.BindQuotes();
						_quoteItems = items;
					}
					break;
				
				case _ledgerEnt:
					headers = this.BuildColumnHeaders(_ledgerType);
					if (_ledgerEntItems != null)
						items = _ledgerEntItems;
					else
					{
						items = this.BindLedger();
						_ledgerEntItems = items;
					}
					break;
				
				case _remittance:
					headers = this.BuildColumnHeaders(_paymentType);
					if (_remittanceItems != null)
						items = _remittanceItems;
					else
					{
						items = this.BindRemittance();
						_remittanceItems = items;
					}
					break;
				
				case _receipt:
					headers = this.BuildColumnHeaders(_paymentType);
					if (_receiptItems != null)
						items = _receiptItems;
					else
					{
						items = this.BindReceipt();
						_receiptItems = items;
					}
					break;
				
				case _bankAcct:
					headers = this.BuildColumnHeaders(_accountType);
					if (_bankAcctItems != null)
						items = _bankAcctItems ;
					else
					{
						items = this.BindAccounts();
						_bankAcctItems = items;
					}
					break;

				default:
					return;
			}
			#endregion

			#region Bind expression

			// Columns are set before the rows are bound so sub-items line up with the new headers.
			_clientSynchForm.SetListColumns(headers);
			_clientSynchForm.BindList(items);
			_clientSynchForm.Refresh();
			#endregion
		}

		/// <summary>
		/// The row's Tag holds the entity, so the preview shows the same object the list row was
		/// built from.
		/// </summary>
		private void onListItemSelected(object item)
		{
			GenerateHtmlFile(((ListViewItem)item).Tag);
		}
		
		/// <summary>
		/// Maps the row's entity type to a label. The tests run in sequence without else, so the
		/// last match wins, and an unknown type leaves the label empty. Stock movements and quotes
		/// are labelled "stock trans" and "quotes", which differ from their group keys. NewValue is
		/// the state the item is changing to, and it becomes CurrentValue in the raised event.
		/// </summary>
		private void onListItemChecked(object sender, ItemCheckEventArgs e)
		{
			string itemType = "";
			if (((ListViewItem)sender).Tag is cNominalAccount)
				itemType = _nomAccounts;
			if (((ListViewItem)sender).Tag is cStockTrans)
				itemType = "stock trans";
			if (((ListViewItem)sender).Tag is cSupplier)
				itemType = _supplier;
			if (((ListViewItem)sender).Tag is cCustomer)
				itemType = _customer;
			if (((ListViewItem)sender).Tag is cBank)
				itemType = _bank;
			if (((ListViewItem)sender).Tag is cSalesInvoice)
				itemType = _sales;
			if (((ListViewItem)sender).Tag is cPurchaseInvoice)
				itemType = _purchase;
			if (((ListViewItem)sender).Tag is cQuote)
				itemType = "quotes";
			if (((ListViewItem)sender).Tag is cLedgerItem)
				itemType = _ledgerEnt;
			if (((ListViewItem)sender).Tag is cReceipt)
				itemType = _receipt;
			if (((ListViewItem)sender).Tag is cRemittance)
				itemType = _remittance;
			if (((ListViewItem)sender).Tag is cBankAccount)
				itemType = _bankAcct;

			ImportEventArgs eventArgs = new ImportEventArgs();
			if (e.NewValue == CheckState.Checked)
				eventArgs.CurrentValue = true ;
			else
				eventArgs.CurrentValue = false;

			if (onItemSelectedClientSync != null)
				onItemSelectedClientSync(itemType,((ListViewItem)sender).Tag, eventArgs);
		}

		#region Print functions
		
		/// <summary>
		/// Opens the page and the title element; each helper writes the title text, closes the
		/// title and supplies the body, so the helpers must keep that split. An object of no listed
		/// type gives a page with an open, empty title. The old file is deleted before a new one is
		/// written at the same path, and the form is then pointed at it with the file URL prefix.
		/// </summary>
		private void GenerateHtmlFile(object item)
		{
			StringBuilder sb = new StringBuilder();

			sb.Append("<html>" + _styleSheet +  "<head>");
			
			sb.Append("<title>");

			if (item is cCustomer    || 
				item is cSupplier    ||
				item is cBank)
				sb.Append(this.Contact2Html(item));
			if (item is cBankAccount)
				sb.Append(this.Account2Html((cBankAccount)item));
			if (item is cReceipt)
				sb.Append(this.Receipt2Html((BRAROZO.SME.Invoice.cReceipt)item));
			if (item is cRemittance)
				sb.Append(this.Remittance2Html((BRAROZO.SME.Invoice.cRemittance)item));
			if (item is cSalesInvoice ||
				item is cPurchaseInvoice )
				sb.Append(this.Transaction2Html((cTransaction)item));
			if (item is cQuote)
				sb.Append(this.Quote2Html((cQuote)item));
			if (item is cLedgerItem)
				sb.Append(this.Ledger2Html((cLedgerItem)item));
			if (item is cNominalAccount)
				sb.Append(this.NomAccount2Html((cNominalAccount)item));
			if (item is cStockTrans)
				sb.Append(this.StockTrans2Html((cStockTrans)item));
						
			sb.Append("</html>");

			//delete old file
			File.Delete(_htmlPath);

			StreamWriter writer = File.CreateText(_htmlPath);
			writer.Write(sb.ToString());
			writer.Flush();
			writer.Close();

			_clientSynchForm.HtmlPath = _urlPreface + _htmlPath;
			_clientSynchForm.ShowItemSummary();
			
		}

		/// <summary>
		/// Convert.ToString turns null into an empty string, so missing fields show blank, and
		/// HtmlEncode escapes characters such as &lt; and &amp;. Numbers and dates appended
		/// elsewhere without this call are written as plain text.
		/// </summary>
		private static string Encode(object value)
		{
			return WebUtility.HtmlEncode(Convert.ToString(value));
		}

		/// <summary>
		/// Casts to cContact, so only contact types reach here. Shared fields come first, then the
		/// customer or supplier block with categories, EC, VAT and nominal codes, and last invoice
		/// date. A bank gets only the shared fields.
		/// </summary>
		private string Contact2Html(object item)
		{
			cContact contact = (cContact)item;

			StringBuilder sb = new StringBuilder();
			sb.Append(Encode(contact.Name));
			sb.Append("</title><body>");
			sb.Append("<p>" + Encode(contact.Code) + ": " + Encode(contact.Name) + "</p>");
			sb.Append("<p>Primary Contact: "+Encode(contact.PrimaryContact)+"</p>");
			sb.Append("<p>Telephone: " + Encode(contact.Telephone) + "</p>");
			sb.Append("<p>Fax: " + Encode(contact.Fax) + "</p>");
			sb.Append("<p>Email: " + Encode(contact.Email) + "</p>");
			sb.Append("<p></p>");

			if (item is cCustomer)
			{
				cCustomer customer = (cCustomer)item;
				sb.Append("<p>Cat 1: " + Encode(customer.Cat1) + "</p>");
				sb.Append("<p>Cat 2: " + Encode(customer.Cat2) + "</p>");
				sb.Append("<p>EC Code: " + Encode(customer.EECCode.Code) + "</p>");
				sb.Append("<p>Vat Code: " + Encode(customer.VatCode) + "</p>");
				sb.Append("<p>Nom Code: " + Encode(customer.NominalAccount.AnalysisCode) + "</p>");
				sb.Append("<p>Last Invoiced: " + customer.LastInvoiceDate.ToShortDateString() + "</p>");
				
			}
			else if (item is cSupplier)
			{
				cSupplier supplier = (cSupplier)item;
				sb.Append("<p>Cat 1: " + Encode(supplier.Cat1) + "</p>");
				sb.Append("<p>Cat 2: " + Encode(supplier.Cat2) + "</p>");
				sb.Append("<p>EC Code: " + Encode(supplier.EECCode.Code) + "</p>");
				sb.Append("<p>Vat Code: " + Encode(supplier.VatCode) + "</p>");
				sb.Append("<p>Nom Code: " + Encode(supplier.NominalAccount.AnalysisCode) + "</p>");
				sb.Append("<p>Last Invoiced: " + supplier.LastInvoiceDate.ToShortDateString() + "</p>");
			}

			sb.Append("</body>");

			return sb.ToString();
		}

		/// <summary>
		/// The title is the customer name. The body repeats the name with the base value and
		/// currency code, then the payment date, the invoice reference with its date, the receipt
		/// reference and the credit bank account.
		/// </summary>
		private string Receipt2Html(cReceipt receipt)
		{
			StringBuilder sb = new StringBuilder();
			sb.Append(Encode(receipt.Customer.Name));
			sb.Append("</title><body>");
			sb.Append("<p>" + Encode(receipt.Customer.Name) +" for "+receipt.BaseValue + Encode(receipt.CurrencyCode.CurrencyCode) + "</p>");
			sb.Append("<p>Payment date: "+receipt.TransDate.ToShortDateString()+"</p>");
			sb.Append("<p>Invoice: " + Encode(receipt.Invoice.Reference) + "(" + receipt.Invoice.TransDate.ToShortDateString() + ")</p>");
			
			sb.Append("<p>Reference: " + Encode(receipt.Reference) + "</p>");
			sb.Append("<p>Credit account: " + Encode(receipt.BankAccount.SortCode) + " " +Encode(receipt.BankAccount.AccountNumber) + "</p>");
			
			sb.Append("</body>");

			return sb.ToString();
		}

		/// <summary>
		/// Same layout as Receipt2Html, using the supplier and the paying bank account, with a
		/// space before the currency code.
		/// </summary>
		private string Remittance2Html(cRemittance remittance)
		{
			StringBuilder sb = new StringBuilder();
			sb.Append(Encode(remittance.Supplier.Name));
			sb.Append("</title><body>");
			sb.Append("<p>" + Encode(remittance.Supplier.Name) +" for "+remittance.BaseValue + " " + Encode(remittance.CurrencyCode.CurrencyCode) + "</p>");
			sb.Append("<p>Payment date: "+remittance.TransDate.ToShortDateString()+"</p>");
			sb.Append("<p>Invoice: " + Encode(remittance.Invoice.Reference) + "(" + remittance.Invoice.TransDate.ToShortDateString() + ")</p>");
			
			sb.Append("<p>Reference: " + Encode(remittance.Reference) + "</p>");
			sb.Append("<p>Bank account: " + Encode(remittance.BankAccount.SortCode) + " " +Encode(remittance.BankAccount.AccountNumber) + "</p>");
			
			sb.Append("</body>");

			return sb.ToString();
		}

		/// <summary>
		/// The nominal line joins analysis code and description with no separator, e.g. code 1200
		/// and "Bank" give "1200Bank".
		/// </summary>
		private string Account2Html(cBankAccount account)
		{
			StringBuilder sb = new StringBuilder();
			sb.Append("Bank account: " + Encode(account.NominalAccount.AnalysisCode));
			sb.Append("</title><body>");
			sb.Append("<p>Bank account: " + Encode(account.NominalAccount.AnalysisCode) + "</p>" );
			sb.Append("<p>Sort code: " + Encode(account.SortCode) + "</p>" );
			sb.Append("<p>Account number: " + Encode(account.AccountNumber) + "</p>" );
			sb.Append("<p>Nominal code: " + Encode(account.NominalAccount.AnalysisCode) + Encode(account.NominalAccount.Description) + "</p>" );
			sb.Append("</body>");
			return sb.ToString();
		}

		private string Transaction2Html(cTransaction transaction)
		{
			StringBuilder sb = new StringBuilder();
			sb.Append(Encode(transaction.Contact.Name));
			sb.Append("</title><body>");
			sb.Append("<p>Invoiced " + Encode(transaction.Contact.Name) + " for " + transaction.BaseInvoiceTotal + " " + Encode(transaction.CurrCode.CurrencyCode) + "</p>");
			sb.Append("<p>Invoice date: " + transaction.TransDate.ToShortDateString() + "</p>");
			sb.Append("<p>Reference: " + Encode(transaction.Reference) + "</p>");
			sb.Append("<p>Lines:</p>");
			sb.Append("<TABLE border=\"0\"");
			sb.Append("<tr><th>Line</th><th>Nominal Code</th><th>Description</th><th>Vat code</th><th>Vat Total</th><th>Net</th></tr>"  );
			sb.Append("<TBODY>");
			int iLine = 0;
			for (int i = 0; i<transaction.Lines.Count;i++)
			{
				iLine = ((cTransactionLine)transaction.Lines[i]).InvoiceLine + 1 ;
				sb.Append("<tr><td>" + iLine.ToString() + "</td>" +
					"<td>" + Encode(((cTransactionLine)transaction.Lines[i]).NominalAccount.AnalysisCode) + "</td>" +
					"<td>" + Encode(((cTransactionLine)transaction.Lines[i]).NominalAccount.Description) + "</td>" +
					"<td>" + Encode(((cTransactionLine)transaction.Lines[i]).VATCode.Code) + "</td>" +
					"<td>" + ((cTransactionLine)transaction.Lines[i]).BaseVat + "</td>" +
					"<td>" + ((cTransactionLine)transaction.Lines[i]).BaseNet + "</td></tr>");
			}
			sb.Append("</TBODY>");
			sb.Append("</body>");


			return sb.ToString();
		}

		/// <summary>
		/// Quote line numbers are shown as stored, without the +1 used for invoice lines, and the
		/// header row uses td cells.
		/// </summary>
		private string Quote2Html(cQuote quote)
		{
			StringBuilder sb = new StringBuilder();
			sb.Append(Encode(quote.Contact.Name));
			sb.Append("</title><body>");
			sb.Append("<p>Quoted " + Encode(quote.Contact.Name) + " for " + quote.BaseQuoteTotal + " " + Encode(quote.CurrCode.CurrencyCode) + "</p>");
			sb.Append("<p>Quote date: " + quote.TransDate.ToShortDateString() + "</p>");
			sb.Append("<p>Reference: " + Encode(quote.Reference) + "</p>");
			sb.Append("<p>Internal reference: "+Encode(quote.UserRef) +"</p>");
			sb.Append("<p>Lines:</p>");
			sb.Append("<TABLE border=\"0\"");
			sb.Append("<tr><td>Line</td><td>Nominal Code</td><td>Description</td><td>Vat code</td><td>Vat Total</td><td>Net</td></tr>"  );
			sb.Append("<TBODY>");
			for (int i = 0; i<quote.Lines.Count;i++)
			{
				sb.Append("<tr><td>" + Encode(((cQuoteLine)quote.Lines[i]).QuoteLine) + "</td>" +
					"<td>" + Encode(((cQuoteLine)quote.Lines[i]).NominalAccount.AnalysisCode) + "</td>" +
					"<td>" + Encode(((cQuoteLine)quote.Lines[i]).NominalAccount.Description) + "</td>" +
					"<td>" + Encode(((cQuoteLine)quote.Lines[i]).VATCode.Code) + "</td>" +
					"<td>" + ((cQuoteLine)quote.Lines[i]).BaseVat + "</td>" +
					"<td>" + ((cQuoteLine)quote.Lines[i]).BaseNet + "</td></tr>");
			}
			sb.Append("</TBODY>");
			sb.Append("</body>");


			return sb.ToString();
		}

		/// <summary>
		/// The amount is negated for display, matching the ledger list, e.g. a stored -75.50 shows
		/// as 75.50.
		/// </summary>
		private string Ledger2Html(cLedgerItem ledgItem)
		{
			StringBuilder sb = new StringBuilder();
			sb.Append("Ledger entry: " + Encode(ledgItem.NominalAccount.AnalysisCode) );
			sb.Append("</title><body>");
			sb.Append("<p>Ledger entry: " + Encode(ledgItem.NominalAccount.AnalysisCode) + " for " + (ledgItem.BaseAmount * -1) + Encode(ledgItem.CurrencyCode.CurrencyCode) + "</p>");
			sb.Append("<p>Date:" + ledgItem.TransDate.ToShortDateString() + "</p>" );
			sb.Append("<p>Reference: " + Encode(ledgItem.UserReference) + "</p>" );
			sb.Append("</body>");			
			return sb.ToString();
		}

		/// <summary>
		/// The title shows the account description after the "Nominal Account Code" label, and the
		/// body lists code, description and VAT code.
		/// </summary>
		private string NomAccount2Html(cNominalAccount account)
		{
			StringBuilder sb = new StringBuilder();
			sb.Append("Nominal Account Code: " + Encode(account.Description));
			sb.Append("</title><body>");
			sb.Append("<p>Code: " + Encode(account.AnalysisCode) + "</p>" );
			sb.Append("<p>Description: " + Encode(account.Description) + "</p>" );
			sb.Append("<p>VAT Code: " + Encode(account.VATCode) + "</p>" );
			sb.Append("</body>");			
			return sb.ToString();
		}

		/// <summary>
		/// Quantity is appended as plain text. The date uses the long format to match the stock
		/// list rows.
		/// </summary>
		private string StockTrans2Html(cStockTrans movement)
		{
			StringBuilder sb = new StringBuilder();
			sb.Append("Stock Code: " + Encode(movement.Code));
			sb.Append("</title><body>");
			sb.Append("<p>Code: " + Encode(movement.Code) + "</p>" );
			sb.Append("<p>Quantity: " + movement.Quantity + "</p>" );
			sb.Append("<p>Stock Description: " + Encode(movement.Description) + "</p>" );
			sb.Append("<p>Date: " + movement.TransDate.ToLongDateString() + "</p>" );
			sb.Append("<p>Reference: " + Encode(movement.Reference) + "</p>" );
			sb.Append("<p>Transaction Type: " + Encode(movement.TransactionType) + "</p>" );
			sb.Append("</body>");			
			return sb.ToString();
		}

		#endregion

		#endregion

		#endregion

	}
}
