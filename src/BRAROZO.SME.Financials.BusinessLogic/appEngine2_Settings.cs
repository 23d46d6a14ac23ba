/*
 * Holds the settings for the current company session (VAT flags, print layout, passwords, period
 * IDs, master lists) and runs the client-sync import and export work. AttachCompany sets
 * connectBroker and builds the lookup codes, control accounts and current company from it, fills
 * the master lists and refreshes the periods. SetAppEngineSettings or LoadNewSessionSettings then
 * copies the session values in. ImportXml wires an ImportManager to a cImportManager, and its
 * completion runs onImportCompleted, which raises ImportCompleted. ExportAccountantCopy picks a
 * full Broker wizard export or ExportAdjustments from the company's editing mode, and the wizard
 * handlers update that mode and the review date. Most of these methods use the currentCompany and
 * objLookupCodes fields directly, so a company must be attached before they are called.
 */
using System;
using System.Data.OleDb;
using System.Windows.Forms;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME.Codes;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Financials.Win.Events;
using BRAROZO.SME.ClientSynch;

namespace BRAROZO.SME.Financials.BusinessLogic
{
	public partial class appEngine
	{
		private const string _schemaFile = "financials_schema.xsd";
		private const string _defaultsFile = "financials_data.xml";
		private const string _queryDefs = "financials_query.xml";

		private const string _nominalPartner = "Partner";
		private const string _nominalLimited = "Ltd";
		private const string _nominalBrarozo = "BRAROZO";
		private const string _nominalStandard = "Standard";
		private const string _nominalRestaurant = "Restaurant";
		private const string _nominalRetail = "Retail";
		private const string _nominalService = "Service";
		private const string _nominalConstruction = "Construction";

		/// <summary>
		/// ExportAdjustments adds _adjExt to the adjustments file name it builds, and
		/// onImportCompleted adds _exclusionExt to the exclusion report name.
		/// </summary>
		private const string _adjExt = "_adj.xml";
		private const string _exclusionExt = "_er.xml";

		#region Private Members

		#region Results from ADODB v2.1
		private BRAROZO.Core.DataAccess.Connection m_objConnection;
		private OleDbTransaction m_objTransaction;
		private bool m_hasTransactionBeenInitialized;

		#endregion

		/// <summary>
		/// License object for this terminal
		/// </summary>
		private BRAROZO.SME.Licensing.License pLicence;
		/// <summary>
		/// Guid of company currently logged into
		/// </summary>
		private string pCompanyGuid;
		/// <summary>
		/// Start of current period - where to go when cancel is clicked
		/// </summary>
		private DateTime dtRunDate;
		private DateTime dtLastRunDate;
		/// <summary>
		/// true to decrement stock levels
		/// </summary>
		private bool bDecrementStockLevels;
		/// <summary>
		/// true to run check stock levels
		/// </summary>
		private bool bCheckStockLevels;
		/// <summary>
		/// flag for pre printed invoices
		/// </summary>
		private bool bPrePrintedInvoices;
		/// <summary>
		/// flag for company logo on invoices
		/// </summary>
		private bool bCompanyLogoInv;
		/// <summary>
		/// flag for pre printed statements
		/// </summary>
		private bool bPrePrintedStatements;
		/// <summary>
		/// flag for company logo on statements
		/// </summary>
		private bool bCompanyLogoStatements;
		/// <summary>
		/// no. of printouts for each invoice
		/// </summary>
		private int nNoCopiesInvoice;
		/// <summary>
		/// print invoices in batches or one at a time
		/// </summary>
		private bool bPrintInvoicesBatch;
		/// <summary>
		/// initial invoice top left x margin
		/// </summary>
		private double dInvoiceMarginLeft;
		/// <summary>
		/// intial invoice top left y margin
		/// </summary>
		private double dInvoiceMarginTop;
		/// <summary>
		/// x margin setting for statements top left hand corner
		/// </summary>
		private double dStatementMarginLeft;
		/// <summary>
		/// y margin setting for statements top left hand corner
		/// </summary>
		private double dStatementMarginTop;
		/// <summary>
		/// invoice right or left aligned 
		/// </summary>
		private bool bAddressPositionInvoice;
		/// <summary>
		/// statement right or left aligned 
		/// </summary>
		private bool bAddressPositionStatements;
		/// <summary>
		/// flag for B/Fwd balance on statement reports
		/// </summary>
		private bool bBalanceBroughtForward;

		/// <summary>
		/// Changed only through OpeningBalancesMode, which fires an event before storing the new
		/// value.
		/// </summary>
		private bool bOpeningBalsMode;

		/// <summary>
		/// The engine's copy of the company editing mode. AttachCompany loads it from the counters,
		/// and the import and export handlers change it together with currentCompany.CurrentMode.
		/// </summary>
		private EditingMode currentEditMode;

		/// <summary>
		/// Client Connect Broker
		/// </summary>
		private string connectBroker;

		private int oldCompanyNumber;

		/// <summary>
		/// Built either by the lazy CurrentCompany getter or by AttachCompany. dispose,
		/// onImportCompleted, ExportAdjustments and LoadCompany read this field directly, so they
		/// need it to be set already.
		/// </summary>
		private cCompany currentCompany;
		/// <summary>
		/// The LookupCodes getter creates this lazily, but dispose, ExportAdjustments and
		/// SetAppEngineSettings read the field directly and depend on an earlier AttachCompany or
		/// getter call.
		/// </summary>
		private cLookupCodes objLookupCodes;

		/// <summary>
		/// Passed to the cLookupCodes that LookupSubGroup builds. That object is cached once built,
		/// so a later change to nominalGroupCode has no effect until LookupSubGroup is set back to
		/// null.
		/// </summary>
		private string nominalGroup;
		private cLookupCodes objLookupSubGroup;

		/// <summary>
		/// SelectDefaultNomCodes reads the sales and purchase analysis codes from this.
		/// </summary>
		private cControlAccounts controlAccounts;

		////print settings
		private string invoiceFooter;
		private string statementNarrative;
		private string oneMonthMessage;
		private string twoMonthMessage;
		private string threeMonthMessage;

		/// <summary>
		/// CompanyDefaults master list 
		/// </summary>
		private cDefaultsList companyDefaultsList;

