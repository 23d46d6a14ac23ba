/*
 * Builds cSupplier objects and fills them from values already read. Every constructor hands its
 * arguments to the base and then calls Initialise. The two constructors that take a connect string
 * together with a connection and transaction set those two through properties after Initialise,
 * not through the base. Populate then copies the category, VAT, currency, credit, nominal and
 * balance values into the supplier's fields.
 */
using System;
using System.Data.OleDb;

using BRAROZO.SME.Codes;


namespace BRAROZO.SME.Contact
{
	public partial class cSupplier
	{
		#region Constructors
		public cSupplier() : base()
		{
			Initialise();
		}

		public cSupplier(string connectBroker) : base(connectBroker)
		{
			Initialise();
		}

		public cSupplier(string connectBroker, ExceptionEnqueued target) : base(connectBroker, target)
		{
			Initialise();
		}

		public cSupplier(OleDbConnection oleConnection, OleDbTransaction oleTransaction, ExceptionEnqueued target) : base(oleConnection, oleTransaction, target)
		{
			Initialise();
		}

		public cSupplier(string connectBroker, OleDbConnection oleConnection, OleDbTransaction oleTransaction) : base(connectBroker)
		{
			Initialise();
			// The connection and transaction are set through the OleConnection and OleTransaction
			// properties only after Initialise has run, while the base receives just the connect
			// string.
			OleConnection = oleConnection;
			OleTransaction = oleTransaction;
		}

		public cSupplier(string connectBroker, OleDbConnection oleConnection, OleDbTransaction oleTransaction, ExceptionEnqueued target) : base(connectBroker, target)
		{
			Initialise();
			OleConnection = oleConnection;
			OleTransaction = oleTransaction;
		}
		#endregion Constructors

		/// <summary>
		/// Sets the business rules and balances read by cSupplierList; the supplier flag itself is
		/// not kept, as a supplier is always saved as one.
		/// </summary>
		public void Populate(	string psCat1,
								string psCat2,
								string psVATNo,
								string psECCode,
								string psCurrCode,
								double pdPurchCreditLimit,
								double pdSalesCreditLimit,
								DateTime pdtLastInv,
								int pnNominalID,
								double pdBalTM,
								double pdBalM1,
								double pdBalM2,
								double pdBalM3,
								double pdBalNow,
								double pdToYTD,
								double pdToLY,
								double pdToAT,
								double pdToTM,
								double pdToEE,
								string psPSDisc,
								double pdUnallocated,
								string psReportingCurrCode,
								bool pbCustomer,
								bool pbSupplier,
								bool pbBank)
		{
			// Fields are set in order, so if one assignment throws, those above it keep their new
			// values and the rest keep their old ones.
			try
			{
				objCat1.Code = psCat1;
				objCat2.Code = psCat2;
				sVatNo = psVATNo;
				objECCode.Code = psECCode;
				currCode.CurrencyCode = psCurrCode;
				dPurchCreditLimit = pdPurchCreditLimit;
				dSalesCreditLimit = pdSalesCreditLimit;
				dtLastInv = pdtLastInv;
				nominalAccount.AccountID = pnNominalID;
				reportingCurrCode.CurrencyCode = psReportingCurrCode;
				objPSDisc.Code = psPSDisc;
				bCustomer = pbCustomer;
				bBank = pbBank;
				dBalTM = pdBalTM;
				dBalM1 = pdBalM1;
				dBalM2 = pdBalM2;
				dBalM3 = pdBalM3;
				dBalNow = pdBalNow;
				dToYTD = pdToYTD;
				dToLY = pdToLY;
				dToAT = pdToAT;
				dToTM = pdToTM;
				dToEE = pdToEE;
				dUnallocated = pdUnallocated;
			}
			catch (Exception e)
			{
				// Stamps the exception source with the current date, time and method name, then
				// passes it to AddMessage instead of rethrowing.
				e.Source = DateTime.Now.ToShortDateString()+" "+DateTime.Now.ToShortTimeString() +" : BRAROZO.SME.Contact.cSupplier.Populate()";
				AddMessage(e);
			}
		}
	}
}
