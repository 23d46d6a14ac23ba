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
		itPurchaseOpeningBalances = 3,
		itPurchaseDayBook = 4,
		itOpeningBalances = 5,
		itSalesDayBook = 6,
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
	/// The sub-kind of an invoice, stored as a number in its SubType column; 4 is a credit note.
	/// </summary>
	public enum InvoiceSubType
	{
		Invoice = 1,
		Normal = 1,
		Regular = 1,
		Sale = 1,
		subSales = 1,
		CREDIT_NOTE = 4,
		Credit = 4,
		CreditNote = 4,
		INV_SUBTYPE_Credit = 4,
		istCreditNote = 4,
		Quotation = 5,
		Quote = 5,
		Ongoing = 6,
		Recurring = 7,
		PurchaseRefund = 8,
		Purchase_NonGoods = 9,
		Sale_Credit = 10,
		Quote_NonGoods = 11,
		Sale_NonGoods = 12,
		INV_SUBTYPE_None = 13,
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
		subListings = 24,
		Standard = 25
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
	/// The ledger a period end applies to.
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
		pnLedger = 5,
		Ledger = 6,
		PeriodPurchase = 7,
		PeriodSalesPurchase = 8,
		SalesInvoiceAndCashBook = 9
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
	/// The nominal groups of the chart; a lettered group is numbered by its letter's place in the alphabet.
	/// </summary>
	public enum NominalGroupIndex
	{
		EXPENSE_DETAIL = 1,
		INCOME = 2,
		Debtors = 3,
		Assets = 4,
		CREDITORS = 5,
		LOANS = 6,
		EXPENSE_OVERHEAD = 7,
		EXPENSE_SALES_COST = 10,
		EXPENSE_SALES_OVERHEAD_SUNDRY = 11,
		ADJUSTMENTS_FINAL_ACCOUNTS = 12,
		STOCK_VAT_EARNINGS = 24,
		Capital = 26,
		Balancesheet = 27,
		CostOfSales = 28,
		ExpensesIncome = 29,
		PartnersCapitalAc = 30,
		PropriatorsCapitalAc = 31,
		FixedAsset = 32,
		Goodwill = 33,
		Fixed_Assets = 34,
		Partners = 35,
		Bank = 36,
		TradingAccount = 37,
		Overheads = 38,
		ProvisionsForLiabCharges = 39,
		MiscellaneousCharges = 40,
		CapitalAccount = 41,
		FixedAssets = 42,
		FutureDevelopment = 43,
		Liabilities = 44,
		Stock = 45,
		LongTermLiabilities = 46,
		EXPENSE_GROUP = 47,
		_Fixed_Assets = 48,
		_Partners = 49,
		CurrentLiabilities = 50,
		Partnership_and_Members_funds = 51,
		STOCK_GROUP = 52,
		Income_GROUP = 53,
		CURRENT_ASSETS_GROUP = 54,
		_Banks = 55,
		CurrentAssets = 56,
		Partnership = 57
	}

	/// <summary>
	/// The nominal sub-groups of the chart.
	/// </summary>
	public enum NominalSubGroupIndex
	{
		CurrentAssets = 0,
		FixedAssets = 1,
		Intangibles = 2,
		RawMaterialPurchases = 3,
		DirectOverheads = 4,
		OtherDirectCosts = 5,
		Admin = 6,
		AdministrativeExpenses = 7,
		DistributionExpenses = 8,
		ExceptionalEvents = 9,
		Interest = 10,
		UnpaidLeave = 11,
		Taxation = 12,
		DeferredTaxation = 13,
		FinalDividend = 14,
		ShareOfOperatingProfits = 15,
		DrawingsOffice = 16,
		PartnershipTaxation = 17,
		DrawingsPartnerOne = 18,
		DrawingsPartnerTwo = 19,
		DrawingsPartnerThree = 20,
		FixedAssetsCost = 21,
		FixedAssetsDisposals = 22,
		FixedAssetsAdditions = 23,
		FixedAssetsDepreciation = 24,
		FixedAssetsDepreciationDisposals = 25,
		ClosingBalance = 26,
		ImpairmentFY = 27,
		Fixed_Assets = 28,
		Accumulated_Depreciation = 29,
		Properties = 30,
		Partners = 31,
		Partner_Profit_Loss_Reserve = 32,
		Partner_Drawings = 33,
		Partner_Tracking = 34,
		Partner_Capital_Adjustment = 35,
		Bank_All = 36,
		ExtraordinaryPL = 37,
		VariableSharePreTaxApprops = 38,
		ApportionmentFixShares = 39,
		Tax = 40,
		Dividends = 41,
		InterestOnCapital = 42,
		Capital = 43,
		CashIntroduced = 44,
		Drawings = 45,
		ExceptionalDrawings = 46,
		ShareOfProfits = 47,
		DisposalsAtCost = 48,
		AssetsAdded = 49,
		Investments = 50,
		CrVatControlAccount = 51,
		DrVatControlAccount = 52,
		VAT = 53,
		Stock = 54,
		WorkInProgress = 55,
		OtherCreditors = 56,
		ProvExpenses = 57,
		Col1FitterProvsN = 58,
		Col2FitterProvsM = 59,
		Col3FitterProvsRc = 60,
		Col4ACFeeProvsN = 61,
		Col5DilapidationProvs = 62,
		BudgetedCostReserve = 63,
		ProfitandLossReserve = 64,
		RevaluationReserve = 65,
		ProfitandLossBalanceBroughtForward = 66,
		TradingBalanceBroughtForward = 67,
		AdditionsAtCost = 68,
		AdditionsAtWIP = 69,
		DisposalsAtWIP = 70,
		DisposalsAtNIL = 71,
		Goodwill = 72,
		Goodwill2 = 73,
		Provisionformaintenance = 74,
		TurnoverFromOnlinePayments = 75,
		SalesFees = 76,
		CostofSales = 77,
		VatonCostOfSales = 78,
		SundryIncome = 79,
		BankInterestReceivable = 80,
		PoolWagesSalaries = 81,
		NSSalaries = 82,
		PayrollCosts = 83,
		InterestChargesOther = 84,
		VehicleExpenses = 85,
		AdminExpenses = 86,
		AlmondsEx = 87,
		MemberBenefits = 88,
		AdministrationChanrges = 89,
		Depreciation = 90,
		PostedDepreciation = 91,
		DebSundryDebtors = ASSET_BANK_CASH,
		CreditCards = 93,
		Debtors_Control = 94,
		Creditors_Control = 95,
		VAT_Suspense = 96,
		Petty_Cash = 97,
		Prepayments = 98,
		Accruals = 99,
		PAYE = 100,
		Payroll = 101,
		FAD = 102,
		CPS = 103,
		Partners_current_account = 104,
		WORK_IN_PROGRESS_SUBGROUP = 105,
		Cost = 106,
		ActivityDisposal = 107,
		_Capital_Cash_Asset_Assets = 108,
		_Current_Cash_Asset_Assets = 109,
		CashInHand = 110,
		FixedAssetPartnerships = 111,
		PartnerProfitShare = 112,
		EXPENSE_STAFF = 113,
		EXPENSE_VEHICLE_ADMIN = 114,
		EXPENSE_OVERHEAD_GENERAL_ADMIN = 115,
		SALE_ACCOUNT = 116,
		SALE_SERVICE = 117,
		SALE_OTHER_INCOME = 118,
		DEBTOR = 119,
		SUNDRY_DEBITORS = 120,
		ACCRUED_INCOME = 121,
		ASSET_STOCK = 122,
		ASSETS_FIXED_CAPITAL = 123,
		ASSET_BANK_CASH = 124,
		ACC_DEPRECIATION = 125,
		VAT_AMOUNT_INPUT = 126,
		ASSET_SUNDRY = 127,
		CREDITORS_ADMIN = 128,
		CREDITORS_SUPPLIER = 129,
		CREDITORS_CREDIT_CARD = 130,
		CREDITORS_SUNDRY = 131,
		CREDITORS_ACCURAL = 132,
		LOAN_BANK = 133,
		LOANS_VEHICLE_PLANT = 134,
		LOAN_HIRE_PURCHASE = 135,
		LOAN_LONG_TERM = 136,
		OVERHEAD_PROPERTY_ADMIN = 137,
		OVERHEAD_MARKETING_ADMIN = 138,
		OVERHEAD_DIRECTOR_ADMIN = 139,
		OVERHEAD_SUNDRY_ADMIN = 140,
		OVERHEAD_FINANCIAL_ADMIN = 141,
		OVERHEAD_ACCOUNTANCY_ADMIN = 142,
		COST_SALE_MATERIALS = 143,
		COST_SALES_PLANT = 144,
		EXPENSES_STAFF = 145,
		EXPENSES_VEHICLE_ADMIN = 146,
		EXPENSES_DIRTY_OVERHEAD = 147,
		EXPENSES_PROPERTY_ADMIN = 148,
		EXPENSES_MARKETING_ADMIN = 149,
		EXPENSES_GENERAL_ADMIN = 150,
		EXPENSES_COST_SALES_AND_OVERHEAD_SUNDRY = 151,
		EXPENSES_FINANCIAL = 152,
		TAXATION_ALLOWANCE = 153,
		PROFIT_LOSS_EXTRA = 154,
		PROFIT_LOSS_NMA = 155,
		PROFIT_LOSS_OTHER_DEDUCTIONS = 156,
		PROFIT_LOSS_DYNAMIC_REPORTS = 157,
		PROFIT_LOSS_DIVIDENDS = 158,
		PROFIT_LOSS_TAXATION = 159,
		PROFIT_AND_LOSS_RESERVES = 160,
		STOCK_CUSTOMER = 161,
		STOCK_SUPPLIER = 162,
		STOCK_VAT = 163,
		STOCK_GENERAL = 164,
		STOCK_EARNINGS = 165,
		CURRENT_YEARS_EARNING = 166,
		ADJUSTMENT_PREPAYMENTS = 167,
		ADJUSTMENT_ACCRUALS = 168,
		CAPITAL_SHARE = 169,
		CAPITAL_SHARE_PREMIUM = 170,
		CAPITAL_REVALUATION_RESERVE = 171,
		CAPITAL_OTHER_RESERVES = 172,
		CAPITAL_DRAWINGS = 173,
		CAPITAL_OWNERS_FUNDS = 174,
		CAPITAL_CONTRIBUTED_OWNER_PARTIES = 175,
		OWNERS_FUNDS_EARNINGS = 176,
		CAPITAL_PERSONAL = 177,
		CAPITAL_COMPANY = 178,
		PROFIT_AND_LOSS_ACCOUNT = 179,
		EXCHANGE_DIFFERENCES = 180,
		SALES_PURCHASE_JOURNALS = 181,
		RHM_JOURNAL = 182,
		CREDIT_CARD = 183,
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
		DB = 2,
		PasswordNominal = 3,
		NL = 4,
		NOMINAL = 5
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
	/// The mode a company or record is being worked in.
	/// </summary>
	public enum EditingMode
	{
		Normal = 0,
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
		editAdd = 15,
		DBReview = 16,
		ReadOnlyMode = 17,
		BeingReviewed = 18,
		BeingReviewedCopy = 19,
		ReviewComplete = 20,
		editView = 21,
		Delete = 22,
		DBRev_ChangedInRev = 23,
		ClientSyncAdd = 24,
		FromClient = 25,
		FromAccountant = 26,
		ExportedFromAccountant = 27,
		OnClient = 28,
		ForReview = 29,
		BrowseMode = 30,
		Viewing = 31,
		editEdit = 32,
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