		#region Vat Options

		/// <summary>
		/// Set together from a VatRegistration value, so no more than one of the first three is
		/// true at a time.
		/// </summary>
		private bool standardVatAccounting;
		private bool cashAccounting;
		private bool nonVatRegistered;
		private bool draftVAT;

		#endregion

		#region MatchBalancing Report

		private bool autoStockAdjust;

		#endregion

		#region Exception Handling

		/// <summary>
		/// Collects exceptions passed to ObjectErrorEnqueued, the callback each cCompany built here
		/// receives.
		/// </summary>
		private ExceptionQueue exQueue;

		#endregion

		#region Master Lists Section

		/// <summary>
		/// Customer Master List
		/// </summary>
		private cCustomerList masterCustomerList;

		/// <summary>
		/// Supplier Master List
		/// </summary>
		private cSupplierList masterSupplierList;

		/// <summary>
		/// Bank Masterlist (all companies)
		/// </summary>
		private cBankList bankMasterList;

		/// <summary>
		/// Bank Account Masterlist
		/// </summary>
		private cBankAccountList bankAccountMasterList;

		#endregion

		#region Custom settings currently being entered...prior to company entry
		private int chartType;

		private bool nominalPasswordFlag = false;
		private int nominalFormat = 0;

		#endregion

		private string nominalPassword;
		private string databasePassword;
		private string VATNumber;
		/// <summary>
		/// These three start as fresh objects so that LoadNewSessionSettings can copy codes into
		/// them. SetAppEngineSettings and LoadCompany instead replace the references with the
		/// company's own objects, which are then shared.
		/// </summary>
		private cECCode eecCode = new cECCode();
		private bool dbLocked = false;

		private int DataNo;
		private DateTime Time;
		private string UserID;
		private string NetworkID;
		private cCurrencyCode transCurrCode = new cCurrencyCode();
		private cCurrencyCode repCurrCode = new cCurrencyCode();

		/// <summary>
		/// Set by ImportXml and read by onImportCompleted. It is true for accountant imports, which
		/// put the editing mode back to Normal on completion, and false for PAYE master imports.
		/// </summary>
		private bool _resetDatabaseEditingMode;

		private int nCurrentSalesPeriodID = 0;
		private int nCurrentPurchasePeriodID = 0;
		private int nCurrentNominalPeriodID = 0;
		private int nCurrentStockPeriodID = 0;

		// exporting adjustments to the accountant
		private string _senderKey;
		/// <summary>
		/// Each new import run replaces both managers, and each export run replaces its Broker.
		/// </summary>
		private ImportManager _impManager;
		private cImportManager _localManager;
		private Broker _exportAcctBrkr;
		private Broker _exportAdjust;

		#endregion

		/// <summary>
		/// Writes the company's current mode into the counters and saves the counters before saving
		/// the company. Both objLookupCodes and currentCompany must be non-null.
		/// </summary>
		public void dispose()
		{
			objLookupCodes.Counters.CompanyMode = currentCompany.CurrentMode;
			objLookupCodes.Counters.Save();
			currentCompany.Save();
		}
		#region Properties Section

		public BRAROZO.SME.Licensing.License Licence
		{
			get
			{
				return this.pLicence;
			}
			set
			{
				this.pLicence = value;
			}
		}

		public string CompanyGuid
		{
			get { return this.pCompanyGuid; }
			set { this.pCompanyGuid = value; }
		}

		public DateTime RunDate
		{
			get { return this.dtRunDate; }
			set { this.dtRunDate = value; }
		}

		public DateTime LastRunDate
		{
			get { return this.dtLastRunDate; }
			set { this.dtLastRunDate = value; }
		}

		public bool DecrementStockLevels
		{
			get { return this.bDecrementStockLevels; }
			set { this.bDecrementStockLevels = value; }
		}

		public bool CheckStockLevels
		{
			get { return this.bCheckStockLevels; }
			set { this.bCheckStockLevels = value; }
		}


		public bool PrePrintedInvoices
		{
			get { return this.bPrePrintedInvoices; }
			set { this.bPrePrintedInvoices = value; }
		}

		public bool CompanyLogoInv
		{
			get { return this.bCompanyLogoInv; }
			set { this.bCompanyLogoInv = value; }
		}

		public bool PrePrintedStatements
		{
			get { return this.bPrePrintedStatements; }
			set { this.bPrePrintedStatements = value; }
		}

		public bool CompanyLogoStatements
		{
			get { return this.bCompanyLogoStatements; }
			set { this.bCompanyLogoStatements = value; }
		}

		public int NoCopiesInvoice
		{
			get { return this.nNoCopiesInvoice; }
			set { this.nNoCopiesInvoice = value; }
		}

		public bool PrintInvoicesBatch
		{
			get { return this.bPrintInvoicesBatch; }
			set { this.bPrintInvoicesBatch = value; }
		}

		public double InvoiceMarginLeft
		{
			get { return this.dInvoiceMarginLeft; }
			set { this.dInvoiceMarginLeft = value; }
		}

		public double InvoiceMarginTop
		{
			get { return this.dInvoiceMarginTop; }
			set { this.dInvoiceMarginTop = value; }
		}


		public double StatementMarginLeft
		{
			get { return this.dStatementMarginLeft; }
			set { this.dStatementMarginLeft = value; }
		}

		public double StatementMarginTop
		{
			get { return this.dStatementMarginTop; }
			set { this.dStatementMarginTop = value; }
		}

		public bool AddressPositionInvoice
		{
			get { return this.bAddressPositionInvoice; }
			set { this.bAddressPositionInvoice = value; }
		}

		public bool AddressPositionStatements
		{
			get { return this.bAddressPositionStatements; }
			set { this.bAddressPositionStatements = value; }
		}

		public bool BalanceBroughtForward
		{
			get { return this.bBalanceBroughtForward; }
			set { this.bBalanceBroughtForward = value; }
		}

		/// <summary>
		/// The setter raises the event through a new Events instance before it stores the value. A
		/// handler that runs synchronously and reads this property during the event still sees the
		/// old value.
		/// </summary>
		public bool OpeningBalancesMode
		{
			get
			{
				return this.bOpeningBalsMode;
			}
			set
			{
				Events eventDraw = new Events();
				eventDraw.FireSetOpeningBalanceMode(value);
				this.bOpeningBalsMode = value;
			}
		}

