/*
 * Loads the nominal accounts that are flagged as control accounts and exposes each one through its
 * own property. The constructor first creates an empty cNominalAccount for every slot. Then, given
 * a non-empty connection string, it reads qrySelectControlAccountsFromNominalList and routes each
 * row by its ControlAccount number to the matching slot. There SetControlAccount copies the row's
 * columns into that account. The three group and sub-group strings are not loaded here; they start
 * empty and change only through their setters.
 */
using System.Data;
using System.Data.OleDb;
using BRAROZO.SME.Codes;
using BRAROZO.Core.DataAccess;

namespace BRAROZO.SME.Financials.BusinessLogic
{
	/// <summary>
	/// Summary description for cControlAccounts.
	/// </summary>
	public class cControlAccounts
	{
#region | Private Data Members |
		/// <summary>
		/// The procedure is called with no parameters, so every row it returns is examined by the
		/// constructor.
		/// </summary>
		const string qrySelectControlsFromNominal = "qrySelectControlAccountsFromNominalList";

		private string		currentAssetsNominalGroup = "";
		private string		bankAccountsNominalSubGroup = "";
		private string		cashInHandNominalSubGroup = "";

		/// <summary>
		/// Each of these accounts is filled in place by the constructor. A slot whose code never
		/// appears in the result keeps the blank account created for it.
		/// </summary>
		private cNominalAccount accountDebtorControl;
		private cNominalAccount accountCreditorControl;

		private cNominalAccount accountDiscountControl;
		private cNominalAccount accountDiscountsRecvd;
		private cNominalAccount accountVatAccount;
		private cNominalAccount accountGoodwillAtCost;
		private cNominalAccount accountGoodwillAquisition;
		private cNominalAccount accountGoodwillDisposal;
		private cNominalAccount accountPrepaidExpenses;
		private cNominalAccount accountCASVAT;
		private cNominalAccount accountCASVATContra;
		private cNominalAccount accountCashInHand;
		private cNominalAccount accountAccruals;
		private cNominalAccount accountPAYECreditor;
		private cNominalAccount accountPayroll;
		private cNominalAccount accountDeferredIncome;
		private cNominalAccount accountExtraordinaryPLItems;
		private cNominalAccount accountStockNormal;
		private cNominalAccount accountConsumableStocks;
		private cNominalAccount accountWorkInProgressTO;

		private cNominalAccount accountProfitLossAccount;
		private cNominalAccount accountCapitalReserveAccount;
		private cNominalAccount accountTradingRevenueAccount;
		private cNominalAccount accountDepreciation;
		private cNominalAccount accountLossGainOnSaleOfAsset;
		private cNominalAccount accountTaxation;
		private cNominalAccount accountDeferredTaxation;
		private cNominalAccount accountDebentureInterest;

		private cNominalAccount accountSalesAccount;
		private cNominalAccount accountPurchaseAccount;

		private cNominalAccount accountContrasSuspenseAccount;

#endregion 

#region | Constructors |

