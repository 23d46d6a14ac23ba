namespace BRAROZO.SME.Ledger
{
	/// <summary>
	/// Resource.
	/// </summary>
	public class Resource
	{
	
	#region NominalLedger members
		
		#region Properties
		
		/// <summary>
		/// Gets the ledger id.
		/// </summary>
		/// <remarks>LedgerID</remarks>
		public static string LedgerID
		{
			// Every member of this class is a static getter that returns a fixed literal, so
			// callers can read these names without an instance. Each value must match the column,
			// stored query or parameter name exactly as the database defines it. Changing the text
			// here changes what every caller asks for.
			get { return "LedgerID"; }
		}

		/// <summary>
		/// Gets the trans date.
		/// </summary>
		/// <remarks>TransDate</remarks>
		public static string TransDate
		{
			get { return "TransDate"; }
		}

		/// <summary>
		/// Gets the ledger Ref.
		/// </summary>
		/// <remarks>LedgerRef</remarks>
		public static string LedgerRef
		{
			get { return "LedgerRef"; }
		}

		/// <summary>
		/// Gets the batch ref.
		/// </summary>
		/// <remarks>BatchRef</remarks>
		public static string BatchRef
		{
			get { return "BatchRef"; }
		}

		/// <summary>
		/// Gets the base amount.
		/// </summary>
		/// <remarks>BaseAmount</remarks>
		public static string BaseAmount
		{
			get { return "BaseAmount"; }
		}

		/// <summary>
		/// Gets the conv rate.
		/// </summary>
		/// <remarks>ConvRate</remarks>
		public static string ConvRate
		{
			get { return "ConvRate"; }
		}

		/// <summary>
		/// Gets the trans no.
		/// </summary>
		/// <remarks>TransNo</remarks>
		public static string TransNo
		{
			get { return "TransNo"; }
		}

		/// <summary>
		/// Gets the type of the trans.
		/// </summary>
		/// <remarks>TransType</remarks>
		public static string TransType
		{
			get { return "TransType"; }
		}

		/// <summary>
		/// Gets the user ref.
		/// </summary>
		/// <remarks>UserRef</remarks>
		public static string UserRef
		{
			get { return "UserRef"; }
		}

		/// <summary>
		/// Gets the amount.
		/// </summary>
		/// <remarks>Amount</remarks>
		public static string Amount
		{
			get { return "Amount"; }
		}

		/// <summary>
		/// Gets the period.
		/// </summary>
		/// <remarks>Period</remarks>
		public static string Period
		{
			get { return "Period"; }
		}

		/// <summary>
		/// Gets the period ID.
		/// </summary>
		/// <remarks>PeriodID</remarks>
		public static string PeriodID
		{
			get { return "PeriodID"; }
		}

		/// <summary>
		/// Gets the trans ap.
		/// </summary>
		/// <remarks>TransAP</remarks>
		public static string TransAP
		{
			get { return "TransAP"; }
		}

		/// <summary>
		/// Gets the max ledger.
		/// </summary>
		/// <remarks>MaxLedgerID</remarks>
		public static string MaxLedger
		{
			// The property name drops the "ID" suffix but the column name keeps it, so MaxLedger
			// reads the column "MaxLedgerID". Going by the property name alone gives the wrong
			// column.
			get { return "MaxLedgerID"; }
		}
		
		/// <summary>
		/// Gets the trans source.
		/// </summary>
		/// <value>The trans source.</value>
		/// <remarks>TransSource</remarks>
		public static string TransSource
		{
			get { return "TransSource"; }
		}
		
		/// <summary>
		/// Gets the count trans.
		/// </summary>
		/// <value>The count trans.</value>
		/// <remarks>CountTrans</remarks>
		public static string CountTrans
		{
			get { return "CountTrans"; }
		}
		
		/// <summary>
		/// Gets the created.
		/// </summary>
		/// <value>The created.</value>
		/// <remarks>Created</remarks>
		public static string Created
		{
			get { return "Created"; }
		}
		
		/// <summary>
		/// Gets the vatCodeID.
		/// </summary>
		/// <value>The vat analysisCodeID.</value>
		/// <remarks>VatCodeID</remarks>
		public static string VatCodeID
		{
			get { return "VatCodeID"; }
		}
		
		#endregion Properties

		#region Queries

		/// <summary>
		/// Insert new row into NominalLedger table
		/// </summary>
		/// <remarks>qryInsertIntoNominalLedger</remarks>
		public static string InsertNominalLedger
		{
			get { return "qryInsertIntoNominalLedger"; }
		}

		/// <summary>
		/// Insert new row into DraftLedger table
		/// </summary>
		/// <remarks>qryInsertIntoDraftLedger</remarks>
		public static string InsertDraftLedger
		{
			get { return "qryInsertIntoDraftLedger"; }
		}

		/// <summary>
		/// Updates Nominal Ledger table
		/// </summary>
		/// <remarks>qryUpdateNominalLedger</remarks>
		public static string UpdateNominalLedger
		{
			get { return "qryUpdateNominalLedger"; }
		}

		/// <summary>
		/// Selects Max Ledger ID 
		/// </summary>
		/// <remarks>qrySelectMaxLedgerID</remarks>
		public static string SelectMaxLedger
		{
			// This query name appears to pair with the MaxLedger column above. Check both sides
			// before renaming either one.
			get { return "qrySelectMaxLedgerID"; }
		}

		/// <summary>
		/// Selects Nominal Ledger rows using LedgerID
		/// </summary>
		/// <remarks>qrySelectNominalLedgerByLedgerID</remarks>
		public static string SelectNominalLedgerByID
		{
			// This returns the same query name as SelectNominalLedgerByLedgerID. Both properties
			// reach one stored query, so editing one value without the other splits callers across
			// two queries.
			get { return "qrySelectNominalLedgerByLedgerID"; }
		}

		/// <summary>
		/// Selects Nominal Ledger
		/// </summary>
		/// <remarks>qrySelectNominalLedgerAll</remarks>
		public static string SelectNominalLedger
		{
			get { return "qrySelectNominalLedgerAll"; }
		}
		
		/// <summary>
		/// Selects Nominal Ledger without period ID
		/// </summary>
		/// <value>The select nominal ledger no period ID.</value>
		public static string SelectNominalLedgerNoPeriodID
		{
			// This entry has no remarks tag, unlike most of its neighbours. The returned literal
			// is the only record of the query name.
			get { return "qrySelectNominalLedgerNoPeriodID"; }
		}
		
		/// <summary>
		/// Selects Nominal Ledger by nominal
		/// </summary>
		/// <remarks>qrySelectNominalLedgerByNominalID</remarks>
		public static string SelectNominalLedgerByNominal
		{
			get { return "qrySelectNominalLedgerByNominalID"; }
		}

		/// <summary>
		/// Selects Nominal Ledger journals
		/// </summary>
		/// <remarks>qrySelectNominalLedgerJournals</remarks>
		public static string SelectNominalLedgerJournals
		{
			get { return "qrySelectNominalLedgerJournals"; }
		}

		/// <summary>
		/// Selects Nominal Ledger by nominal and batch ref
		/// </summary>
		/// <remarks>qrySelectNominalLedgerByNominalIDBatchRef</remarks>
		public static string SelectNominalLedgerByNominalIDBatchRef
		{
			get { return "qrySelectNominalLedgerByNominalIDBatchRef"; }
		}
		
		/// <summary>
		/// Selects Nominal Ledger by nominal grouped into a summary
		/// </summary>
		/// <remarks>qrySelectNominalLedgerByNominalIDGrouped</remarks>
		public static string SelectNominalLedgerByNominalGrouped
		{
			// Each grouped query has an ungrouped twin with the same name minus "Grouped", for
			// example qrySelectNominalLedgerByNominalIDDateRange and
			// qrySelectNominalLedgerByNominalIDDateRangeGrouped. Keep that pairing when adding
			// variants, so the summary and detail queries stay easy to match.
			get { return "qrySelectNominalLedgerByNominalIDGrouped"; }
		}
		
		/// <summary>
		/// Selects Nominal Ledger by LedgerID
		/// </summary>
		/// <remarks>qrySelectNominalLedgerByLedgerID</remarks>
		public static string SelectNominalLedgerByLedgerID
		{
			// This value is identical to SelectNominalLedgerByID. Keep the two in step or move
			// callers onto one of them.
			get { return "qrySelectNominalLedgerByLedgerID"; }
		}

		/// <summary>
		/// Selects Nominal Ledger by nominal and a date range
		/// </summary>
		/// <remarks>qrySelectNominalLedgerByNominalIDDateRange</remarks>
		public static string SelectNominalLedgerByNominalDate
		{
			// The date-range queries take paramNominalDateStart and paramNominalDateEnd
			// ("pdtDateStart" and "pdtDateEnd"). The period-range queries take
			// paramNominalPeriodStart and paramNominalPeriodEnd instead.
			get { return "qrySelectNominalLedgerByNominalIDDateRange"; }
		}

		/// <summary>
		/// Selects Nominal Ledger by nominal and a date range grouped into a summary
		/// </summary>
		/// <remarks>qrySelectNominalLedgerByNominalIDDateRangeGrouped</remarks>
		public static string SelectNominalLedgerByNominalDateGrouped
		{
			get { return "qrySelectNominalLedgerByNominalIDDateRangeGrouped"; }
		}

		/// <summary>
		/// Selects Nominal Ledger by nominal and a period range
		/// </summary>
		/// <remarks>qrySelectNominalLedgerByNominalIDPeriodRange</remarks>
		public static string SelectNominalLedgerByNominalPeriod
		{
			get { return "qrySelectNominalLedgerByNominalIDPeriodRange"; }
		}
		
		/// <summary>
		/// Selects Nominal Ledger by nominal and a period range grouped into a summary
		/// </summary>
		/// <remarks>qrySelectNominalLedgerByNominalIDPeriodRangeGrouped</remarks>
		public static string SelectNominalLedgerByNominalPeriodGrouped
		{
			get { return "qrySelectNominalLedgerByNominalIDPeriodRangeGrouped"; }
		}

		/// <summary>
		/// Selects Nominal Ledger by Trans No
		/// </summary>
		/// <remarks>qrySelectNominalLedgerByTransNo</remarks>
		public static string SelectNominalLedgerByTransNo
		{
			get { return "qrySelectNominalLedgerByTransNo"; }
		}
		
		/// <summary>
		/// Selects Nominal Codes that are in use
		/// </summary>
		/// <remarks>qrySelectNominalLedgerAllActiveOrdered</remarks>
		public static string SelectNominalLedgerActiveOrdered
		{
			get { return "qrySelectNominalLedgerAllActiveOrdered"; }
		}

		/// <summary>
		/// Selects Nominal Codes that are in use or not
		/// </summary>
		/// <remarks>qrySelectNominalLedgerAllAndInactiveCodes</remarks>
		public static string SelectNominalLedgerAllAndInactive
		{
			get { return "qrySelectNominalLedgerAllAndInactiveCodes"; }
		}

		#endregion Queries

		#region Parameters

		/// <summary>
		/// Ledger ID parameter
		/// </summary>
		/// <remarks>pnLedgerID</remarks>
		public static string paramLedgerID
		{
			// Parameter names carry a type prefix before the field name: "pn" for numbers, "ps"
			// for text, "pdt" for dates, "pcur" for amounts, and "pb" or "pboolInUse" for flags. A
			// new parameter should follow the prefix of the value it carries, so the name stays
			// consistent with what is bound to it.
			get { return "pnLedgerID"; }
		}

		/// <summary>
		/// Transaction date parameter
		/// </summary>
		/// <remarks>pdtTransDate</remarks>
		public static string paramTransDate
		{
			get { return "pdtTransDate"; }
		}

		/// <summary>
		/// Ledger reference parameter
		/// </summary>
		/// <remarks>psLedgerRef</remarks>
		public static string paramLedgerRef
		{
			get { return "psLedgerRef"; }
		}

		/// <summary>
		/// Batch reference parameter
		/// </summary>
		/// <remarks>psBatchRef</remarks>
		public static string paramBatchRef
		{
			get { return "psBatchRef"; }
		}

		/// <summary>
		/// Base Amount parameter
		/// </summary>
		/// <remarks>pcurBaseAmount</remarks>
		public static string paramBaseAmount
		{
			// The "pcur" prefix covers the conversion rate too, not only money amounts. The prefix
			// follows the pattern as written here, not the meaning of the field.
			get { return "pcurBaseAmount"; }
		}

		/// <summary>
		/// Conv rate parameter
		/// </summary>
		/// <remarks>pcurConvRate</remarks>
		public static string paramConvRate
		{
			get { return "pcurConvRate"; }
		}

		/// <summary>
		/// Trans No parameter
		/// </summary>
		/// <remarks>pnTransNo</remarks>
		public static string paramTransNo
		{
			get { return "pnTransNo"; }
		}

		/// <summary>
		/// Trans Type parameter
		/// </summary>
		/// <remarks>pnTransType</remarks>
		public static string paramTransType
		{
			get { return "pnTransType"; }
		}

		/// <summary>
		/// User Ref parameter
		/// </summary>
		/// <remarks>psUserRef</remarks>
		public static string paramUserRef
		{
			get { return "psUserRef"; }
		}

		/// <summary>
		/// Amount parameter
		/// </summary>
		/// <remarks>pcurAmount</remarks>
		public static string paramAmount
		{
			get { return "pcurAmount"; }
		}

		/// <summary>
		/// Period parameter
		/// </summary>
		/// <remarks>pnPeriod</remarks>
		public static string paramPeriod
		{
			// "pnPeriod" and "pnPeriodID" are two separate parameter names. Use whichever one the
			// target query declares, because they are not interchangeable strings.
			get { return "pnPeriod"; }
		}

		/// <summary>
		/// Period ID parameter
		/// </summary>
		/// <remarks>pnPeriodID</remarks>
		public static string paramPeriodID
		{
			get { return "pnPeriodID"; }
		}

		/// <summary>
		/// Vat code parameter
		/// </summary>
		/// <remarks>pnVATCode</remarks>
		public static string ParamVATCode
		{
			// This returns "pnVATCode", the same text as paramVATCode further down. The two differ
			// only in the capital P of the property name, so code can bind the same parameter
			// through either one.
			get { return "pnVATCode"; }
		}

		/// <summary>
		/// TransAP parameter
		/// </summary>
		/// <remarks>pbTransAP</remarks>
		public static string paramTransAP
		{
			// This flag uses "pb" while paramInUse uses "pbool". The prefixes are not uniform, so
			// copy the exact text rather than rebuilding it from the pattern.
			get { return "pbTransAP"; }
		}
		
		/// <summary>
		/// Nominal Date Start parameter
		/// </summary>
		/// <value>The param nominal date start.</value>
		/// <remarks>pdtDateStart</remarks>
		public static string paramNominalDateStart
		{
			get { return "pdtDateStart"; }
		}
		
		/// <summary>
		/// Nominal Date End parameter
		/// </summary>
		/// <value>The param nominal date end.</value>
		/// <remarks>pdtDateEnd</remarks>
		public static string paramNominalDateEnd
		{
			get { return "pdtDateEnd"; }
		}
		
		/// <summary>
		/// Nominal Period Start parameter
		/// </summary>
		/// <value>The param nominal period start.</value>
		/// <remarks>pnPeriodStart</remarks>
		public static string paramNominalPeriodStart
		{
			get { return "pnPeriodStart"; }
		}
		
		/// <summary>
		/// Nominal Period End parameter
		/// </summary>
		/// <value>The param nominal period end.</value>
		/// <remarks>pnPeriodEnd</remarks>
		public static string paramNominalPeriodEnd
		{
			get { return "pnPeriodEnd"; }
		}
		
		/// <summary>
		/// Param created date
		/// </summary>
		/// <value>The param created.</value>
		public static string paramCreated
		{
			// The literal is "pdtCreated", which pairs with the Created column above and follows
			// the date prefix rule.
			get { return "pdtCreated"; }
		}
		
		/// <summary>
		/// Gets the parameter vatCode id.
		/// </summary>
		/// <value>The param vat analysisCode ID.</value>
		/// <remarks>pnVatCodeID</remarks>
		public static string paramVatCodeID
		{
			// "pnVatCodeID" is a separate name from "pnVATCode". It pairs with the VatCodeID
			// column, not with the VATCode column in the VAT section.
			get { return "pnVatCodeID"; }
		}

		#endregion Parameters
	
	#endregion NominalLedger members
	
	#region Nominal members
		
		#region Properties

		/// <summary>
		/// Gets the nominal id.
		/// </summary>
		/// <remarks>NominalID</remarks>
		public static string NominalID
		{
			// Column names in this section are shared by other sections as well. NominalID may be
			// read from any row that carries that column, not only from NominalList rows.
			get { return "NominalID"; }
		}

		/// <summary>
		/// Gets the analysis code1.
		/// </summary>
		/// <remarks>AnalysisCode1</remarks>
		public static string AnalysisCode1
		{
			get { return "AnalysisCode1"; }
		}

		/// <summary>
		/// Gets the description.
		/// </summary>
		/// <remarks>Description</remarks>
		public static string Description
		{
			get { return "Description"; }
		}

		/// <summary>
		/// Gets the in use.
		/// </summary>
		/// <remarks>InUse</remarks>
		public static string InUse
		{
			get { return "InUse"; }
		}

		/// <summary>
		/// Gets the group.
		/// </summary>
		/// <remarks>Group</remarks>
		public static string Group
		{
			get { return "Group"; }
		}

		/// <summary>
		/// Gets the sub group.
		/// </summary>
		/// <remarks>SubGroup</remarks>
		public static string SubGroup
		{
			get { return "SubGroup"; }
		}

		/// <summary>
		/// Gets the internal code.
		/// </summary>
		/// <remarks>Internal</remarks>
		public static string InternalCode
		{
			// The property is InternalCode but the column is just "Internal". Its parameter
			// likewise is "pnInternal".
			get { return "Internal"; }
		}

		/// <summary>
		/// Gets the nominal set.
		/// </summary>
		/// <remarks>NominalSet</remarks>
		public static string NominalSet
		{
			get { return "NominalSet"; }
		}

		/// <summary>
		/// Gets the max nominal.
		/// </summary>
		/// <remarks>MaxNominalID</remarks>
		public static string MaxNominal
		{
			// As with MaxLedger, the column name ends in "ID" while the property name does not.
			get { return "MaxNominalID"; }
		}

		#endregion Properties

		#region Queries

		/// <summary>
		/// Insert new row into NominalList table
		/// </summary>
		/// <remarks>qryInsertIntoNominalList</remarks>
		public static string InsertNominalList
		{
			get { return "qryInsertIntoNominalList"; }
		}

		/// <summary>
		/// Updates NominalList table
		/// </summary>
		/// <remarks>qryUpdateNominalList</remarks>
		public static string UpdateNominalList
		{
			get { return "qryUpdateNominalList"; }
		}

		/// <summary>
		/// Selects Max NominallID 
		/// </summary>
		/// <remarks>qrySelectMaxNominalID</remarks>
		public static string SelectMaxNominal
		{
			// The spelling of this query name is fixed by the database object it names. Keep the
			// literal exactly as it is, whatever the summary text above says.
			get { return "qrySelectMaxNominalID"; }
		}

		/// <summary>
		/// Selects all the rows in the nominal table
		/// </summary>
		/// <remarks>qrySelectNominalListAll</remarks>
		public static string SelectNominalList
		{
			get { return "qrySelectNominalListAll"; }
		}

		#endregion Queries

		#region Parameters

		/// <summary>
		/// Nominal ID parameter
		/// </summary>
		/// <remarks>pnNominalID</remarks>
		public static string paramNominalID
		{
			get { return "pnNominalID"; }
		}

		/// <summary>
		/// analysisCode 1 parameter
		/// </summary>
		/// <remarks>psAnalCode1</remarks>
		public static string paramAnalysisCode1
		{
			// The parameter is abbreviated to "psAnalCode1", while the column is "AnalysisCode1".
			// The two are not built from each other.
			get { return "psAnalCode1"; }
		}

		/// <summary>
		/// Description parameter
		/// </summary>
		/// <remarks>psDescription</remarks>
		public static string paramDescription
		{
			get { return "psDescription"; }
		}

		/// <summary>
		/// In use parameter
		/// </summary>
		/// <remarks>pboolInUse</remarks>
		public static string paramInUse
		{
			// This flag takes the longer "pbool" prefix, unlike paramTransAP, which uses "pb".
			get { return "pboolInUse"; }
		}

		/// <summary>
		/// group parameter
		/// </summary>
		/// <remarks>psGroup</remarks>
		public static string paramGroup
		{
			get { return "psGroup"; }
		}

		/// <summary>
		/// Sub group parameter
		/// </summary>
		/// <remarks>psSubGroup</remarks>
		public static string paramSubGroup
		{
			get { return "psSubGroup"; }
		}

		/// <summary>
		/// Internal code parameter
		/// </summary>
		/// <remarks>pnInternal</remarks>
		public static string paramInternalCode
		{
			get { return "pnInternal"; }
		}

		/// <summary>
		/// Nominal set parameter
		/// </summary>
		/// <remarks>pnNominalSet</remarks>
		public static string paramNominalSet
		{
			get { return "pnNominalSet"; }
		}

		#endregion Parameters
	
	#endregion Nominal members
	
	#region NomLedg members
		
		#region Properties

		/// <summary>
		/// Gets the contact id.
		/// </summary>
		/// <remarks>ContactID</remarks>
		public static string ContactID
		{
			get { return "ContactID"; }
		}

		/// <summary>
		/// Gets the invoice id.
		/// </summary>
		/// <remarks>InvoiceID</remarks>
		public static string InvoiceID
		{
			get { return "InvoiceID"; }
		}

		/// <summary>
		/// Gets the reference.
		/// </summary>
		/// <remarks>Reference</remarks>
		public static string Reference
		{
			get { return "Reference"; }
		}

		/// <summary>
		/// Gets the bank id.
		/// </summary>
		/// <remarks>Bank</remarks>
		public static string BankID
		{
			// The property is BankID but the column is "Bank", and the parameter is "pnBank".
			// Neither string contains "ID".
			get { return "Bank"; }
		}

		/// <summary>
		/// Gets the base value.
		/// </summary>
		/// <remarks>BaseValue</remarks>
		public static string BaseValue
		{
			get { return "BaseValue"; }
		}

		/// <summary>
		/// Gets the curr code.
		/// </summary>
		/// <remarks>CurrCode</remarks>
		public static string CurrCode
		{
			get { return "CurrCode"; }
		}

		/// <summary>
		/// Gets the base discount.
		/// </summary>
		/// <remarks>BaseDiscount</remarks>
		public static string BaseDiscount
		{
			get { return "BaseDiscount"; }
		}

		/// <summary>
		/// Gets the nom ledg no.
		/// </summary>
		/// <remarks>NomLedgNo</remarks>
		public static string NomLedgNo
		{
			get { return "NomLedgNo"; }
		}

		#endregion Properties

		#region Parameters

		/// <summary>
		/// Contact ID parameter
		/// </summary>
		/// <remarks>pnContactID</remarks>
		public static string paramContactID
		{
			get { return "pnContactID"; }
		}

		/// <summary>
		/// Invoice ID parameter
		/// </summary>
		/// <remarks>pnInvoiceID</remarks>
		public static string paramInvoiceID
		{
			get { return "pnInvoiceID"; }
		}

		/// <summary>
		/// Reference parameter
		/// </summary>
		/// <remarks>psReference</remarks>
		public static string paramReference
		{
			get { return "psReference"; }
		}

		/// <summary>
		/// Bank ID parameter
		/// </summary>
		/// <remarks>pnBank</remarks>
		public static string paramBankID
		{
			get { return "pnBank"; }
		}

		/// <summary>
		/// Base value parameter
		/// </summary>
		/// <remarks>pcurBaseValue</remarks>
		public static string paramBaseValue
		{
			get { return "pcurBaseValue"; }
		}

		/// <summary>
		/// Curr code parameter
		/// </summary>
		/// <remarks>psCurrCode</remarks>
		public static string paramCurrCode
		{
			get { return "psCurrCode"; }
		}

		/// <summary>
		/// Base discount parameter
		/// </summary>
		/// <remarks>pcurBaseDiscount</remarks>
		public static string paramBaseDiscount
		{
			get { return "pcurBaseDiscount"; }
		}

		/// <summary>
		/// nom ledg no parameter
		/// </summary>
		/// <remarks>pnNomLedgNo</remarks>
		public static string paramNomLedgNo
		{
			get { return "pnNomLedgNo"; }
		}

		/// <summary>
		/// payment no parameter
		/// </summary>
		/// <remarks>pnPaymentNo</remarks>
		public static string paramPaymentNo
		{
			// No PaymentNo column is declared in this class. Only the parameter name exists here.
			get { return "pnPaymentNo"; }
		}

		#endregion Parameters
	
	#endregion NomLedg members
	
	#region Narrative members
		
		#region Properties

		/// <summary>
		/// Gets the title.
		/// </summary>
		/// <remarks>Title</remarks>
		public static string NarrativeTitle
		{
			// The property name carries a "Narrative" prefix, but the column is plain "Title". Any
			// other table with a Title column resolves to the same string.
			get { return "Title"; }
		}

		/// <summary>
		/// Gets the body.
		/// </summary>
		/// <remarks>Body</remarks>
		public static string NarrativeBody
		{
			// As with NarrativeTitle, the column is plain "Body", and its parameter is "psBody".
			get { return "Body"; }
		}

		#endregion Properties

		#region Queries

		/// <summary>
		/// Saves narrative content to the database
		/// </summary>
		/// <remarks>qryInsertIntoJournalNarrative</remarks>
		public static string SaveJournalNarrative
		{
			// The property reads as "Save", but the query name it returns is an insert,
			// "qryInsertIntoJournalNarrative".
			get { return "qryInsertIntoJournalNarrative"; }
		}

		/// <summary>
		/// Selects a narrative from the JournalNarrative table
		/// </summary>
		/// <remarks>qrySelectJournalNarrative</remarks>
		public static string SelectJournalNarrative
		{
			get { return "qrySelectJournalNarrative"; }
		}

		#endregion Queries

		#region Parameters

		/// <summary>
		/// Title parameter
		/// </summary>
		/// <remarks>psTitle</remarks>
		public static string paramTitle
		{
			get { return "psTitle"; }
		}

		/// <summary>
		/// Content parameter
		/// </summary>
		/// <remarks>psBody</remarks>
		public static string paramBody
		{
			get { return "psBody"; }
		}

		/// <summary>
		/// TimeStamp parameter
		/// </summary>
		/// <remarks>pdtTimeStamp</remarks>
		public static string paramTimeStamp
		{
			get { return "pdtTimeStamp"; }
		}

		/// <summary>
		/// Min date parameter
		/// </summary>
		/// <remarks>pdtMinDate</remarks>
		public static string paramMinDate
		{
			// paramMinDate and paramMaxDate ("pdtMinDate" and "pdtMaxDate") are separate from the
			// "pdtDateStart" and "pdtDateEnd" pair used by the nominal range queries. Bind
			// whichever pair the target query declares.
			get { return "pdtMinDate"; }
		}

		/// <summary>
		/// Max date parameter
		/// </summary>
		/// <remarks>pdtMaxDate</remarks>
		public static string paramMaxDate
		{
			get { return "pdtMaxDate"; }
		}

		#endregion Parameters
	
	#endregion Narrative members
	
	#region NomLedgVAT members
		
		#region Properties

		/// <summary>
		/// Gets the invoice line.
		/// </summary>
		/// <remarks>InvoiceLine</remarks>
		public static string InvoiceLine
		{
			get { return "InvoiceLine"; }
		}

		/// <summary>
		/// Gets the invoice ref.
		/// </summary>
		/// <remarks>InvoiceRef</remarks>
		public static string InvoiceRef
		{
			get { return "InvoiceRef"; }
		}

		/// <summary>
		/// Gets the VAT code.
		/// </summary>
		/// <remarks>VATCode</remarks>
		public static string VATCode
		{
			// The column is "VATCode" in capitals, while the column VatCodeID mixes case. Copy the
			// case as written.
			get { return "VATCode"; }
		}

		/// <summary>
		/// Gets the inv vat.
		/// </summary>
		/// <remarks>InvVat</remarks>
		public static string InvVat
		{
			get { return "InvVat"; }
		}

		/// <summary>
		/// Gets the inv net.
		/// </summary>
		/// <remarks>InvNet</remarks>
		public static string InvNet
		{
			get { return "InvNet"; }
		}

		/// <summary>
		/// Gets the vat paid.
		/// </summary>
		/// <remarks>VATPaid</remarks>
		public static string VATPaid
		{
			get { return "VATPaid"; }
		}

		/// <summary>
		/// Gets the net paid.
		/// </summary>
		/// <remarks>NetPaid</remarks>
		public static string NetPaid
		{
			get { return "NetPaid"; }
		}

		/// <summary>
		/// Gets the vat ledger.
		/// </summary>
		/// <remarks>VatLedger</remarks>
		public static string VatLedger
		{
			get { return "VatLedger"; }
		}

		#endregion Properties

		#region Queries

		
		/// <summary>
		/// Update VAT on EU Purchase Invoices
		/// </summary>
		/// <value>The update EU vat on purchases.</value>
		public static string UpdateEUVatOnPurchases
		{
			// The property says "EUVat" but the query name reads "VATonEU". The words are in a
			// different order, so the literal cannot be derived from the property name.
			get { return "qryUpdateVATonEUPurchases"; }
		}
		
		/// <summary>
		/// Insert Row into VatDraft table
		/// </summary>
		/// <remarks>qryInsertIntoVatDraft</remarks>
		public static string InsertVatDraft
		{
			// The VAT queries come in Draft and Trans pairs with matching suffixes, for example
			// qryInsertIntoVatDraft and qryInsertIntoVatTrans. A new variant on one side usually
			// needs its twin on the other.
			get { return "qryInsertIntoVatDraft"; }
		}

		/// <summary>
		/// Insert Row into VatTrans table
		/// </summary>
		/// <remarks>qryInsertIntoVatTrans</remarks>
		public static string InsertVatTrans
		{
			get { return "qryInsertIntoVatTrans"; }
		}

		/// <summary>
		/// Update Row in VatDraft table 
		/// </summary>
		/// <remarks>qryUpdateVatDraft</remarks>
		public static string UpdateVatDraft
		{
			get { return "qryUpdateVatDraft"; }
		}

		/// <summary>
		/// Update Row in VatTrans table 
		/// </summary>
		/// <remarks>qryUpdateVatTrans</remarks>
		public static string UpdateVatTrans
		{
			get { return "qryUpdateVatTrans"; }
		}

		/// <summary>
		/// Select the VatDraft table
		/// </summary>
		/// <remarks>qrySelectVatDraftAll</remarks>
		public static string SelectVatDraftAll
		{
			get { return "qrySelectVatDraftAll"; }
		}

		/// <summary>
		/// Select the VatTrans table
		/// </summary>
		/// <remarks>qrySelectVatTransAll</remarks>
		public static string SelectVatTransAll
		{
			get { return "qrySelectVatTransAll"; }
		}
		
		/// <summary>
		/// Select the VatDraft table - including 9
		/// </summary>
		/// <value>The select vat draft all including9.</value>
		public static string SelectVatDraftAllIncluding9
		{
			// "Including9" variants exist beside the plain queries, for example
			// qrySelectVatDraftAll and qrySelectVatDraftAllIncluding9. The suffix must be kept
			// when choosing the query name, since the plain and suffixed names are different
			// stored queries.
			get { return "qrySelectVatDraftAllIncluding9"; }
		}

		/// <summary>
		/// Select the VatTrans Table - including 9
		/// </summary>
		/// <value>The select vat trans all including9.</value>
		public static string SelectVatTransAllIncluding9
		{
			// Of the Including9 variants, only this one and SelectVatDraftAllIncluding9 cover the
			// Draft side. Every other Including9 query here reads the VatTrans side only.
			get { return "qrySelectVatTransAllIncluding9"; }
		}
		
		/// <summary>
		/// Selects the VatDraft table using the invoice ID
		/// </summary>
		/// <remarks>qrySelectVatDraftByInvoiceID</remarks>
		public static string SelectVatDraftByInvoiceID
		{
			get { return "qrySelectVatDraftByInvoiceID"; }
		}

		/// <summary>
		/// Selects the VatTrans table using the invoice ID
		/// </summary>
		/// <remarks>qrySelectVatTransByInvoiceID</remarks>
		public static string SelectVatTransByInvoiceID
		{
			get { return "qrySelectVatTransByInvoiceID"; }
		}
		
		/// <summary>
		/// Select the Vat Trans Table (UC)
		/// </summary>
		/// <value>The select vat trans UC.</value>
		public static string SelectVatTransUC
		{
			// This returns "qrySelectVatTransUC". The "UC" suffix is part of the stored query name
			// as given.
			get { return "qrySelectVatTransUC"; }
		}

		/// <summary>
		/// Selects the VatDraft table using the ledger ID
		/// </summary>
		/// <remarks>qrySelectVatDraftByLedger</remarks>
		public static string SelectVatDraftByLedger
		{
			get { return "qrySelectVatDraftByLedger"; }
		}

		/// <summary>
		/// Selects the VatTrans table using the ledger ID
		/// </summary>
		/// <remarks>qrySelectVatTransByLedger</remarks>
		public static string SelectVatTransByLedger
		{
			get { return "qrySelectVatTransByLedger"; }
		}
		
		/// <summary>
		/// Selects the VatTrans table using a date range
		/// </summary>
		/// <remarks>qrySelectVatTransByDateRange</remarks>
		public static string SelectVatTransByDateRange
		{
			get { return "qrySelectVatTransByDateRange"; }
		}
		
		/// <summary>
		/// Selects the VatTrans table using a period range
		/// </summary>
		/// <remarks>qrySelectVATTransByPeriodRange</remarks>
		public static string SelectVatTransByPeriodRange
		{
			// This query name spells "VATTrans" in capitals, while the date-range twin spells
			// "VatTrans". Keep each literal exactly as written.
			get { return "qrySelectVATTransByPeriodRange"; }
		}
		
		/// <summary>
		/// Selects the VatTrans Table using a date range - including 9
		/// </summary>
		/// <value>The select vat trans by date range including9.</value>
		public static string SelectVatTransByDateRangeIncluding9
		{
			get { return "qrySelectVatTransByDateRangeIncluding9"; }
		}

		/// <summary>
		/// Selects the VatTrans Table using a period range - including 9
		/// </summary>
		/// <value>The select vat trans by period range including9.</value>
		public static string SelectVatTransByPeriodRangeIncluding9
		{
			// This name also uses "VATTrans", while SelectVatTransByDateRangeIncluding9 uses
			// "VatTrans".
			get { return "qrySelectVATTransByPeriodRangeIncluding9"; }
		}

		/// <summary>
		/// Selects the VatDraft table using a date range
		/// </summary>
		/// <remarks>qrySelectVatDraftByDateRange</remarks>
		public static string SelectVatDraftByDateRange
		{
			get { return "qrySelectVatDraftByDateRange"; }
		}

		/// <summary>
		/// Selects the VatDraft table using a period range
		/// </summary>
		/// <remarks>qrySelectVatDraftByPeriodRange</remarks>
		public static string SelectVatDraftByPeriodRange
		{
			get { return "qrySelectVatDraftByPeriodRange"; }
		}

		/// <summary>
		/// Selects the VatDraft Table using a period 
		/// </summary>
		/// <value>The select vat draft by period.</value>
		public static string SelectVatDraftByPeriod
		{
			get { return "qrySelectVatDraftByPeriod"; }
		}

		/// <summary>
		/// Selects the VatTrans Table using a period 
		/// </summary>
		/// <value>The select vat trans by period.</value>
		public static string SelectVatTransByPeriod
		{
			get { return "qrySelectVatTransByPeriod"; }
		}
		
		/// <summary>
		/// Selects the VatTrans Table using a period - including 9
		/// </summary>
		/// <value>The select vat trans by period including9.</value>
		public static string SelectVatTransByPeriodIncluding9
		{
			get { return "qrySelectVatTransByPeriodIncluding9"; }
		}
		
		/// <summary>
		/// Select the VAT101 Data for reports
		/// </summary>
		/// <remarks>qrySelectVat101Report</remarks>
		public static string SelectVat101Report
		{
			// The VAT101 report queries come in three forms: all rows, a period range, and a date
			// range. Each form exists for both the posted and the draft data.
			get { return "qrySelectVat101Report"; }
		}

		/// <summary>
		/// Select the VAT101 Data for reports using a Period Range
		/// </summary>
		/// <remarks>qrySelectVat101ReportByPeriodRange</remarks>
		public static string SelectVat101ReportByPeriod
		{
			// The property name ends in "ByPeriod" but the query is "ByPeriodRange". Callers need
			// both range parameters, not a single period.
			get { return "qrySelectVat101ReportByPeriodRange"; }
		}

		/// <summary>
		/// Select the VAT101 Data for reports using a Date Range
		/// </summary>
		/// <remarks>qrySelectVat101ReportByDateRange</remarks>
		public static string SelectVat101ReportByDate
		{
			// The property name ends in "ByDate" but the query is "ByDateRange".
			get { return "qrySelectVat101ReportByDateRange"; }
		}
		
		/// <summary>
		/// Select the VAT101 Draft Data for reports
		/// </summary>
		/// <remarks>qrySelectVat101DraftReport</remarks>
		public static string SelectVat101ReportDraft
		{
			// In the draft report names, "Draft" sits before "Report" in the query text but at the
			// end of the property name.
			get { return "qrySelectVat101DraftReport"; }
		}

		/// <summary>
		/// Select the VAT101 Draft Data for reports using a Period Range
		/// </summary>
		/// <remarks>qrySelectVat101DraftReportByPeriodRange</remarks>
		public static string SelectVat101ReportByPeriodDraft
		{
			get { return "qrySelectVat101DraftReportByPeriodRange"; }
		}

		/// <summary>
		/// Select the VAT101 Draft Data for reports using a Date Range
		/// </summary>
		/// <remarks>qrySelectVat101DraftReportByDateRange</remarks>
		public static string SelectVat101ReportByDateDraft
		{
			get { return "qrySelectVat101DraftReportByDateRange"; }
		}

		#endregion Queries

		#region Parameters

		/// <summary>
		/// Invoice line parameter
		/// </summary>
		/// <remarks>pnInvoiceLine</remarks>
		public static string paramInvoiceLine
		{
			get { return "pnInvoiceLine"; }
		}

		/// <summary>
		/// Invoice ref parameter
		/// </summary>
		/// <remarks>pnInvoiceRef</remarks>
		public static string paramInvoiceRef
		{
			// The "pn" prefix marks this invoice reference parameter as numeric, while ledger
			// references such as "psLedgerRef" take the text prefix.
			get { return "pnInvoiceRef"; }
		}

		/// <summary>
		/// VAT code parameter
		/// </summary>
		/// <remarks>pnVATCode</remarks>
		public static string paramVATCode
		{
			// This returns the same "pnVATCode" text as ParamVATCode in the nominal ledger
			// section.
			get { return "pnVATCode"; }
		}

		/// <summary>
		/// Inv vat parameter
		/// </summary>
		/// <remarks>pcurInvVat</remarks>
		public static string paramInvVat
		{
			get { return "pcurInvVat"; }
		}

		/// <summary>
		/// Inv net parameter
		/// </summary>
		/// <remarks>pcurInvNet</remarks>
		public static string paramInvNet
		{
			get { return "pcurInvNet"; }
		}

		/// <summary>
		/// VAT paid parameter
		/// </summary>
		/// <remarks>pcurVATPaid</remarks>
		public static string paramVATPaid
		{
			get { return "pcurVATPaid"; }
		}

		/// <summary>
		/// Net paid parameter
		/// </summary>
		/// <remarks>pcurNetPaid</remarks>
		public static string paramNetPaid
		{
			get { return "pcurNetPaid"; }
		}

		/// <summary>
		/// Vat ledger parameter
		/// </summary>
		/// <remarks>pnVatLedger</remarks>
		public static string paramVatLedger
		{
			get { return "pnVatLedger"; }
		}

		/// <summary>
		/// Gets the param ind code ID.
		/// </summary>
		/// <value>The param ind code ID.</value>
		/// <remarks>pnIndCodeID</remarks>
		public static string paramIndCodeID
		{
			// The parameter "pnIndCodeID" has no matching column property in this class.
			get { return "pnIndCodeID"; }
		}

		#endregion Parameters
	
	#endregion NomLedgVAT members
	
	#region TrialBalance members

		#region Queries
	
		/// <summary>
		/// Select the Trial Balance
		/// </summary>
		/// <remarks>qrySelectTrialBalance</remarks>
		public static string SelectTrialBalance
		{
			// The trial balance section has query names only. Its parameters and columns come from
			// the other sections.
			get { return "qrySelectTrialBalance";	}
		}

		/// <summary>
		/// Select the Trial Balance by Date Range
		/// </summary>
		/// <remarks>qrySelectTrialBalanceByDateRange</remarks>
		public static string SelectTrialBalanceByDateRange
		{
			// The trial balance queries follow the same date-range and period-range split as the
			// nominal ledger and VAT queries.
			get { return "qrySelectTrialBalanceByDateRange";	}
		}

		/// <summary>
		/// Select the Trial Balance by Period Range
		/// </summary>
		/// <remarks>qrySelectTrialBalanceByPeriodRange</remarks>
		public static string SelectTrialBalanceByPeriodRange
		{
			get { return "qrySelectTrialBalanceByPeriodRange";	}
		}
		#endregion Queries
	
	#endregion TrialBalance members
	
	}
}