		/// <summary>
		/// The getter reads the mode from the lookup counters and creates LookupCodes if needed.
		/// The setter only fires an event and stores nothing, so a get right after a set returns
		/// whatever the counters hold.
		/// </summary>
		public EditingMode ClientSyncMode
		{
			get
			{
				return LookupCodes.Counters.CurrentMode;
			}
			set
			{
				Events eventDraw = new Events();
				eventDraw.FireSetClientSyncMode(value);
			}
		}

		public string ConnectionBroker
		{
			get { return connectBroker;	}
			set { connectBroker = value; }
		}


		#region Client synch Import/Export 

		public EditingMode CurrentEditMode
		{
			get { return this.currentEditMode; }
			set { this.currentEditMode = value; }
		}

		public int OldCompanyNumber
		{
			get { return this.oldCompanyNumber; }
			set { this.oldCompanyNumber = value; }
		}

		/// <summary>
		/// Builds the company from connectBroker on first use, refreshes it from storage, and
		/// copies the cached VATNumber field into it. Later calls return the same instance, so
		/// VATNumber is copied only at creation.
		/// </summary>
		public cCompany CurrentCompany
		{
			get 
			{			
				if (currentCompany == null)
				{
					currentCompany = new cCompany(this.connectBroker, new ExceptionEnqueued(ObjectErrorEnqueued));
					currentCompany.Refresh();
					currentCompany.VATNumber = VATNumber; 
				}

				return currentCompany;
			}
		}

		public cSupplierList Suppliers
		{
			get { return masterSupplierList;}
			set { masterSupplierList = value;}
		}

		public cCustomerList Customers
		{
			get { return masterCustomerList;}
			set { masterCustomerList = value;}
		}

		public cDefaultsList Defaults
		{
			get { return companyDefaultsList;}
			set { companyDefaultsList = value;}
		}

		/// <summary>
		/// Created lazily from connectBroker. AttachCompany replaces the field directly for each
		/// new connection.
		/// </summary>
		public cLookupCodes LookupCodes
		{
			get
			{
				if (objLookupCodes == null)
					objLookupCodes = new cLookupCodes(this.connectBroker);
				return objLookupCodes;
			}
			set
			{
				this.objLookupCodes = value;
			}
		}

		public string nominalGroupCode
		{
			get
			{
				return nominalGroup;
			}
			set
			{
				this.nominalGroup = value; 
			}
		}

		/// <summary>
		/// Built once from connectBroker and the nominal group current at that moment.
		/// </summary>
		public cLookupCodes LookupSubGroup
		{
			get
			{
				if (objLookupSubGroup == null)
					objLookupSubGroup = new cLookupCodes(this.connectBroker, this.nominalGroup);
				return objLookupSubGroup;
			}
			set
			{
				this.objLookupSubGroup = value;
			}
		}

		/// <summary>
		/// Lazy and read-only. AttachCompany rebuilds the field for a new connection.
		/// </summary>
		public cControlAccounts ControlAccounts
		{
			get 
			{
				if (controlAccounts == null)
					controlAccounts = new cControlAccounts(this.connectBroker);
				return controlAccounts; 
			}
		}

		// --- print settings
		public string InvoiceFooter
		{
			get { return this.invoiceFooter; }
			set { this.invoiceFooter = value; }
		}

		public string StatementNarrative
		{
			get { return this.statementNarrative; }
			set { this.statementNarrative = value; }
		}

		public string OneMonthMessage
		{
			get { return this.oneMonthMessage; }
			set { this.oneMonthMessage = value; }
		}

		public string TwoMonthMessage
		{
			get { return this.twoMonthMessage; }
			set { this.twoMonthMessage = value; }
		}

		public string ThreeMonthMessage
		{
			get { return this.threeMonthMessage; }
			set { this.threeMonthMessage = value; }
		}

		/// <summary>
		/// A read-only alias of the same field that Defaults exposes.
		/// </summary>
		public cDefaultsList CompanyDefaultsList
		{
			get { return this.companyDefaultsList; }
		}

		// --------vat options--
		public bool StandardVatAccounting
		{
			get { return this.standardVatAccounting; }
			set { this.standardVatAccounting = value; }
		}

		public bool CashAccounting
		{
			get { return this.cashAccounting; }
			set { this.cashAccounting = value; }
		}

		public bool NonVatRegistered
		{
			get { return this.nonVatRegistered; }
			set { this.nonVatRegistered = value; }
		}

		public bool DraftVATTransactions
		{
			get { return this.draftVAT; }
			set { this.draftVAT = value; }
		}

		public bool AutoStockAdjustments
		{
			get { return this.autoStockAdjust; }
			set { this.autoStockAdjust = value; }
		}
		
		public ExceptionQueue ApplicationErrors
		{
			get { return this.exQueue; }
		}

		/// <summary>
		/// Handed to cCompany as its ExceptionEnqueued callback, so company errors end up in
		/// ApplicationErrors.
		/// </summary>
		public void ObjectErrorEnqueued(Exception ex)
		{
			exQueue.Add(ex);
		}

		// --- Master Lists Section ---
		public cCustomerList CustomerMasterList
		{
			get { return this.masterCustomerList; }
		}

		public cSupplierList SupplierMasterList
		{
			get { return this.masterSupplierList; }
		}

		public cBankList BankMasterList
		{
			get { return this.bankMasterList; }
			set { this.bankMasterList = value;}
		}

		public cBankAccountList BankAccountMasterList
		{
			get { return this.bankAccountMasterList; }
			set { this.bankAccountMasterList = value; }
		}

		public int ChartType
		{
			get { return this.chartType; }
			set { this.chartType = value; }
		}

		public bool NominalPasswordFlag
		{
			get { return this.nominalPasswordFlag; }
			set { this.nominalPasswordFlag = value; }
		}

		public int NominalFormat
		{
			get { return this.nominalFormat; }
			set { this.nominalFormat = value; }
		}

