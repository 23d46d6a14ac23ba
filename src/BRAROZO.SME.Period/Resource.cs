/*
 * Supplies fixed strings through static read-only properties: plain field names such as BalM1 or
 * PeriodStartDate, parameter names beginning with "p", and query names beginning with "qry". Each
 * getter returns the same literal on every call and holds no state, so the values can be read in
 * any order without creating an instance. Renaming a property only affects callers at compile
 * time. Changing a returned literal changes the name used at run time.
 */
namespace BRAROZO.SME.Period
{
	/// <summary>
	/// Internal (to component) resource class containing string constants used in the Period Component.
	/// </summary>
	internal class Resource
	{
		/// <summary>
		/// Every member is static, so an instance made through this constructor exposes nothing
		/// beyond what the type itself already offers.
		/// </summary>
		public Resource()
		{
		}

		/// <summary>
		/// Plain names with no prefix; the matching parameter names below add "pcur" to the same
		/// stem, so BalM1 becomes "pcurBalM1" and TOLY becomes "pcurTOLY".
		/// </summary>
		public static string BalM1
		{
			get { return "BalM1"; }
		}
		public static string BalM2
		{
			get { return "BalM2"; }
		}
		public static string BalM3
		{
			get { return "BalM3"; }
		}
		public static string TOYTD
		{
			get { return "TOYTD"; }
		}
		public static string TOLY
		{
			get { return "TOLY"; }
		}
		public static string ContactID
		{
			get { return "ContactID"; }
		}

		/// <summary>
		/// paramBalTM and paramTOTM have no plain counterpart here, unlike BalM1 to BalM3, TOYTD
		/// and TOLY.
		/// </summary>
		public static string paramBalTM
		{
			get { return "pcurBalTM"; }
		}

		public static string paramBalM1
		{
			get { return "pcurBalM1"; }
		}

		public static string paramBalM2
		{
			get { return "pcurBalM2"; }
		}
		
		public static string paramBalM3
		{
			get { return "pcurBalM3"; }
		}
		
		public static string paramTOTM
		{
			get { return "pcurTOTM"; }
		}
		
		public static string paramTOYTD
		{
			get { return "pcurTOYTD"; }
		}
		
		public static string paramTOLY
		{
			get { return "pcurTOLY"; }
		}
		
		public static string paramContactID
		{
			get {return "pnContactID";}
		}

		public static string PeriodNo
		{
			get { return "PeriodNo"; }
		}

		public static string PeriodYearID
		{
			get { return "PeriodYearID"; }
		}

		public static string PeriodStartDate
		{
			get { return "PeriodStartDate"; }
		}

		public static string PeriodEndDate
		{
			get { return "PeriodEndDate"; }
		}

		public static string SalesPeriodEnd
		{
			get { return "SalesPeriodEnd"; }
		}

		public static string PurchasePeriodEnd
		{
			get { return "PurchasePeriodEnd"; }
		}	
		
		public static string NominalPeriodEnd
		{
			get { return "NominalPeriodEnd"; }
		}		
		
		public static string StockPeriodEnd
		{
			get { return "StockPeriodEnd"; }
		}		

		public static string YearEndDate
		{
			get { return "YearEndDate"; }
		}

		/// <summary>
		/// The property name differs from the literal it returns,
		/// "qrySelectClosingYearPeriodCount", so search by the literal when tracing where this
		/// query name is used.
		/// </summary>
		public static string ClosingYearPeriodFrequency
		{
			get { return "qrySelectClosingYearPeriodCount"; }
		}

		public static string CurrentPeriodID
		{
			get { return "qrySelectCurrentPeriodID"; }
		}

		public static string YearEndPeriodID
		{
			get { return "qrySelectYearEndPeriodID"; }
		}
		public static string GetSalesPeriodToEnd
		{
			get { return "qrySelectSalesPeriodIDToEnd"; }
		}
		public static string GetPurchasePeriodToEnd
		{
			get { return "qrySelectPurchasePeriodIDToEnd"; }
		}
		public static string GetNominalPeriodToEnd
		{
			get { return "qrySelectNominalPeriodIDToEnd"; }
		}
		public static string GetStockPeriodToEnd
		{
			get { return "qrySelectStockPeriodIDToEnd"; }
		}
		public static string GetPeriodByDate
		{
			get { return "qrySelectPeriodByDate"; }
		}
		public static string InsertPeriod
		{
			get { return "qryInsertPeriod"; }
		}

		public static string UpdatePeriod
		{
			get { return "qryUpdatePeriod"; }
		}

		public static string SelectMaxPeriod
		{
			get { return "qrySelectMaxPeriodNo"; }
		}

		public static string MaxPeriodNo
		{
			get { return "MaxPeriodNo"; }
		}

		/// <summary>
		/// SelectPeriodByID and SelectPeriodsByID return the identical literal
		/// "qrySelectPeriodByID"; editing one leaves the other still returning the old name.
		/// </summary>
		public static string SelectPeriodByID
		{
			get { return "qrySelectPeriodByID"; }
		}