		/// <summary>
		/// connectBroker must not be null, since its Length is read. An empty string skips the
		/// database read and leaves every account blank but non-null.
		/// </summary>
		public cControlAccounts(string connectBroker)
		{
			OleDbDataReader objReader;

			OleDbCommand objCommand = new OleDbCommand();
			objCommand.CommandType = System.Data.CommandType.StoredProcedure;
			objCommand.CommandText = qrySelectControlsFromNominal;

			// All 31 accounts are created before the read, so every property returns an object
			// even when the database has no row for it.
			accountDebtorControl = new cNominalAccount(connectBroker);
			accountCreditorControl = new cNominalAccount(connectBroker);

			accountDiscountControl = new cNominalAccount(connectBroker);
			accountDiscountsRecvd = new cNominalAccount(connectBroker);
			accountVatAccount = new cNominalAccount(connectBroker);
			accountAccruals = new cNominalAccount(connectBroker);
			accountCashInHand = new cNominalAccount(connectBroker);
			accountCASVAT = new cNominalAccount(connectBroker);
			accountCASVATContra = new cNominalAccount(connectBroker);

			accountConsumableStocks = new cNominalAccount(connectBroker);
			accountDebentureInterest = new cNominalAccount(connectBroker);
			accountDeferredIncome = new cNominalAccount(connectBroker);
			accountDeferredTaxation = new cNominalAccount(connectBroker);
			accountDepreciation = new cNominalAccount(connectBroker);
			accountExtraordinaryPLItems = new cNominalAccount(connectBroker);
			accountGoodwillAquisition = new cNominalAccount(connectBroker);
			accountGoodwillAtCost = new cNominalAccount(connectBroker);
			accountGoodwillDisposal = new cNominalAccount(connectBroker);
			accountLossGainOnSaleOfAsset = new cNominalAccount(connectBroker);
			accountPAYECreditor = new cNominalAccount(connectBroker);
			accountPayroll = new cNominalAccount(connectBroker);
			accountPrepaidExpenses = new cNominalAccount(connectBroker);
			accountProfitLossAccount = new cNominalAccount(connectBroker);
			accountCapitalReserveAccount = new cNominalAccount(connectBroker);
			accountStockNormal = new cNominalAccount(connectBroker);
			accountTaxation = new cNominalAccount(connectBroker);
			accountTradingRevenueAccount = new cNominalAccount(connectBroker);
			accountWorkInProgressTO = new cNominalAccount(connectBroker);

			accountSalesAccount = new cNominalAccount(connectBroker);
			accountPurchaseAccount = new cNominalAccount(connectBroker);
			accountContrasSuspenseAccount = new cNominalAccount(connectBroker);

			if (connectBroker.Length > 0)
			{
				objReader = dataLayer.ExecuteOLEReader(connectBroker,objCommand);

				if (objReader != null)
				{
					// Rows are handled in the order the procedure returns them. If two rows carry
					// the same code, the later one overwrites the fields of the same account, so
					// the last row wins.
					while(objReader.Read())
					{
						// The number selects the slot: a row with ControlAccount 6 fills
						// DebtorControlAccount, 12 fills CreditorControlAccount and 8 fills
						// VatNominalAccount. Codes 1 to 31 each have exactly one case, and any
						// other value matches none, so that row is skipped. An empty or
						// non-numeric value makes int.Parse throw out of the constructor.
						switch (int.Parse(objReader["ControlAccount"].ToString()))
						{
							case 13:
								this.SetControlAccount(this.accountAccruals, objReader);
								break;
							case 11:
								this.SetControlAccount(this.accountCashInHand, objReader);
								break;
							case 9:
								this.SetControlAccount(this.accountCASVAT, objReader);
								break;
							case 10:
								this.SetControlAccount(this.accountCASVATContra, objReader);
								break;
							case 18:
								this.SetControlAccount(this.accountConsumableStocks, objReader);
								break;
							case 12:
								this.SetControlAccount(this.accountCreditorControl, objReader);
								break;
							case 26:
								this.SetControlAccount(this.accountDebentureInterest, objReader);
								break;
							case 6:
								this.SetControlAccount(this.accountDebtorControl, objReader);
								break;
							case 15:
								this.SetControlAccount(this.accountDeferredIncome, objReader);
								break;
							case 25:
								this.SetControlAccount(this.accountDeferredTaxation, objReader);
								break;
							case 22:
								this.SetControlAccount(this.accountDepreciation, objReader);
								break;
							case 2:
								this.SetControlAccount(this.accountDiscountControl, objReader);
								break;
							case 1:
								this.SetControlAccount(this.accountDiscountsRecvd, objReader);
								break;
							case 16:
								this.SetControlAccount(this.accountExtraordinaryPLItems, objReader);
								break;
							case 4:
								this.SetControlAccount(this.accountGoodwillAquisition, objReader);
								break;
							case 3:
								this.SetControlAccount(this.accountGoodwillAtCost, objReader);
								break;
							case 5:
								this.SetControlAccount(this.accountGoodwillDisposal, objReader);
								break;
							case 23:
								this.SetControlAccount(this.accountLossGainOnSaleOfAsset, objReader);
								break;
							case 14:
								this.SetControlAccount(this.accountPAYECreditor, objReader);
								break;
							case 31:
								this.SetControlAccount(this.accountPayroll, objReader);
								break;
							case 7:
								this.SetControlAccount(this.accountPrepaidExpenses, objReader);
								break;
							case 20:
								this.SetControlAccount(this.accountProfitLossAccount, objReader);
								break;
							case 30:
								this.SetControlAccount(this.accountCapitalReserveAccount, objReader);
								break;
							case 17:
								this.SetControlAccount(this.accountStockNormal, objReader);
								break;
							case 24:
								this.SetControlAccount(this.accountTaxation, objReader);
								break;
							case 21:
								this.SetControlAccount(this.accountTradingRevenueAccount, objReader);
								break;
							case 8:
								this.SetControlAccount(this.accountVatAccount, objReader);
								break;
							case 19:
								this.SetControlAccount(this.accountWorkInProgressTO, objReader);
								break;
							case 27:
								this.SetControlAccount(this.accountSalesAccount, objReader);
								break;
							case 28:
								this.SetControlAccount(this.accountPurchaseAccount, objReader);
								break;
							case 29:
								this.SetControlAccount(this.accountContrasSuspenseAccount, objReader);
								break;
						}
					}
				}
				if (objReader != null && !objReader.IsClosed) {objReader.Close();}

				objCommand.CommandType = System.Data.CommandType.StoredProcedure;
				if (objReader != null && !objReader.IsClosed) {objReader.Close();}
			}
		}