		public string senderKey
		{
			get { return this._senderKey; }
			set { this._senderKey = value; }
		}

		
		private EventHandler changeHandler;
		/// <summary>
		/// Custom accessors keep the subscribers in changeHandler. onImportCompleted raises the
		/// event, and only when the sender is a string.
		/// </summary>
		public event EventHandler ImportCompleted
		{
			add { changeHandler = (EventHandler) Delegate.Combine (changeHandler, value); }
			remove {changeHandler = (EventHandler) Delegate.Remove (changeHandler, value); }
		}

		/// <summary>
		/// The two import entry points differ only in the flag. Accountant imports reset the
		/// editing mode to Normal on completion; PAYE master imports leave it as it is.
		/// </summary>
		public void ImportAccountantAdjustments(string documentPath, string guid, string htmlPath)
		{
			ImportXml(documentPath, guid, htmlPath, true);
		}
		public void ImportPAYEMasterAdjustments(string documentPath, string guid, string htmlPath)
		{
			ImportXml(documentPath, guid, htmlPath, false);
		}

		/// <summary>
		/// Starts each run with new managers. It traces the arguments, creates the ImportManager
		/// for the document with the HTML path, GUID and sender key, and binds a cImportManager to
		/// this engine and its connection. It shows the manager, then connects each SMEImport
		/// entity event and each selection and import event to the matching handler on the local
		/// manager.
		/// </summary>
		private void ImportXml(string documentPath, string guid, string htmlPath, bool resetDatabaseEditingMode)
		{
			if (this._impManager != null)
				_impManager = null;
			
			if (this._localManager != null)
				this._localManager = null;

			System.Diagnostics.Trace.WriteLine(documentPath);
			System.Diagnostics.Trace.WriteLine(guid);
			System.Diagnostics.Trace.WriteLine(htmlPath);
			System.Diagnostics.Trace.WriteLine(resetDatabaseEditingMode.ToString());

			// create our managers
			this._impManager = new ImportManager(documentPath);

			this._impManager.HtmlPath = htmlPath;
			this._impManager.GUID = guid;

			this._localManager = new cImportManager(this);
			this._localManager.ConnectString = this.connectBroker;


			// Stored so that onImportCompleted, which runs later from an event, knows which kind
			// of import this was.
			this._resetDatabaseEditingMode = resetDatabaseEditingMode;
			this._impManager.senderKey = this._senderKey;

			this._impManager.Show();

			// add our handlers
			this._impManager.SMEImport.ImportBank += new System.EventHandler(this._localManager.onImportBank);
			this._impManager.SMEImport.ImportSupplier += new System.EventHandler(this._localManager.onImportSupplier);
			this._impManager.SMEImport.ImportCustomer += new System.EventHandler(this._localManager.onImportCustomer);
			this._impManager.SMEImport.ImportBankAccount += new System.EventHandler(this._localManager.onImportBankAccount);
			this._impManager.SMEImport.ImportLedgerEntry += new System.EventHandler(this._localManager.onImportLedgerEntry);
			this._impManager.SMEImport.ImportPurchaseInvoice += new System.EventHandler(this._localManager.onImportPurchaseInvoice);
			this._impManager.SMEImport.ImportQuote += new System.EventHandler(this._localManager.onImportQuote);
			this._impManager.SMEImport.ImportReceipt += new System.EventHandler(this._localManager.onImportReceipt);
			this._impManager.SMEImport.ImportRemittance += new System.EventHandler(this._localManager.onImportRemittance);
			this._impManager.SMEImport.ImportSalesInvoice += new System.EventHandler(this._localManager.onImportSalesInvoice);
			this._impManager.SMEImport.ImportNominalAccount += new System.EventHandler(this._localManager.onImportNominalAccount);
			this._impManager.SMEImport.ImportStockTrans += new System.EventHandler(this._localManager.onImportStockTrans);

			this._impManager.onImport += new NoAmendmentsEventHandler(this._localManager.onDoImport);
			this._impManager.onItemSelected += new ImportEventHandler(this._localManager.ItemSelected);
			this._impManager.onItemSelectedClientSync += new ImportEventHandlerClientSync(this._localManager.ItemSelectedClientSync);

			this._impManager.SMEImport.ImportResetList += new System.EventHandler(this._localManager.onResetLists);

			// The local manager's completion event is the only path into onImportCompleted and so
			// into ImportCompleted.
			this._localManager._onImportCompleted += new System.EventHandler(onImportCompleted);
		}

		/// <summary>
		/// On accountant imports, sets both the engine and the company mode to Normal. It then
		/// writes the exclusion report, saves the settings and notifies subscribers.
		/// </summary>
		private void onImportCompleted (object sender, System.EventArgs e)
		{
			if (this._resetDatabaseEditingMode)
			{
				this.CurrentEditMode = EditingMode.Normal;
				currentCompany.CurrentMode = EditingMode.Normal;
			}

			// The report path is ImportPath + "\" + company name + "_" + today's long date +
			// "_er.xml". For example, a company named Shop gives ImportPath\Shop_<long
			// date>_er.xml. currentCompany must be set.
			this._impManager.GenerateExclusionReport(this._localManager.ExceptionReport(), this._localManager.ClientSelectedExclusions(), this._impManager.ImportPath + "\\" + currentCompany.Name.ToString() + "_" + DateTime.Now.ToLongDateString() + _exclusionExt);
			
			SaveSettings( this.connectBroker );

			// fire our completed event
			if (changeHandler != null && sender is string)
				changeHandler(sender, e);
		}

