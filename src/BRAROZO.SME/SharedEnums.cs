namespace BRAROZO.SME
{
	/// <summary>
	/// The kind of an invoice, stored as a number in its Type column.
	/// </summary>
	public enum InvoiceType
	{
		Goods = 1,
		SalesTrading = 1,
		TradingInvoice = 1,
		typeInvoice = 1,
		SalesService = 2,
		Service = 2,
		itPurchaseOpeningBalances = OpeningBalancePurchase,
		itPurchaseDayBook = PurchaseManual,
		itOpeningBalances = OpeningBalanceSales,
		itSalesDayBook = SalesManual,
		OpeningBalCred = 7,
		SalesManual = 8,
		PurchaseManual = 9,
		OpeningBalanceSales = 10,
		OpeningBalancePurchase = 11,
		invoiceCF = 12,
		invoiceProForma = 13,
		invoiceQuotation = 14,
		invoiceCashBook = 15
	}

	/// <summary>
	/// The sub-kind of an invoice, stored as a number in its SubType column as Functions.GetInvoiceSubTypeDesc (BRAROZO.SME.Functions) reads it: 0 a
	/// standard invoice, 1 on-going, 2 recurring, 3 a quote (the templates BRAROZO.SME.Invoice posts no VAT for), 4 a credit note.
	/// </summary>
	public enum InvoiceSubType
	{
		Invoice = 0,
		Normal = 0,
		Regular = 0,
		subSales = 0,
		Standard = 0,
		INV_SUBTYPE_None = 0,
		Quote_NonGoods = 0,
		Ongoing = 1,
		Purchase_NonGoods = 1,
		Recurring = 2,
		Sale_Credit = 2,
		Quotation = 3,
		Quote = 3,
		Sale = 3,
		CREDIT_NOTE = 4,
		Credit = 4,
		CreditNote = 4,
		INV_SUBTYPE_Credit = 4,
		istCreditNote = 4,
		Sale_NonGoods = 4,
		PurchaseRefund = 4,
		Unknown = 14,
		Pro_forma = 15,
		Receipt = 16,
		invoiceFinalCreditNote = 17,
		JOURNAL_CREDIT_NOTE = 18,
		inv_FullDepositsAndFees = 19,
		inv_DepositsAmount = 20,
		inv_TaxPaid = 21,
		inv_MiscellaneousFees = 22,
		inv_ClientPayments = 23,
		subListings = 24
	}

	/// <summary>
	/// The allocation state of an invoice.
	/// </summary>
	public enum InvoiceStatus
	{
		INV_STATUS_UNALLOCATED = 1,
		INV_UNALLOCATED = 1,
		InvoiceCancelled = 2,
		INV_STATUS_HELD_UNALLOCATED = 3,
		INV_STATUS_CANCELLED_UNALLOCATED = 4,
		INV_STATUS_SETTLED = 5,
		INV_HELD = 6,
		UnConfirmed = 7,
		INV_STATUS_HELD_ALLOCATED = 8,
		INV_STATUS_CANCELLED_ALLOCATED = 9,
		Fully_Allocated_Paid = 10
	}

	/// <summary>
	/// How often periods end; 0 means no schedule is stored yet.
	/// </summary>
	public enum PeriodEndType
	{
		Unassigned = 0,
		Annually = 1,
		BiMonthly = 2,
		Monthly = 3,
		Quarterly = 4,
		FourWeekly = 5,
		LunarMonthly = 6
	}

	/// <summary>
	/// The ledger a period end applies to; receipts, service invoices and the day books take the sales
	/// ledger's periods, remittances the purchase ledger's.
	/// </summary>
	public enum PeriodEndLedger
	{
		SL = 1,
		Sales = 1,
		SalesLedger = 1,
		eCustomer = 1,
		eSalesLedger = 1,
		PL = 2,
		Purchase = 2,
		PurchaseLedger = 2,
		Purchases = 2,
		ePurchaseLedger = 2,
		eSupplier = 2,
		GeneralLedger = 3,
		NL = 3,
		Nominal = 3,
		NominalLedger = 3,
		eNominalLedger = 3,
		ST = 4,
		Stock = 4,
		pnStock = 4,
		pnLedger = Sales,
		Ledger = Sales,
		PeriodPurchase = Purchase,
		PeriodSalesPurchase = Sales,
		SalesInvoiceAndCashBook = Sales
	}

	/// <summary>
	/// The kind of nominal chart a company is built with; the number is its place in the wizard's chart list.
	/// </summary>
	public enum ChartType
	{
		BRAROZOOriginal = 0,
		BRAROZOSolutionOriginal = 0,
		Standard = 1,
		SERVICES = 3,
		Service = 3,
		Construction = 2,
		Retail = 5,
		Restaurant = 4,
		Summary = 7,
		Traditional = 8,
		ChartOfAccounts = 9,
		BrarozoChart = 10,
		BRAROZO_SOFTWARE = 0,
		ACCOUNTS_PACK = 1
	}

	/// <summary>
	/// How nominal codes are formed; the wizard stores 1 for a limited company, 2 for a partnership or sole trader.
	/// </summary>
	public enum NominalFormat
	{
		Limited = 1,
		Partnership = 2,
		Numeric = 3,
		FixedDigit = 4
	}

	/// <summary>
	/// The outcome of a save on a form.
	/// </summary>
	public enum SaveReturnEnum
	{
		DataInvalid = 0,
		Succeeded = 1,
		SaveFail = 2,
		NoChangesMade = 3,
		OpenExisting = 4,
		SaveData_TestExists = 5,
		saveBinBalance = 6,
		TransactionExists = 7,
		ALREADY_EXISTS = 8,
		NothingToSave = 9,
		IndicateExists = 10,
		Exists = 11,
		DataCanBeSaved = 12,
		AlreadyExists = 13,
		ReturnFalse = 14,
		Success = 15,
		SAVE_ERR = 16,
		SAVE_DEFER_FORM_SHUTDOWN = 17,
		NoSaveRequired = 18
	}

	/// <summary>
	/// The kind of contact a contact form shows.
	/// </summary>
	public enum ContactObjectType
	{
		Customer = 0,
		Supplier = 1,
		Bank = 2,
		coSupplier = 3,
		coBank = 4
	}

	/// <summary>
	/// The group of a stored default: 1 customer, 2 supplier, 3 stock, 4 invoice.
	/// </summary>
	public enum DefaultsType
	{
		Customer = 1,
		Customers = 1,
		dtCustomer = 1,
		Supplier = 2,
		Suppliers = 2,
		dtSupplier = 2,
		STK = 3,
		stock_discontinued = 3,
		Invoice = 4,
		Invoicing = 4,
		InvoiceCredit = 5,
		CreditsCash = 6,
		Cust_Supp = 7,
		DEFAULT_TYPE_PURCHASEEXP = 8,
		DebtorsControl = 9,
		DetailsFields = 10,
		SalesLedger = 11,
		MISC_DEFAULT = 12,
		DEFAULT_TYPE_SALESEXP = 13,
		sales_nominal = 14
	}

	/// <summary>
	/// The field of a stored default within its group.
	/// </summary>
	public enum DefaultsSubType
	{
		DefaultNominal = 2,
		STKACCT = 2,
		dstNominalCode = 2,
		CT_Category1 = 5,
		DefaultCat1 = 5,
		CT_Category2 = 6,
		DefaultCat2 = 6,
		STKCAT = 7,
		CT_DefaultPSDisc = 8,
		DefaultPSDisc = 8,
		CT_DefaultEEC = 9,
		DefaultEECCode = 9,
		CT_DefaultCreditLimit = 10,
		DefaultCreditLimit = 10,
		DefaultDPQuantity = 11,
		STKQTYDP = 11,
		DefaultDPPrice = 12,
		STKVALDP = 12,
		Invoice_Trading_Narrative = 15,
		Invoice_Trading_Type = 16,
		InvoiceDebtorsControl = 17,
		DEFAULT_SUBTYPE_NOMINAL = 18,
		STKVAT = 1,
		STKUNIT = 13,
		STKBIN = 14,
		PostingAccount = 22,
		CT_DefaultVatCode = 23,
		CustSupp_CC_Invoice = 24,
		CustSupp_Invoice_Default_Nar = 25,
		SalesNominalDescription = 26,
		DESCRIPTION_DEFAULT = 27,
		DEFAULT_SUBTYPE_VAT = 28,
		DefaultValue = 29
	}

	/// <summary>
	/// The nominal groups of the chart, numbered in the order Functions.GetNominalGroupLetter gives their
	/// letters (A 0, B 1 ... Z 11); other names stand for the group of the same accounts in the charts.
	/// </summary>
	public enum NominalGroupIndex
	{
		EXPENSE_DETAIL = 0,
		INCOME = 1,
		Debtors = 2,
		Assets = 3,
		Creditors = 4,
		LOANS = 5,
		EXPENSE_OVERHEAD = 6,
		EXPENSE_SALES_COST = 7,
		EXPENSE_SALES_OVERHEAD_SUNDRY = 8,
		ADJUSTMENTS_FINAL_ACCOUNTS = 9,
		STOCK_VAT_EARNINGS = 10,
		Capital = 11,
		Balancesheet = 27,
		CostOfSales = EXPENSE_SALES_COST,
		ExpensesIncome = EXPENSE_SALES_OVERHEAD_SUNDRY,
		PartnersCapitalAc = 30,
		PropriatorsCapitalAc = 31,
		FixedAsset = Assets,
		Goodwill = 33,
		Fixed_Assets = Assets,
		Partners = Capital,
		Bank = 36,
		TradingAccount = INCOME,
		Overheads = EXPENSE_OVERHEAD,
		ProvisionsForLiabCharges = EXPENSE_SALES_OVERHEAD_SUNDRY,
		MiscellaneousCharges = EXPENSE_SALES_OVERHEAD_SUNDRY,
		CapitalAccount = Capital,
		FixedAssets = Assets,
		FutureDevelopment = 43,
		Liabilities = Creditors,
		Stock = STOCK_VAT_EARNINGS,
		LongTermLiabilities = LOANS,
		EXPENSE_GROUP = 47,
		_Fixed_Assets = 48,
		_Partners = 49,
		CurrentLiabilities = Creditors,
		Partnership_and_Members_funds = Capital,
		STOCK_GROUP = 52,
		Income_GROUP = 53,
		CURRENT_ASSETS_GROUP = 54,
		_Banks = 55,
		CurrentAssets = Debtors,
		Partnership = 57,
		Sales = INCOME,
		Other = INCOME,
		Petty = Debtors,
		Cash = Debtors,
		PAYE = Creditors,
		Payroll = Creditors,
		Finance = LOANS,
		Expenses = EXPENSE_DETAIL,
		Purchases = EXPENSE_SALES_COST,
		Activity = EXPENSE_SALES_COST,
		Nominal = EXPENSE_SALES_OVERHEAD_SUNDRY,
		Prepayments = ADJUSTMENTS_FINAL_ACCOUNTS,
		Accruals = ADJUSTMENTS_FINAL_ACCOUNTS,
		VAT = STOCK_VAT_EARNINGS,
		Profit = STOCK_VAT_EARNINGS,
		Work = STOCK_VAT_EARNINGS
	}

	/// <summary>
	/// The nominal sub-groups of the chart, numbered in the order Functions.GetNominalSubGroupLetter gives
	/// their letters; other names stand for the sub-group of the same accounts in the charts.
	/// </summary>
	public enum NominalSubGroupIndex
	{
		CurrentAssets = 300,
		FixedAssets = ASSETS_FIXED_CAPITAL,
		Intangibles = 302,
		RawMaterialPurchases = COST_SALE_MATERIALS,
		DirectOverheads = EXPENSES_DIRTY_OVERHEAD,
		OtherDirectCosts = 305,
		Admin = EXPENSES_COST_SALES_AND_OVERHEAD_SUNDRY,
		AdministrativeExpenses = 307,
		DistributionExpenses = 308,
		ExceptionalEvents = PROFIT_LOSS_EXTRA,
		Interest = 310,
		UnpaidLeave = 311,
		Taxation = PROFIT_LOSS_TAXATION,
		DeferredTaxation = 313,
		FinalDividend = PROFIT_LOSS_DIVIDENDS,
		ShareOfOperatingProfits = 315,
		DrawingsOffice = 316,
		PartnershipTaxation = 317,
		DrawingsPartnerOne = 318,
		DrawingsPartnerTwo = 319,
		DrawingsPartnerThree = 320,
		FixedAssetsCost = 321,
		FixedAssetsDisposals = 322,
		FixedAssetsAdditions = 323,
		FixedAssetsDepreciation = VAT_AMOUNT_INPUT,
		FixedAssetsDepreciationDisposals = ACC_DEPRECIATION,
		ClosingBalance = 326,
		ImpairmentFY = 327,
		Fixed_Assets = ASSETS_FIXED_CAPITAL,
		Accumulated_Depreciation = ACC_DEPRECIATION,
		Properties = ASSETS_FIXED_CAPITAL,
		Partners = OWNERS_FUNDS_EARNINGS,
		Partner_Profit_Loss_Reserve = CAPITAL_OWNERS_FUNDS,
		Partner_Drawings = CAPITAL_DRAWINGS,
		Partner_Tracking = CAPITAL_OWNERS_FUNDS,
		Partner_Capital_Adjustment = CAPITAL_OWNERS_FUNDS,
		Bank_All = 336,
		ExtraordinaryPL = PROFIT_LOSS_EXTRA,
		VariableSharePreTaxApprops = 338,
		ApportionmentFixShares = 339,
		Tax = PROFIT_LOSS_TAXATION,
		Dividends = PROFIT_LOSS_DIVIDENDS,
		InterestOnCapital = 342,
		Capital = CAPITAL_PERSONAL,
		CashIntroduced = CAPITAL_OWNERS_FUNDS,
		Drawings = CAPITAL_DRAWINGS,
		ExceptionalDrawings = 346,
		ShareOfProfits = OWNERS_FUNDS_EARNINGS,
		DisposalsAtCost = 348,
		AssetsAdded = 349,
		Investments = 350,
		CrVatControlAccount = 351,
		DrVatControlAccount = 352,
		VAT = 353,
		Stock = STOCK_GENERAL,
		WorkInProgress = STOCK_GENERAL,
		OtherCreditors = 356,
		ProvExpenses = 357,
		Col1FitterProvsN = 358,
		Col2FitterProvsM = 359,
		Col3FitterProvsRc = 360,
		Col4ACFeeProvsN = 361,
		Col5DilapidationProvs = 362,
		BudgetedCostReserve = 363,
		ProfitandLossReserve = 364,
		RevaluationReserve = 365,
		ProfitandLossBalanceBroughtForward = 366,
		TradingBalanceBroughtForward = 367,
		AdditionsAtCost = 368,
		AdditionsAtWIP = 369,
		DisposalsAtWIP = 370,
		DisposalsAtNIL = 371,
		Goodwill = 372,
		Goodwill2 = 373,
		Provisionformaintenance = 374,
		TurnoverFromOnlinePayments = SALE_ACCOUNT,
		SalesFees = 376,
		CostofSales = COST_SALE_MATERIALS,
		VatonCostOfSales = 378,
		SundryIncome = SALE_OTHER_INCOME,
		BankInterestReceivable = 380,
		PoolWagesSalaries = OVERHEAD_DIRECTOR_ADMIN,
		NSSalaries = 382,
		PayrollCosts = 383,
		InterestChargesOther = OVERHEAD_FINANCIAL_ADMIN,
		VehicleExpenses = 385,
		AdminExpenses = OVERHEAD_SUNDRY_ADMIN,
		AlmondsEx = 387,
		MemberBenefits = 388,
		AdministrationChanrges = 389,
		Depreciation = VAT_AMOUNT_INPUT,
		PostedDepreciation = ACC_DEPRECIATION,
		DebSundryDebtors = ASSET_BANK_CASH,
		CreditCards = CREDITORS_CREDIT_CARD,
		Debtors_Control = 394,
		Creditors_Control = 395,
		VAT_Suspense = 396,
		Petty_Cash = 397,
		Prepayments = 398,
		Accruals = 399,
		PAYE = 400,
		Payroll = 401,
		FAD = ACC_DEPRECIATION,
		CPS = OWNERS_FUNDS_EARNINGS,
		Partners_current_account = CAPITAL_OWNERS_FUNDS,
		WORK_IN_PROGRESS_SUBGROUP = 405,
		Cost = ASSETS_FIXED_CAPITAL,
		ActivityDisposal = 407,
		_Capital_Cash_Asset_Assets = 408,
		_Current_Cash_Asset_Assets = 409,
		CashInHand = ASSET_BANK_CASH,
		FixedAssetPartnerships = 411,
		PartnerProfitShare = 412,
		EXPENSE_STAFF = 0,
		EXPENSE_VEHICLE_ADMIN = 1,
		EXPENSE_OVERHEAD_GENERAL_ADMIN = 2,
		SALE_ACCOUNT = 3,
		SALE_SERVICE = 4,
		SALE_OTHER_INCOME = 5,
		DEBTOR = 6,
		SUNDRY_DEBITORS = 7,
		ACCRUED_INCOME = 8,
		ASSET_STOCK = 9,
		ASSETS_FIXED_CAPITAL = 10,
		ASSET_BANK_CASH = 11,
		ACC_DEPRECIATION = 12,
		VAT_AMOUNT_INPUT = 13,
		ASSET_SUNDRY = 14,
		CREDITORS_ADMIN = 15,
		CREDITORS_SUPPLIER = 16,
		CREDITORS_CREDIT_CARD = 17,
		CREDITORS_SUNDRY = 18,
		CREDITORS_ACCURAL = 19,
		LOAN_BANK = 20,
		LOANS_VEHICLE_PLANT = 21,
		LOAN_HIRE_PURCHASE = 22,
		LOAN_LONG_TERM = 23,
		OVERHEAD_PROPERTY_ADMIN = 24,
		OVERHEAD_MARKETING_ADMIN = 25,
		OVERHEAD_DIRECTOR_ADMIN = 26,
		OVERHEAD_SUNDRY_ADMIN = 27,
		OVERHEAD_FINANCIAL_ADMIN = 28,
		OVERHEAD_ACCOUNTANCY_ADMIN = 29,
		COST_SALE_MATERIALS = 30,
		COST_SALES_PLANT = 31,
		EXPENSES_STAFF = 32,
		EXPENSES_VEHICLE_ADMIN = 33,
		EXPENSES_DIRTY_OVERHEAD = 34,
		EXPENSES_PROPERTY_ADMIN = 35,
		EXPENSES_MARKETING_ADMIN = 36,
		EXPENSES_GENERAL_ADMIN = 37,
		EXPENSES_COST_SALES_AND_OVERHEAD_SUNDRY = 38,
		EXPENSES_FINANCIAL = 39,
		TAXATION_ALLOWANCE = 40,
		PROFIT_LOSS_EXTRA = 41,
		PROFIT_LOSS_NMA = 42,
		PROFIT_LOSS_OTHER_DEDUCTIONS = 43,
		PROFIT_LOSS_DYNAMIC_REPORTS = 44,
		PROFIT_LOSS_DIVIDENDS = 45,
		PROFIT_LOSS_TAXATION = 46,
		PROFIT_AND_LOSS_RESERVES = 47,
		STOCK_CUSTOMER = 48,
		STOCK_SUPPLIER = 49,
		STOCK_VAT = 50,
		STOCK_GENERAL = 51,
		STOCK_EARNINGS = 52,
		CURRENT_YEARS_EARNING = 53,
		ADJUSTMENT_PREPAYMENTS = 54,
		ADJUSTMENT_ACCRUALS = 55,
		CAPITAL_SHARE = 56,
		CAPITAL_SHARE_PREMIUM = 57,
		CAPITAL_REVALUATION_RESERVE = 58,
		CAPITAL_OTHER_RESERVES = 59,
		CAPITAL_DRAWINGS = 60,
		CAPITAL_OWNERS_FUNDS = 61,
		CAPITAL_CONTRIBUTED_OWNER_PARTIES = 62,
		OWNERS_FUNDS_EARNINGS = 63,
		CAPITAL_PERSONAL = 64,
		CAPITAL_COMPANY = 65,
		PROFIT_AND_LOSS_ACCOUNT = 66,
		EXCHANGE_DIFFERENCES = 67,
		SALES_PURCHASE_JOURNALS = 68,
		RHM_JOURNAL = 69,
		CREDIT_CARD = 70,
		Profit_and_Loss = 184,
		Work_to_Be_Invoiced = 185,
		Nominal_Suspense = 186,
		Sales_Revenue = 187,
		Other_Revenue = 188,
		Purchases_Cost_of_Sales = 189,
		Expenses = 190,
		Work_Done_Creditor = 191,
		Cash_at_Bank = 192,
		Other_Current_Assets = 193,
		Activity_Costs_Direct_Labour = 194,
		Finance_Leases = 195,
		Other_Current_Liabilities = 196,
		Capital__Other_Reserves = 197,
		Additions = 198,
		Disposals = 199,
		Depreciation_Charge = 200,
		Depreciation_Carried_Forward = 201
	}

	/// <summary>
	/// Which password a password form sets.
	/// </summary>
	public enum PasswordType
	{
		NominalPassword = 0,
		DatabasePassword = 1,
		DB = DatabasePassword,
		PasswordNominal = NominalPassword,
		NL = NominalPassword,
		NOMINAL = NominalPassword
	}

	/// <summary>
	/// Narrows a nominal list to the accounts of one kind of contact.
	/// </summary>
	public enum NominalListFilter
	{
		Customer = 0,
		Supplier = 1
	}

	/// <summary>
	/// Selects, by its type alone, an overload that takes the same values as another.
	/// </summary>
	public enum OverloadIdentifiers
	{
	}

	/// <summary>
	/// The kind of text a validation checks.
	/// </summary>
	public enum ExpressionToValidate
	{
		rollNumber = 0,
		AccountNumber = 1,
		SortCode = 2,
		NotNullable = 3,
		VAT_REGISTRATION = 4,
		VAT_CODE = 5,
		DATE_DDMMYY = 6
	}

	/// <summary>
	/// The element names of the client synchronisation files.
	/// </summary>
	public enum ClientSyncXMLTags
	{
		BankTransfer = 0,
		PurchasePayment = 1,
		SalesReceipt = 2,
		BankNomID = 3,
		BankPayment = 4,
		BankReceipt = 5,
		BaseAmount = 6,
		BaseVATAmount = 7,
		ContactID = 8,
		DefaultVatAmount = 9,
		Discount = 10,
		GrossVATAccountable = 11,
		LedgerID = 12,
		Narrative = 13,
		NominalID = 14,
		PaymentNo = 15,
		PaySlipNo = 16,
		Reference = 17,
		Remaining = 18,
		TransactionType = 19,
		TransDate = 20,
		UseDraftTable = 21,
		UserReference = 22,
		VATCodeID = 23,
		VatCodeAllocatedID = 24,
		VATType = 25
	}

	/// <summary>
	/// Whether a form may be open more than once.
	/// </summary>
	public enum DuplicateFormTypes
	{
		None = 0,
		ftContact_Details = 1,
		NoDuplicates = 2,
		Duplicates_Deny = 3,
		DoNotProcess = 4,
		NoType = 5,
		Normal = 6,
		AllowDuplicates = 7,
		RefreshContents = 8,
		PurchInvoice = 9,
		BankReceipts = 10,
		BankPayments = 11,
		MakePayments = 12,
		dftPreview = 13,
		Generic = 14,
		dft_NoDuplicates = 15,
		NoDuplication = 16,
		SalesInvoice = 17,
		TradingInvoice = 18,
		ServiceInvoice = 19,
		AllowDuplicateForms = 20,
		NominalTypeForm = 21,
		singleInstance = 22
	}

	/// <summary>
	/// The items of the New popup menu.
	/// </summary>
	public enum NewPopupKey
	{
		InvoiceNewContactKey = 0,
		NewJournalEntry = 1,
		NewNominalCode = 2,
		InvoiceNewCustomerKey = 3,
		InvoiceNewSupplierKey = 4,
		NewStock = 5,
		NewNominalAccount = 6,
		NewGoodsInvoice = 7,
		NewServiceInvoice = 8,
		NewManual = 9,
		NewPurchase = 10,
		NewAuditTrailsReport = 11,
		bAdd = 12,
		InvoiceNewCompanyKey = 13
	}

	/// <summary>
	/// The mode a company or record is being worked in. A company keeps its mode in refCounters.DBMode:
	/// Update (Normal) when made, Imported (BeingReviewed) once exported to the accountant, Exported
	/// in the review copy, Merged (ReviewComplete) once the review's changes are exported.
	/// </summary>
	public enum EditingMode
	{
		Normal = Update,
		NOEDIT = 1,
		Display = 2,
		Update = 3,
		ReadOnly = 4,
		Deleted = 5,
		CODE_NAV = 6,
		ADMIN = 7,
		emrReadOnly = 8,
		Edit = 9,
		Add = 10,
		Merged = 11,
		Exported = 12,
		Imported = 13,
		Deleting = 14,
		editAdd = Normal,
		DBReview = Exported,
		ReadOnlyMode = 17,
		BeingReviewed = Imported,
		BeingReviewedCopy = Exported,
		ReviewComplete = Merged,
		editView = Exported,
		Delete = 22,
		DBRev_ChangedInRev = Merged,
		ClientSyncAdd = 24,
		FromClient = Imported,
		FromAccountant = Exported,
		ExportedFromAccountant = Merged,
		OnClient = Exported,
		ForReview = Normal,
		BrowseMode = Normal,
		Viewing = Normal,
		editEdit = Normal,
		View_Fixed_Assets = 33,
		emDatabaseView = 34,
		emDatabaseSearch = 35,
		LOCKED_REVISION = 36,
		Unlock = Normal,
		emLocked = 38
	}

	/// <summary>
	/// The invoice types as the transfer files name them; the numbers are those of InvoiceType.
	/// </summary>
	public enum iTransactionType
	{
		TAF_TYPE_TINV = 1,
		TAF_TYPE_SRINV = 2,
		TAF_TYPE_SINV = 8,
		TAF_TYPE_PINV = 9,
		TAF_TYPE_BAL_O_RECEIVABLE = 10,
		TAF_TYPE_BAL_O_PAYABLE = 11
	}

	/// <summary>
	/// The states of a held invoice that has been cancelled; the numbers follow those of InvoiceStatus.
	/// </summary>
	public enum InvoiceStatusCancelled
	{
		INV_STATUS_HELD_ALLOCATED_CANCELLED = 11,
		INV_STATUS_HELD_C_UNALLOCATED = 12
	}

	/// <summary>
	/// The state of a transaction in its Status column; 0 is a new one.
	/// </summary>
	public enum TransactionStatus
	{
		OPEN = 0,
		Authorised = 1,
		Posted = 1
	}

	/// <summary>
	/// The number of digits in the nominal codes of a Traditional chart.
	/// </summary>
	public enum NominalCodeFormat
	{
		Three = 3,
		Four = 4
	}

	/// <summary>
	/// The kind of a remittance in its Type column; the engine writes 0 for a payment and 2 for one
	/// against a credit note.
	/// </summary>
	public enum RemittanceType
	{
		UnallocatedCash = 1
	}

	/// <summary>
	/// VAT codes named by their use; the numbers are codes of refVatCodes.
	/// </summary>
	public enum CodeType
	{
		SalesVAT = 1
	}

	/// <summary>
	/// The VAT code a new fixed asset account takes (standard rated, as Functions.GetDefaultVATCode gives group A).
	/// </summary>
	public enum VATCodes
	{
		TOF = 1
	}
}