		/// <summary>
		/// Copies nine columns of the reader's current row into the given account, so the caller
		/// must already have moved the reader onto a row with Read. The integer columns go through
		/// int.Parse, so an empty one throws, and the fields set before it keep their new values.
		/// </summary>
		private void SetControlAccount(cNominalAccount ControlAcc, OleDbDataReader objControl)
		{
			if (objControl != null)
			{
				ControlAcc.AccountID = int.Parse(objControl["NominalID"].ToString());
				ControlAcc.AnalysisCode = objControl["AnalysisCode1"].ToString ();
				ControlAcc.Group = objControl["Group"].ToString ();
				ControlAcc.InternalNo = int.Parse(objControl["Internal"].ToString());
				ControlAcc.Description = objControl["Description"].ToString ();
				ControlAcc.SubGroup = objControl["SubGroup"].ToString ();
				ControlAcc.NominalSet = int.Parse(objControl["NominalSet"].ToString());
				ControlAcc.VATCode = int.Parse(objControl["DefaultVatCode"].ToString());
				// The code is copied as well, so each filled account carries the number that
				// selected its slot.
				ControlAcc.ControlAccount = int.Parse(objControl["ControlAccount"].ToString());
			}
		}
#endregion 

#region | Properties |

		/// <summary>
		/// The account setters replace the object in a slot outright, and nothing checks that the
		/// new account's ControlAccount matches that slot.
		/// </summary>
		public cNominalAccount DebtorControlAccount
		{
			get{return accountDebtorControl;}
			set{accountDebtorControl = value;}
		}

		public cNominalAccount CreditorControlAccount
		{
			get{return accountCreditorControl;}
			set{accountCreditorControl = value;}
		}

		public cNominalAccount DiscountControlAccount
		{
			get{return accountDiscountControl;}
			set{accountDiscountControl = value;}
		}

		public cNominalAccount DiscountReceivedAccount
		{
			get{return accountDiscountsRecvd;}
			set{accountDiscountsRecvd = value;}
		}

		public cNominalAccount VatNominalAccount
		{
			get{return accountVatAccount;}
			set{accountVatAccount = value;}
		}

		/// <summary>
		/// GoodwillAtCost, GoodwillAquisition and GoodwillDisposal are filled from codes 3, 4 and
		/// 5.
		/// </summary>
		public cNominalAccount GoodwillAtCost
		{
			get{return accountGoodwillAtCost;}
			set{accountGoodwillAtCost = value;}
		}

		public cNominalAccount GoodwillAquisition
		{
			get{return accountGoodwillAquisition;}
			set{accountGoodwillAquisition = value;}
		}

		public cNominalAccount GoodwillDisposal
		{
			get{return accountGoodwillDisposal;}
			set{accountGoodwillDisposal = value;}
		}

		public cNominalAccount PrepaidExpenses
		{
			get{return accountPrepaidExpenses;}
			set{accountPrepaidExpenses = value;}
		}