		private EventHandler clientSynchTaskCompletedHandler;
		/// <summary>
		/// Raised with CurrentCompany as the sender when an export task ends, fails or is
		/// cancelled.
		/// </summary>
		public event EventHandler onClientSynchTaskCompleted
		{
			add { clientSynchTaskCompletedHandler = (EventHandler) Delegate.Combine (clientSynchTaskCompletedHandler, value); }
			remove {clientSynchTaskCompletedHandler = (EventHandler) Delegate.Remove (clientSynchTaskCompletedHandler, value); }
		}
		/// <summary>
		/// Chooses the export path from the company mode. Merged asks for confirmation and, on Yes,
		/// switches to Exported. Exported goes to ExportAdjustments. Any other mode runs a full
		/// export through the Broker wizard, and the wizard's handlers then set the final mode.
		/// </summary>
		public void ExportAccountantCopy(string sourceFilePath, string exportFilePath)
		{			
			#region Export Accountancy Copy

			/*
			 * steps in exporting an initial copy to the client (from the accountant)
			 * 
			 * 1. Prompt the user if they want to lock the copy of the companies data
			 * 2. Generate an xml document of the company data for the client
			 * 3. Compress the data
			 * 4. prompt the user to email the data to a client
			 */

			if (CurrentCompany == null)
				return;

			// Merged is the state ExportAdjustments leaves behind. Answering No leaves the mode
			// Merged and nothing is exported.
			if (currentCompany.CurrentMode == EditingMode.Merged)
			{
				DialogResult result =  MessageBox.Show("You have already exported changes from this database, " +
					"are you sure you wish to continue?","Export changes to Client", MessageBoxButtons.YesNo);
				if (result == DialogResult.No)
					return;
				
				currentCompany.CurrentMode = EditingMode.Exported;
			}

			// This is also reached right after the Merged branch above sets Exported, so
			// confirming in that dialog leads straight into an adjustments export.
			if (currentCompany.CurrentMode == EditingMode.Exported)
				ExportAdjustments(sourceFilePath, exportFilePath);
			else
			{
				string localInfo="";
					

				#region Add Company Information

				// Only the first address is used. A company with no addresses gets a letter that
				// starts with the blank lines below.
				if (currentCompany.Addresses.Count > 0)
				{
					localInfo = currentCompany.Name  + "\r\n";
					localInfo = localInfo + ((cAddress) currentCompany.Addresses[0]).Address1 + "\r\n";
					localInfo = localInfo + ((cAddress) currentCompany.Addresses[0]).Address2 + "\r\n";
					localInfo = localInfo + ((cAddress) currentCompany.Addresses[0]).Address3 + "\r\n";
					localInfo = localInfo + ((cAddress) currentCompany.Addresses[0]).Town + ((cAddress) currentCompany.Addresses[0]).Postcode + "\r\n";
					localInfo = localInfo + ((cAddress) currentCompany.Addresses[0]).County + "\r\n";
					localInfo = localInfo + ((cAddress) currentCompany.Addresses[0]).Country + "\r\n";
				}
				#endregion

				// set the modas that we need
				currentCompany.CurrentMode =  EditingMode.Exported;
				LookupCodes.Counters.ReviewDate = DateTime.Now;
				// save
				SaveSettings(this.ConnectionBroker);

				// Builds the letter text sent with the export: address header, today's date,
				// greeting, a placeholder body to be edited, closing and company name.
				System.Text.StringBuilder letter = new System.Text.StringBuilder(localInfo + "\r\n\r\n\n");
				letter.Append(DateTime.Now.Date.ToLongDateString() + "\r\n\r\n\n");
				letter.Append("Dear Sir,\r\n\r\n\n");
				letter.Append("{Place main body of letter here}");
				letter.Append("\r\n\r\n\nYours faithfully" + "\r\n\r\n\n");
				letter.Append(currentCompany.Name + "\r\n");				

				// create the export client sync object
				this._exportAcctBrkr = null;
				// Each full export gets a new Broker holding the letter and company name, with its
				// own cancel, finish and fail handlers.
				this._exportAcctBrkr = new Broker(letter.ToString(), currentCompany.Name);
				
				// handle export accounts completion, cancellation and errors
				this._exportAcctBrkr.onExportCancel +=new EventHandler(exportWizCancelled);
				this._exportAcctBrkr.onExportFinish +=new EventHandler(exportWizComplete);
				this._exportAcctBrkr.onExportFailed +=new EventHandler(exportWizFailed);

				// launch the wizard based on the modes
				this._exportAcctBrkr.ExportDatabase(sourceFilePath, exportFilePath);
			}						

			#endregion
			
		}

		/// <summary>
		/// Puts the company back in Normal mode, clears ReviewDate to Dates.NoDateSet, saves and
		/// closes the wizard. It does not raise onClientSynchTaskCompleted.
		/// </summary>
		private void exportWizCancelled(object sender, EventArgs e)
		{
			Dates layer = new Dates();
			
			CurrentEditMode = EditingMode.Normal;
			currentCompany.CurrentMode = CurrentEditMode;
			LookupCodes.Counters.ReviewDate = layer.NoDateSet;

			SaveSettings(this.ConnectionBroker);
			this._exportAcctBrkr.CloseWizard();
		}

		/// <summary>
		/// Marks the company Imported and stamps ReviewDate with the current time.
		/// ExportAdjustments later uses that date as the starting point for the changes it exports.
		/// </summary>
		private void exportWizComplete(object sender, EventArgs e)
		{
			//update the counters
			CurrentEditMode = EditingMode.Imported;
			currentCompany.CurrentMode = CurrentEditMode;
			
			LookupCodes.Counters.ReviewDate = DateTime.Now;


			SaveSettings(this.ConnectionBroker);
			this._exportAcctBrkr.CloseWizard();

			//fire our done event
			if (clientSynchTaskCompletedHandler != null)
				clientSynchTaskCompletedHandler(this.CurrentCompany, new EventArgs());
		}

		/// <summary>
		/// Puts the mode back to Normal and sets ReviewDate to a fixed date, then closes the wizard
		/// and raises the completion event. No SaveSettings call is made here, so these values
		/// reach storage when settings are next saved.
		/// </summary>
		private void exportWizFailed(object sender, EventArgs e)
		{
			Dates layer = new Dates();

			CurrentEditMode = EditingMode.Normal;
			currentCompany.CurrentMode = CurrentEditMode;
			LookupCodes.Counters.ReviewDate = new DateTime(1899, 1, 1);
			this._exportAcctBrkr.CloseWizard();

			//fire our done event
			if (clientSynchTaskCompletedHandler != null)
				clientSynchTaskCompletedHandler(this.CurrentCompany, new EventArgs());
		}