		public static string SelectPeriodByYearID
		{
			get { return "qrySelectPeriodByYearID"; }
		}
		public static string SelectPeriodByEndDate
		{
			get { return "qrySelectPeriodByEndDate"; }
		}
		public static string SelectPeriodsAll
		{
			get { return "qrySelectPeriodsAll"; }
		}
		public static string SelectPeriodsByID
		{
			get { return "qrySelectPeriodByID"; }
		}

		public static string DeletePeriod
		{
			get { return "qryDeletePeriod"; }
		}	
		
		public static string SelectYearEndDates
		{
			get { return "qrySelectYearEnds"; }
		}

		public static string UpdateLedgerPeriods
		{
			get { return "qryUpdatePeriodLedger"; }
		}

		public static string UpdateInvoicePeriods
		{
			get { return "qryUpdatePeriodInvoice"; }
		}

		/// <summary>
		/// Each value here starts with "p", then a short lowercase prefix, then the stem, for
		/// example "pnPeriodNo" for paramPeriodNo. Keep a value unchanged unless every place that
		/// uses that name changes with it.
		/// </summary>
		public static string paramPeriodNo
		{
			get { return "pnPeriodNo"; }
		}
		
		public static string paramPeriodYearID
		{
			get { return "pnPeriodYearID"; }
		}
		
		public static string paramPeriodID
		{
			get { return "pnPeriodID"; }
		}
		
		public static string paramVATPeriodDefaultDate
		{
			get { return "pdtDefaultDate";}
		}
		/// <summary>
		/// paramVATPeriodEndDate and paramPeriodEndDate both return "pdtPeriodEndDate", so the two
		/// properties give the same value.
		/// </summary>
		public static string paramVATPeriodEndDate
		{
			get { return "pdtPeriodEndDate";}
		}

		public static string paramDate
		{
			get { return "pdtDate";}
		}

		public static string paramPeriodStartDate
		{
			get { return "pdtPeriodStartDate"; }
		}
		
		public static string paramPeriodEndDate
		{
			get { return "pdtPeriodEndDate"; }
		}
		
		public static string paramSalesPeriodEnd
		{
			get { return "pbSalesPeriodEnd"; }
		}

		public static string paramPurchasePeriodEnd
		{
			get { return "pbPurchasePeriodEnd"; }
		}	
		
		public static string paramNominalPeriodEnd
		{
			get { return "pbNominalPeriodEnd"; }
		}		
		
		public static string paramStockPeriodEnd
		{
			get { return "pbStockPeriodEnd"; }
		}		

		/// <summary>
		/// Unlike the other flag names, which start with "pb", this one starts with "pbool" and
		/// uses the shortened stem "YrEnd".
		/// </summary>
		public static string paramYearEnd
		{
			get { return "pboolYrEnd"; }
		}

		public static string PeriodID
		{
			get { return "PeriodID";}
		}


		public static string UpdateBalancesAgedBals
		{
			get { return "qryUpdateBalancesAgedBals";}
		}
		public static string SelectCustomerBalancesAgedByPeriodID
		{
			get { return "qrySelectCustomerBalancesAgedByPeriodID";}
		}
		public static string SelectSupplierBalancesAgedByPeriodID
		{
			get { return "qrySelectSupplierBalancesAgedByPeriodID";}
		}

		/// <summary>
		/// EndSalesPeriod through EndVATPeriodDraft return "qryUpdate..." names rather than
		/// "qryEnd...", so the property names and their literals do not share a stem.
		/// </summary>
		public static string EndSalesPeriod
		{
			get { return "qryUpdateSalesPeriodEnd"; }
		}

		public static string EndPurchasePeriod
		{
			get { return "qryUpdatePurchasePeriodEnd"; }
		}

		public static string EndNominalPeriod
		{
			get { return "qryUpdateNominalPeriodEnd"; }
		}

		public static string EndStockPeriod
		{
			get { return "qryUpdateStockPeriodEnd"; }
		}

		public static string EndVATPeriod
		{
			get { return "qryUpdateVATPeriodEnd"; }
		}

		public static string EndVATPeriodDraft
		{
			get { return "qryUpdateVATDraftPeriodEnd"; }
		}

		/// <summary>
		/// paramStartDate and paramEndDate share the "pdt" prefix with paramPeriodStartDate and
		/// paramPeriodEndDate but use different stems, so they are separate names.
		/// </summary>
		public static string paramStartDate
		{
			get {return "pdtStartDate";}
		}
		public static string paramEndDate
		{
			get {return "pdtEndDate";}
		}

		public static string VATPeriodEndDate
		{
			get {return "VATPeriodEndDate";}
		}
		
		/// <summary>
		/// New names can be appended as further static getters of the same form without affecting
		/// any existing one.
		/// </summary>
		public static string SelectVATPeriodsAll
		{
			get {return "qrySelectVATPeriodsAll";}
		}

	}
}