		/// <summary>
		/// Filled from code 9; CASVATContra below is filled from code 10.
		/// </summary>
		public cNominalAccount CASVAT
		{
			get{return accountCASVAT;}
			set{accountCASVAT = value;}
		}

		public cNominalAccount CASVATContra
		{
			get{return accountCASVATContra;}
			set{accountCASVATContra = value;}
		}

		public cNominalAccount CashInHand
		{
			get{return  accountCashInHand;}
			set{accountCashInHand = value;}
		}

		public cNominalAccount Accruals
		{
			get{return accountAccruals;}
			set{accountAccruals = value;}
		}

		public cNominalAccount PAYECreditor
		{
			get{return accountPAYECreditor;}
			set{accountPAYECreditor = value;}
		}

		public cNominalAccount Payroll
		{
			get{return accountPayroll;}
			set{accountPayroll = value;}
		}

		public cNominalAccount DeferredIncome
		{
			get{return accountDeferredIncome;}
			set{accountDeferredIncome = value;}
		}

		public cNominalAccount ExtraordinaryPLItems
		{
			get{return accountExtraordinaryPLItems;}
			set{accountExtraordinaryPLItems = value;}
		}

		public cNominalAccount StockNormal
		{
			get{return accountStockNormal;}
			set{accountStockNormal = value;}
		}

		public cNominalAccount ConsumableStocks
		{
			get{return accountConsumableStocks;}
			set{accountConsumableStocks = value;}
		}

		public cNominalAccount WorkInProgressTO
		{
			get{return accountWorkInProgressTO;}
			set{accountWorkInProgressTO = value;}
		}

		/// <summary>
		/// ProfitLossAccount comes from code 20 and CapitalReserveAccount from code 30, so the
		/// codes do not follow the order of the properties.
		/// </summary>
		public cNominalAccount ProfitLossAccount
		{
			get{return accountProfitLossAccount;}
			set{accountProfitLossAccount = value;}
		}

		public cNominalAccount CapitalReserveAccount
		{
			get{return accountCapitalReserveAccount;}
			set{accountCapitalReserveAccount = value;}
		}

		public cNominalAccount TradingRevenueAccount
		{
			get{return accountTradingRevenueAccount;}
			set{accountTradingRevenueAccount = value;}
		}

		public cNominalAccount Depreciation
		{
			get{return accountDepreciation;}
			set{accountDepreciation = value;}
		}

		public cNominalAccount LossGainOnSaleOfAsset
		{
			get{return accountLossGainOnSaleOfAsset;}
			set{accountLossGainOnSaleOfAsset = value;}
		}

		public cNominalAccount Taxation
		{
			get{return accountTaxation;}
			set{accountTaxation = value;}
		}

		public cNominalAccount DeferredTaxation
		{
			get{return accountDeferredTaxation;}
			set{accountDeferredTaxation = value;}
		}

		public cNominalAccount DebentureInterest
		{
			get{return accountDebentureInterest;}
			set{accountDebentureInterest = value;}
		}

		/// <summary>
		/// The sales, purchase and contras suspense accounts come from codes 27, 28 and 29.
		/// </summary>
		public cNominalAccount SalesNominalAccount
		{
			get{return accountSalesAccount;}
			set{accountSalesAccount = value;}
		}
		public cNominalAccount PurchaseNominalAccount
		{
			get{return accountPurchaseAccount;}
			set{accountPurchaseAccount = value;}
		}

		public cNominalAccount ContrasSuspenseAccount
		{
			get{return accountContrasSuspenseAccount;	}
			set{accountContrasSuspenseAccount = value;	}
		}


		/// <summary>
		/// This class never reads these strings from the database; each stays an empty string until
		/// a caller sets it.
		/// </summary>
		public string CurrentAssetsGroup
		{
			get{return currentAssetsNominalGroup;}
			set{currentAssetsNominalGroup = value;}
		}

		public string BankAccountsSubGroup
		{
			get{return bankAccountsNominalSubGroup;}
			set{bankAccountsNominalSubGroup = value;}
		}

		public string CashInHandSubGroup
		{
			get{return cashInHandNominalSubGroup;}
			set{cashInHandNominalSubGroup = value;}
		}

#endregion 
	
	}
}