		/// <summary>
		/// Creates a new Broker and hands it the nominal codes. It writes an adjustments file only
		/// when a review date is stored, then sets the company to Merged and raises the completion
		/// event whether or not a file was written.
		/// </summary>
		public void ExportAdjustments(string sourceFile, string exportDirectory)
		{		
			#region Export Accountancy Copy Changes

			/*
			 * steps in exporting changes to the accountancy copy 
			 * 
			 * 1. see if there was a date stored that signifies the last date that we 
			 *	accounts were merged with the copy of the client
			 * 
			 * 2. load the changes from the date of the last merge to a date by default the current
			 * months period end
			 * 
			 * 3. send the countrs key back
			 * 
			 * 4. generate an xml file of the changes to send to the client
			 * 
			 * 5. zip up the changes xml
			 * 
			 * 6. prompt the user to email the data to a client
			 * 
			 * 7. set flags to say that the database has had data exported from it
			 * 
			 */

			_exportAdjust = null;
			this._exportAdjust = new Broker();

			// handle export adjustments if complete and errors
			this._exportAdjust.onExportCancel +=new EventHandler(exportAdjCancelled);
			this._exportAdjust.onExportFinish +=new EventHandler(exportAdjComplete);
			this._exportAdjust.onExportFailed +=new EventHandler(exportAdjFailed);

			// send our lookupcodes as well
			this._exportAdjust.NominalList	= this.objLookupCodes.NominalCodes;

			// create our document
			Dates dates = new Dates();
			// With no review date set, the file is skipped but the mode still moves to Merged.
			// Otherwise changes since ReviewDate go to exportDirectory + "\" + name + "_" + long
			// date + "_adj.xml".
			if( this.LookupCodes.Counters.ReviewDate != dates.NoDateSet)
				this._exportAdjust.ExportAdjustments(sourceFile, exportDirectory + "\\" + currentCompany.Name.ToString() + "_" + DateTime.Now.ToLongDateString() + _adjExt, this.CurrentCompany.CompanyGUID, this.LookupCodes.Counters.ReviewDate);

			// set the counters
			currentCompany.CurrentMode = EditingMode.Merged;

			if (clientSynchTaskCompletedHandler != null)
				clientSynchTaskCompletedHandler(this.CurrentCompany, new EventArgs());

			#endregion
		}

		/// <summary>
		/// The three adjustment handlers only pass completion on. Listeners can therefore be told
		/// both here and at the end of ExportAdjustments.
		/// </summary>
		private void exportAdjCancelled(object sender, EventArgs e)
		{
			if (clientSynchTaskCompletedHandler != null)
				clientSynchTaskCompletedHandler(this.CurrentCompany, new EventArgs());
		}

		private void exportAdjComplete(object sender, EventArgs e)
		{
			if (clientSynchTaskCompletedHandler != null)
				clientSynchTaskCompletedHandler(this.CurrentCompany, new EventArgs());
		}

		private void exportAdjFailed(object sender, EventArgs e)
		{
			if (clientSynchTaskCompletedHandler != null)
				clientSynchTaskCompletedHandler(this.CurrentCompany, new EventArgs());
		}

		public int CurrentSalesPeriodID
		{
			get { return this.nCurrentSalesPeriodID; }
			set { this.nCurrentSalesPeriodID = value; }
		}

		public int CurrentPurchasePeriodID
		{
			get { return this.nCurrentPurchasePeriodID; }
			set { this.nCurrentPurchasePeriodID = value; }
		}

		public int CurrentNominalPeriodID
		{
			get { return this.nCurrentNominalPeriodID; }
			set { this.nCurrentNominalPeriodID = value; }
		}

		public int CurrentStockPeriodID
		{
			get { return this.nCurrentStockPeriodID; }
			set { this.nCurrentStockPeriodID = value; }
		}

		/// <summary>
		/// Takes the first entry that GetAssemblies returns, whichever assembly that is, and reads
		/// its AssemblyVersionAttribute. It returns a fixed text when there are no assemblies or no
		/// such attribute.
		/// </summary>
		public string VersionNumber
		{
			get
			{
				System.Reflection.Assembly[] assemblies = AppDomain.CurrentDomain.GetAssemblies(); 

				if (assemblies.Length > 0)
				{
					object[] attributes = assemblies[0].GetCustomAttributes (typeof(System.Reflection.AssemblyVersionAttribute), false);
					if (attributes.Length > 0)
						return ((System.Reflection.AssemblyVersionAttribute) attributes[0]).Version;
					else
						return "2.000.0000a for .NET";
				}
				else
					return "2.000.0000a for .NET";
			}
		}

		#endregion

		#endregion


		/// <summary>
		/// Sets the properties from the appEngineSettings objects
		/// </summary>
		public void SetAppEngineSettings(cCompany newCompany, VatRegistration VatRegistrationType, bool pdraftVat, string pPassword, string pDBPassword, int pNominalFormat, int pDataNo, DateTime pTime, string pUserID, string pNetworkID, int pChartType, bool bNomPasswordEntered)
		{
			bool sVat = false;
			bool cAct = false;
			bool nVat = false;

			DataPaths dataPath = new DataPaths();

			// Mapping: CashAccounting sets cashAccounting, Standard sets standardVatAccounting, and
			// NonVatRegistered sets nonVatRegistered. Any other registration value leaves all three
			// flags false.
			switch (VatRegistrationType)
			{
				case VatRegistration.CashAccounting:
					sVat = false;
					cAct = true;
					nVat = false;
					break;
				case VatRegistration.Standard:
					sVat = true;
					cAct = false;
					nVat = false;
					break;
				case VatRegistration.NonVatRegistered:
					sVat = false;
					cAct = false;
					nVat = true;
					break;
			}

			// For example, Standard gives standard true, cash false and non-VAT false. An unmapped
			// value gives all three false.
			this.standardVatAccounting	= sVat;
			this.cashAccounting			= cAct;
			this.nonVatRegistered		= nVat;
			this.draftVAT				= pdraftVat;

			this.nominalPassword		= pPassword;
			this.databasePassword		= pDBPassword;
			this.nominalFormat			= pNominalFormat;
			this.VATNumber				= newCompany.VATNumber;

			this.eecCode				= newCompany.EECCode;
			this.dbLocked				= false;

			this.DataNo					= pDataNo;
			this.Time					= pTime;
			this.UserID					= pUserID;
			this.NetworkID				= pNetworkID;
			
			this.repCurrCode			= newCompany.ReportingCurrency; 
			this.transCurrCode			= newCompany.TransactionCurrency;

			this.chartType				= pChartType;

			this.nominalPasswordFlag	= bNomPasswordEntered;

			this.RunDate				= System.DateTime.Now;
			this.LastRunDate			= System.DateTime.Now;

			// Goes through the property so the opening balance mode event fires even though the
			// value is false.
			this.OpeningBalancesMode	= false;
			this.LoadMessagesNarratives(dataPath.DefaultsPath);

			// For a company that is not VAT registered, every code in the cached lookup list gets
			// rate 0 and the list is written back through ConnectionBroker. objLookupCodes must
			// already exist.
			if (nVat)
			{
				foreach (cVATCode objVatCode in this.objLookupCodes.VatCodes)
				{
					if (objVatCode.IsStandard)
						objVatCode.Rate = 0;
					else
						objVatCode.Rate = 0;
				}

				this.objLookupCodes.VatCodes.ConnectionBroker = this.ConnectionBroker;

				this.objLookupCodes.VatCodes.Update();
			}
		}

		/// <summary>
		/// Runs when a company is attached for a session. It differs from SetAppEngineSettings in
		/// four ways: it copies the EEC and currency codes into the engine's own objects, turns
		/// opening balances mode on, saves the settings to newCompany's connection, and for non-VAT
		/// companies zeroes rates on a freshly populated VAT code list instead of the cached
		/// lookups.
		/// </summary>
		public void LoadNewSessionSettings(cCompany newCompany, VatRegistration VatRegistrationType, bool pdraftVat, string pPassword, string pDBPassword, int pNominalFormat, int pDataNo, DateTime pTime, string pUserID, string pNetworkID, int pChartType, bool bNomPasswordEntered)
		{
			DataPaths dataPath = new DataPaths();
			
			bool sVat = false;
			bool cAct = false;
			bool nVat = false;
			
			switch (VatRegistrationType)
			{
				case VatRegistration.CashAccounting:
					sVat = false;
					cAct = true;
					nVat = false;
					break;
				case VatRegistration.Standard:
					sVat = true;
					cAct = false;
					nVat = false;
					break;
				case VatRegistration.NonVatRegistered:
					sVat = false;
					cAct = false;
					nVat = true;
					break;
			}

			this.standardVatAccounting	= sVat;
			this.cashAccounting			= cAct;
			this.nonVatRegistered		= nVat;
			this.draftVAT				= pdraftVat;

			this.nominalPassword		= pPassword;
			this.databasePassword		= pDBPassword;
			this.nominalFormat			= pNominalFormat;
			this.VATNumber				= newCompany.VATNumber;

			// Only the code values are copied, so the engine's objects stay separate from
			// newCompany's. newCompany.EECCode and both currencies must be non-null.
			this.eecCode.Code			= newCompany.EECCode.Code;
			this.dbLocked				= false;

			this.DataNo					= pDataNo;
			this.Time					= pTime;
			this.UserID					= pUserID;
			this.NetworkID				= pNetworkID;
			
			this.repCurrCode.CurrencyCode = newCompany.ReportingCurrency.CurrencyCode;
			this.transCurrCode.CurrencyCode	= newCompany.TransactionCurrency.CurrencyCode;
			
			this.chartType				= pChartType;
			this.nominalPasswordFlag	= bNomPasswordEntered;

			this.RunDate				= System.DateTime.Now;
			this.LastRunDate			= System.DateTime.Now;

			this.OpeningBalancesMode	= true;

			//load the defaults settings
			LoadMessagesNarratives(dataPath.DefaultsPath);

			// save to disk everytime we attach
			this.SaveSettings(newCompany.ConnectionBroker);
			for (int i=0;i<1000000; i++)
			{
				System.Diagnostics.Debug.WriteLine("wait");
			}
			if (nVat)
			{
				// The list is populated from newCompany's connection, so Update writes to the
				// company just attached and not to the engine's cached codes.
				BRAROZO.SME.Codes.cVatCodeList viewList = new BRAROZO.SME.Codes.cVatCodeList();
				viewList.Populate(true, newCompany.ConnectionBroker);
				foreach (cVATCode objVatCode in viewList)
				{
					if (objVatCode.IsStandard)
						objVatCode.Rate = 0;
					else
						objVatCode.Rate = 0;
				}
				viewList.Update();
			}
		}

		/// <summary>
		/// Switches the engine to a new data source. It rebuilds the lookup codes, control accounts
		/// and company from the connection string and takes the editing mode from the stored
		/// counters. It then repopulates the customer, supplier and defaults lists, fills in
		/// default nominal codes when the invoice default is blank, and refreshes the ledger
		/// periods.
		/// </summary>
		public void AttachCompany(string pConnectionString, BRAROZO.SME.Contact.cCompany newCompany)
		{

			// Must come before the cCompany is built below, because that constructor reads
			// connectBroker.
			this.connectBroker	=	pConnectionString;
			string version = VersionNumber;

			objLookupCodes	= new cLookupCodes(pConnectionString);
			controlAccounts = new cControlAccounts(pConnectionString);

			currentCompany = new cCompany(this.connectBroker, new ExceptionEnqueued(ObjectErrorEnqueued));
			currentCompany.Refresh();
			// The stored counters are the source of the mode, and both the company and the engine
			// copy take it.
			currentCompany.CurrentMode = objLookupCodes.Counters.CompanyMode;
			this.currentEditMode	   = objLookupCodes.Counters.CompanyMode;

			this.connectBroker	= pConnectionString;

			#region CUSTOMER

			// load the new master list of customers
			this.masterCustomerList.Populate(pConnectionString);

			#endregion

			#region SUPPLIER

			// load the new master list of suppliers
			this.masterSupplierList.Populate(pConnectionString);

			#endregion

			#region Initialise Lists

			this.companyDefaultsList.Populate(pConnectionString);

			#endregion

			cDefaults defLocalInvoice			= new cDefaults();
			cDefaults defLocalPurchaseCredits	= new cDefaults();
			cDefaults defLocalCashCredits		= new cDefaults();

			bool bLocalInvoice			= false;
			bool bLocalPurchaseCredits	= false;
			bool bLocalCashCredits		= false;

			// get the default key numbers for debtors, creditors and cash sales, cash credits
			defLocalInvoice				= this.GetDefault(DefaultsType.Invoice, DefaultsSubType.InvoiceDebtorsControl);
			defLocalPurchaseCredits		= this.GetDefault(DefaultsType.Invoice, DefaultsSubType.InvoiceDebtorsControl);
			defLocalCashCredits			= this.GetDefault(DefaultsType.Invoice, DefaultsSubType.InvoiceDebtorsControl);


			// Only a default that exists with an empty value counts as missing. A null result,
			// meaning no row was found, does not start SelectDefaultNomCodes. For example,
			// DefaultValue "" sets the flag, but a null default leaves it false.
			if ((defLocalInvoice != null) && (defLocalInvoice.DefaultValue.Length == 0))
				bLocalInvoice = true;

			if ((defLocalPurchaseCredits != null) && (defLocalPurchaseCredits.DefaultValue.Length == 0))
				bLocalPurchaseCredits = true;

			if ((defLocalCashCredits != null) && (defLocalCashCredits.DefaultValue.Length == 0))
				bLocalCashCredits = true;

			if ((bLocalInvoice == true) || (bLocalPurchaseCredits == true) || (bLocalCashCredits == true))
				SelectDefaultNomCodes(pConnectionString);


			this.ConnectionBroker	= pConnectionString;
			// Posting checks a date against each ledger's current (first unended) period.
			this.RefreshPeriods();
		}

		/// <summary>
		/// Writes three defaults rows, each with IsNew false. Invoice gets the sales nominal
		/// analysis code, InvoiceCredit gets the purchase code, and CreditsCash gets the sales
		/// code, all under the InvoiceDebtorsControl subtype. An exception is written to the
		/// console and swallowed, so rows saved before the failure stay saved.
		/// </summary>
		private void SelectDefaultNomCodes(string pConnectionString)
		{
			try
			{
				cDefaults defDefaults = new cDefaults(pConnectionString);

				defDefaults.Type			= (int) DefaultsType.Invoice;
				defDefaults.SubType			= (int) DefaultsSubType.InvoiceDebtorsControl;
				defDefaults.DefaultValue	= controlAccounts.SalesNominalAccount.AnalysisCode;
				defDefaults.IsNew			= false;
				defDefaults.Save();

				defDefaults = new cDefaults (pConnectionString);
				defDefaults.Type			= (int) DefaultsType.InvoiceCredit;
				defDefaults.SubType			= (int) DefaultsSubType.InvoiceDebtorsControl;
				defDefaults.DefaultValue	= controlAccounts.PurchaseNominalAccount.AnalysisCode;
				defDefaults.IsNew			= false;
				defDefaults.Save();

				defDefaults = new cDefaults (pConnectionString);
				defDefaults.Type			= (int) DefaultsType.CreditsCash;
				defDefaults.SubType			= (int) DefaultsSubType.InvoiceDebtorsControl;
				defDefaults.DefaultValue	= controlAccounts.SalesNominalAccount.AnalysisCode;
				defDefaults.IsNew			= false;
				defDefaults.Save();
			}
			catch (Exception err)
			{
				System.Console.WriteLine (err.Message);
			}
		}

		/// <summary>
		/// loads a company from a connect string
		/// </summary>
		/// <param name="newConnectString"></param>
		public void LoadCompany(string newConnectString)
		{
			#region Save - load new company

				// Does nothing when the new connection string compares equal to the current one.
				// connectBroker must be non-null for CompareTo to be called.
				string oldConnectString = connectBroker;

				// On a change, saves the settings and the company to the old connection, then
				// caches the company's VAT number and takes references to its EEC and currency
				// objects. connectBroker itself is not changed here.
				if (oldConnectString.CompareTo(newConnectString) != 0)
				{
					// save the current company
					this.SaveSettings(oldConnectString);
				
					// save the company
					this.currentCompany.Save();

					this.VATNumber		= this.currentCompany.VATNumber;
					this.eecCode		= this.currentCompany.EECCode;
					this.repCurrCode	= this.currentCompany.ReportingCurrency;
					this.transCurrCode	= this.currentCompany.TransactionCurrency;

				}

			#endregion
		}

		/// <summary>
		/// Runs the stored procedure through dataLayer and returns the NominalPwd column of the
		/// first row. It returns an empty string when no reader comes back or there are no rows,
		/// and closes the reader. Unlike GetDatabasePassword, it does not call
		/// CloseDatabaseConnection.
		/// </summary>
		public string GetNominalPassword(string connectString)
		{
			OleDbDataReader DetailReader;
			System.Data.OleDb.OleDbCommand ADOCommand = new System.Data.OleDb.OleDbCommand();
			ADOCommand.CommandType = System.Data.CommandType.StoredProcedure;

			ADOCommand.CommandText = "qrySelectNomPassword";

			string sNominalPassword = "";
			DetailReader = dataLayer.ExecuteOLEReader(connectString, ADOCommand);
		
			if (DetailReader != null && DetailReader.Read())
				sNominalPassword = DetailReader["NominalPwd"].ToString();

			if (DetailReader != null && !DetailReader.IsClosed)
				DetailReader.Close();

			return sNominalPassword;
		}

		/// <summary>
		/// Same pattern as GetNominalPassword, reading DBPwd. When a reader was returned, it also
		/// closes the database connection for connectString.
		/// </summary>
		public string GetDatabasePassword(string connectString)
		{
			OleDbDataReader DetailReader;
			System.Data.OleDb.OleDbCommand ADOCommand = new System.Data.OleDb.OleDbCommand();
			ADOCommand.CommandType = System.Data.CommandType.StoredProcedure;

			ADOCommand.CommandText = "qrySelectDBPassword";

			string sDBPassword = "";
			DetailReader = dataLayer.ExecuteOLEReader(connectString, ADOCommand);
		
			if (DetailReader != null && DetailReader.Read())
				sDBPassword = DetailReader["DBPwd"].ToString();

			if (DetailReader != null)
			{
				if (!DetailReader.IsClosed)
					DetailReader.Close();

				// Runs only when a reader was returned, including when the reader had no rows.
				dataLayer.CloseDatabaseConnection(connectString);
			}
			
			return sDBPassword;
		}

	}
}
