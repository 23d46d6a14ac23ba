/*
 * Handles company-level work for the application engine: it stores session settings in the company
 * database, creates and registers a new company database with its periods and chart of accounts,
 * migrates and reads older databases, and posts nominal transfers and supplier payments. Settings
 * and registration share engine fields such as the VAT flags, currencies, chart type and company
 * identifier, which RegisterCurrentCompany fills and SaveSettings writes out. Postings take
 * transaction numbers from the shared objLookupCodes.Counters. They report failures by adding the
 * exception to exQueue. NewCompany and GetV1Info let exceptions reach the caller instead.
 * RegisterCurrentCompany finds the data file by splitting the company's ConnectionBroker, a string
 * of the form NewCompany builds.
 */
using System;
using System.Data.OleDb;
using System.Windows.Forms;
using System.Data;
using System.IO;
using System.Security;
using System.Reflection;
using System.Collections.Specialized;

using BRAROZO.SME;
using BRAROZO.SME.Codes;
using BRAROZO.SME.Contact;
using BRAROZO.SME.ClientSynch;
using BRAROZO.SME.Invoice;
using BRAROZO.SME.Ledger;
using BRAROZO.SME.Period;
using BRAROZO.SME.Stock;
using BRAROZO.SME.Functions;
using BRAROZO.SME.Licensing;
using BRAROZO.SME.Financials.Win.Events;
using BRAROZO.Core.DataAccess;
using BRAROZO.Core.DataAccess.DataMigration;

namespace BRAROZO.SME.Financials.BusinessLogic
{
	using ChartTypes = ChartType;
	using NominalFormats = NominalFormat;

	public partial class appEngine
	{
		/// <summary>
		/// Writes the engine's settings to the session-data row. A select query first shows whether
		/// a row exists, and then either the insert or the update stored query runs with the same
		/// parameters. OleDb binds parameters by position, not by name, so the order of the Add
		/// calls must match the order the stored query declares. psVersion is added only for the
		/// insert, in the middle of the list, so the insert query must expect it at that point.
		/// </summary>
		public void SaveSettings(string connectString)
		{
			bool flag = false;
			OleDbDataReader dr;
			OleDbCommand cmd = new OleDbCommand();
			cmd.CommandType = CommandType.StoredProcedure;
			cmd.CommandText = "qrySelectSessionData";

			dr = dataLayer.ExecuteOLEReader(connectString, cmd);

			// flag becomes true when the select returns at least one row. A null reader is treated
			// the same as no row, which leads to the insert query.
			if (dr != null && dr.Read())
				flag = true;

			if (dr != null)
			{
				if (!dr.IsClosed)
					dr.Close();
			}

			OleDbCommand cmd2 = new OleDbCommand();
			cmd2.CommandType = CommandType.StoredProcedure;

			if (!flag)
				cmd2.CommandText = "qryInsertIntoSessionData";
			else
				cmd2.CommandText = "qryUpdateSessionData";

			// An unset nominal password is stored as an empty string. The field itself is changed,
			// so later reads of nominalPassword see "" rather than null.
			if (this.nominalPassword == null)
				this.nominalPassword = "";

			// Booleans are sent as Int16 values: Convert.ToInt16 turns true into 1 and false into
			// 0.
			cmd2.Parameters.Add("pbCashVat", Convert.ToInt16(this.cashAccounting));
			cmd2.Parameters.Add("pbStandardVat", Convert.ToInt16(this.standardVatAccounting));
			cmd2.Parameters.Add("pbNonVatRegistered", Convert.ToInt16(this.nonVatRegistered));
			cmd2.Parameters.Add("pbDraftVat", Convert.ToInt16(this.draftVAT));
			cmd2.Parameters.Add("psNominalPwd", this.nominalPassword);
			cmd2.Parameters.Add("psDBPwd", this.databasePassword);
			cmd2.Parameters.Add("pnNominalFormat", this.nominalFormat);
			cmd2.Parameters.Add("psVATNumber", this.VATNumber);
			cmd2.Parameters.Add("psEECCode", this.eecCode.Code);
			cmd2.Parameters.Add("pbdbLocked", Convert.ToInt16(this.dbLocked));
			cmd2.Parameters.Add("pnDataNo", this.DataNo);
			// Time and RunDate are sent as long date strings in the current culture's format, so
			// only the date part is passed.
			cmd2.Parameters.Add("pdtTime", this.Time.ToLongDateString());
			cmd2.Parameters.Add("psUserID", this.UserID);
			cmd2.Parameters.Add("psNetworkID", this.NetworkID);
			cmd2.Parameters.Add("psrepCurrCode", this.repCurrCode.CurrencyCode);
			cmd2.Parameters.Add("pstransCurrCode", this.transCurrCode.CurrencyCode);
			cmd2.Parameters.Add("psCompanyGuid", this.CompanyGuid);
			cmd2.Parameters.Add("pnChartType", this.chartType);
			cmd2.Parameters.Add("pbNomPasswordEntered", this.nominalPasswordFlag);
			cmd2.Parameters.Add("pdtRunDate", this.RunDate.ToLongDateString());

			// The footer and the three reminder messages are sent as an empty string when unset,
			// so these five parameters never receive null.
			if (this.invoiceFooter == null)
				cmd2.Parameters.Add("psInvoiceFooter", "");
			else
				cmd2.Parameters.Add("psInvoiceFooter", this.invoiceFooter);

			if (this.statementNarrative == null)
				cmd2.Parameters.Add("psStatementNarrative", "");
			else
				cmd2.Parameters.Add("psStatementNarrative", this.statementNarrative);

			if (this.oneMonthMessage == null)
				cmd2.Parameters.Add("psOneMonthMessage", "");
			else
				cmd2.Parameters.Add("psOneMonthMessage", this.oneMonthMessage);

			if (this.twoMonthMessage == null)
				cmd2.Parameters.Add("psTwoMonthMessage", "");
			else
				cmd2.Parameters.Add("psTwoMonthMessage", this.twoMonthMessage);

			if (this.threeMonthMessage == null)
				cmd2.Parameters.Add("psThreeMonthMessage", "");
			else
				cmd2.Parameters.Add("psThreeMonthMessage", this.threeMonthMessage);

			cmd2.Parameters.Add("pnNoCopies", this.NoCopiesInvoice);
			cmd2.Parameters.Add("pbPrintInvBatches", Convert.ToInt16(this.PrintInvoicesBatch));
			cmd2.Parameters.Add("pbAutoDecrementStockLevels", Convert.ToInt16(this.DecrementStockLevels));
			cmd2.Parameters.Add("pbCheckStockLevels", Convert.ToInt16(this.CheckStockLevels));
			cmd2.Parameters.Add("pbPrePrintedInvoices", Convert.ToInt16(this.PrePrintedInvoices));
			cmd2.Parameters.Add("pbCompanyLogoInv", Convert.ToInt16(this.CompanyLogoInv));
			cmd2.Parameters.Add("pbOpeningBalancesMode", Convert.ToInt16(this.OpeningBalancesMode));
			cmd2.Parameters.Add("pbPrePrintedStatements", Convert.ToInt16(this.PrePrintedStatements));
			cmd2.Parameters.Add("pbCompanyLogoStatements", Convert.ToInt16(this.CompanyLogoStatements));
			cmd2.Parameters.Add("pdblInvoiceMarginLeft", this.InvoiceMarginLeft);
			cmd2.Parameters.Add("pdblInvoiceMarginTop", this.InvoiceMarginTop);
			cmd2.Parameters.Add("pdblStatementMarginLeft", this.StatementMarginLeft);
			cmd2.Parameters.Add("pdblStatementMarginTop", this.StatementMarginTop);

			// Only the insert query takes a version value, so the version passed is the product
			// version when the row is first created. Updates do not pass it.
			if (!flag)
				cmd2.Parameters.Add("psVersion", Application.ProductVersion);

			cmd2.Parameters.Add("pbAddressPositionInvoice", Convert.ToInt16(this.AddressPositionInvoice));
			cmd2.Parameters.Add("pbAddressPositionStatements", Convert.ToInt16(this.AddressPositionStatements));
			cmd2.Parameters.Add("pbBalanceBroughtForward", Convert.ToInt16(this.BalanceBroughtForward));

			// The insert or update runs through the reader call. Nothing is read from the returned
			// reader; it is only closed below.
			OleDbDataReader dr2 = dataLayer.ExecuteOLEReader(connectString, cmd2);

			// Company mode and counters are saved only when an existing row was updated and a
			// current company is loaded. The first save, which inserts the row, skips this step.
			if (flag && this.currentCompany != null)
			{
				this.objLookupCodes.Counters.CompanyMode = this.currentCompany.CurrentMode;
				this.objLookupCodes.Counters.Save();
				this.currentCompany.Save();
			}

			if (dr2 != null)
			{
				if (!dr2.IsClosed)
					dr2.Close();
			}
		}

		/// <summary>
		/// Builds a new company database at fileName and fills it. The database is created from the
		/// schema, defaults and query files next to this assembly, and the data migration runs. The
		/// company and any given periods are then saved with the new connection string. Last, the
		/// chart of accounts and VAT rates for the chosen chart type and nominal format are loaded
		/// from XML files. Both currencies are set to sterling before anything is saved. Any
		/// exception is written to the console and rethrown.
		/// </summary>
		public static cCompany NewCompany(cCompany newCompany, string fileName, string makeTableSQLLoc, string makeQuerySQLLoc, bool bMakeDB, 
			ChartType iChartType, NominalFormat nomFormat, cPeriodList periodList)
		{
			// The connection string is the provider prefix, then the file path, then a closing
			// semicolon. RegisterCurrentCompany later cuts after the last '=' and drops that
			// semicolon to get back the path.
			string ConnectionCurrentCompany = GLOBALS.DBProvider + fileName + ";";
			string connectionCharts = string.Format("{0}{1}\\{2}\\charts.mdb", GLOBALS.DBProvider, System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), Application.CompanyName);

			BRAROZO.Core.DataAccess.DataMigration.migrateUI objMigrateUI = new BRAROZO.Core.DataAccess.DataMigration.migrateUI(ConnectionCurrentCompany);

			// A single GBP currency object serves as both the transaction and the reporting
			// currency of the new company.
			cCurrencyCode Euro = new cCurrencyCode(ConnectionCurrentCompany);
			Euro.CurrencyCode = "GBP";
			Euro.Country = "UK Sterling";
			newCompany.TransactionCurrency = Euro;
			newCompany.ReportingCurrency = Euro;
			
			// this next bit of code effectively strips the last bit off the path (which should be the EXE file) which allows us to relocate the 
			// to BRAROZO Financrials to run from a different folder
			Assembly myAssembly;
			myAssembly = Assembly.GetExecutingAssembly();
			string DLLPath = myAssembly.Location;
			// The folder that holds the assembly, with a trailing separator.
			string formattedDLLPath = Path.GetDirectoryName(DLLPath) + Path.DirectorySeparatorChar;

			// Schema, default data and query definition files are expected in the assembly's
			// folder, under the names held in _schemaFile, _defaultsFile and _queryDefs.
			string schemaLoc = formattedDLLPath + _schemaFile;
			string dataLoc = formattedDLLPath + _defaultsFile;
			string queryLoc = formattedDLLPath + _queryDefs;

			// create new company database
			try
			{
                if (bMakeDB)
                    dataLayer.CreateNewDatabase(fileName, "", schemaLoc, dataLoc, queryLoc);
                else dataLayer.CreateNewDatabase(fileName, fileName, schemaLoc, dataLoc, queryLoc);

				// Migration runs on the new file right after it is created, so the company is
				// saved only after migration has finished.
				objMigrateUI.Go();

				// ConnectionBroker must be set before Save so the company is written into the new
				// database. The same string is then given to each period.
				newCompany.ConnectionBroker = ConnectionCurrentCompany;
				newCompany.Save();

				objMigrateUI = null;

				//This part for adding periods to the company created.
				if (periodList != null)
				{
                    // A null periodList skips this step, and the company gets no periods here.
                    foreach (cPeriod period in periodList)
                    {
                        period.ConnectionBroker = ConnectionCurrentCompany;
                        period.Save();
                    }
				}

				// offer a choice of Chart Of Accounts
                string chartFile = "";
				
				// handle the Complete/Standard possibility
                switch (iChartType)
                {
                    // The chart file name is built in two parts: the chart-type part from this
                    // switch and the nominal-format part from the next. For example, Standard with
                    // Limited gives _nominalStandard followed by _nominalLimited. Below, .xsd,
                    // .xml and .Rates.xml are appended to that base name. A value that matches no
                    // case adds nothing to the name.
                    case ChartTypes.BRAROZOOriginal:
                        chartFile += _nominalBrarozo;
                        break;
                    case ChartTypes.Standard:
                        chartFile += _nominalStandard;
                        break;
                    case ChartTypes.Construction:
                        chartFile += _nominalConstruction;
                        break;
                    case ChartTypes.Retail:
                        chartFile += _nominalRetail;
                        break;
                    case ChartTypes.Service:
                        chartFile += _nominalService;
                        break;
                    case ChartTypes.Restaurant:
                        chartFile += _nominalRestaurant;
                        break;
                }

				// Handle the partnership possibility too
                switch (nomFormat)
                {
                    case NominalFormats.Limited:
                        chartFile += _nominalLimited;
                        break;
                    case NominalFormats.Partnership:
                        chartFile += _nominalPartner;
                        break;
                }

                DataSet dsCharts = new DataSet("charts");
                // The chart schema and data are read from the assembly folder, then the tables are
                // created in the company file and the rows loaded. Each step uses the DataSet
                // filled by the step before it.
                Catalogue.LoadXmlSchema(ref dsCharts, formattedDLLPath + chartFile + ".xsd");
                Catalogue.LoadXml(ref dsCharts, formattedDLLPath + chartFile + ".xml");
                Catalogue.CreateTables(ref dsCharts, fileName);
                Catalogue.LoadDatabaseData(fileName, false, dsCharts);

                DataSet dsRates = new DataSet("rates");
                // Rates use one rates.xsd schema for every chart, while the rates data file
                // follows the chart base name.
                Catalogue.LoadXmlSchema(ref dsRates, formattedDLLPath + "rates.xsd");
                Catalogue.LoadXml(ref dsRates, formattedDLLPath + chartFile + ".Rates.xml");
                Catalogue.CreateTables(ref dsRates, fileName);
                Catalogue.LoadDatabaseData(fileName, false, dsRates);
			}
			catch (Exception err)
			{
				// The bare throw rethrows the original exception with its stack trace kept, after
				// the message has gone to the console.
				Console.WriteLine(err.Message);
				throw;
			}

			return newCompany;
		}

		/// <summary>
		/// Runs three steps on one connection string in a fixed order: chart import, rates import,
		/// then removal of the temporary tables.
		/// </summary>
		public static void ImportCharts(string connectString)
		{
			Chart.ImportChart(connectString);
			Chart.ImportRates(connectString);
			Chart.DropTempTables(connectString);
		}

		/// <summary>
		/// Registers newCompany with the licence component. It then copies the company's VAT
		/// number, EEC code and currencies, the licence stamp and the chosen chart type into the
		/// engine fields that SaveSettings writes. The data path comes from the company's
		/// ConnectionBroker, so the company must already have one, as NewCompany sets. When bMakeDB
		/// is true, the lookup counters are first pointed at the engine's own connection and
		/// initialised.
		/// </summary>
		public void RegisterCurrentCompany(bool bMakeDB, cCompany newCompany, ChartType iChartType)
		{
			Company registerCompany = new Company();
			DataPaths dataPath = new DataPaths();
			
			License objLicense = new License();
			
			// set the last transaction date
			if (bMakeDB)
			{
				this.LookupCodes.Counters.ConnectionBroker = this.connectBroker;
				this.LookupCodes.Counters.Initialise();
			}

			objLicense.GetLicence(1);
			registerCompany.CompanyName = newCompany.Name;
			// Example: a connection string ending in Data Source=C:\Data\co1.mdb; gives
			// C:\Data\co1.mdb; after the last '=', and the next line drops the final character to
			// leave C:\Data\co1.mdb. This needs exactly one character after the path, like the ';'
			// NewCompany adds.
			registerCompany.DataPath = newCompany.ConnectionBroker.Substring(newCompany.ConnectionBroker.LastIndexOf("=") + 1);
			registerCompany.DataPath = registerCompany.DataPath.Substring(0, registerCompany.DataPath.Length - 1);
            objLicense.TakeLicense(registerCompany);

            this.VATNumber = newCompany.VATNumber;
            this.eecCode = newCompany.EECCode;
            this.repCurrCode = newCompany.ReportingCurrency;
            this.transCurrCode = newCompany.TransactionCurrency;
            // CompanyGuid is taken from the registration object's CompanyStamp, read after
            // TakeLicense has been called with that object.
            this.CompanyGuid = registerCompany.CompanyStamp;
            // chartType holds the enum's integer value, which SaveSettings passes as pnChartType.
            this.chartType = (int)iChartType;
		}

		/// <summary>
		/// Runs the data migration window against connectString. It uses the scripts folder given
		/// in migrateDataSQLLoc, or a default found relative to this assembly when that argument is
		/// null.
		/// </summary>
		public void MigrateCompany(string connectString, string makeTableSQLLoc,
			string makeQuerySQLLoc, string migrateDataSQLLoc, string Drop, cCurrencyCode TransactionCurrency, cCurrencyCode ReportingCurrency)
		{
			if (migrateDataSQLLoc == null)
			{
				// this next bit of code effectively strips the last bit off the path (which should be the EXE file) which allows us to relocate the 
				// to BRAROZO Financrials to run from a different folder
				Assembly myAssembly;
				myAssembly = Assembly.GetExecutingAssembly();
				string DLLPath = myAssembly.Location;
				// Scripts are looked for in the parent of the assembly's folder first, and then
				// under its bin folder.
				string formattedDLLPath = Path.GetDirectoryName(Path.GetDirectoryName(DLLPath)) + Path.DirectorySeparatorChar;

				// Example: with the assembly at C:\App\bin\x.dll, the parent folder is C:\App\, so
				// C:\App\scripts_migrate\ is tried first. If it is missing,
				// C:\App\bin/scripts_migrate/ is used without checking that it exists.
				migrateDataSQLLoc = formattedDLLPath + "scripts_migrate\\";
				if (!Directory.Exists(migrateDataSQLLoc))
					migrateDataSQLLoc = formattedDLLPath + "bin/scripts_migrate/";
			}

			BRAROZO.Core.DataAccess.DataMigration.migrateUI objMigrateUI = new BRAROZO.Core.DataAccess.DataMigration.migrateUI(connectString);
			// MigrateQueryQueries must be set before Go, since Go runs the migration.
			objMigrateUI.Show();
			objMigrateUI.MigrateQueryQueries = migrateDataSQLLoc;
			objMigrateUI.Go();
		}

		/// <summary>
		/// Reads the company record from a V1 database and returns it through the out parameters.
		/// Contact details and one address go into a new cCompany. VAT registration, chart type,
		/// nominal format, nominal password, client sync mode and company number are returned as
		/// well. A missing row, an unknown chart description or an undefined nominal format raises
		/// an exception, and the caller then receives no values.
		/// </summary>
		public static void GetV1Info(string connectionString, out cCompany companyInfo, out ChartType chartType, out NominalFormat nominalFormat, 
			out VatRegistration vatReg, out string NominalPassword, out int ClientSyncMode, out int CompanyNumber)
		{
			using (OleDbConnection conn = new OleDbConnection(connectionString))
			{
				conn.Open();

				using (OleDbCommand cmd = new OleDbCommand("SELECT * FROM Company", conn))
				{
					// SingleRow tells the provider that only one row is wanted, so the details
					// come from the first row of Company.
					using (OleDbDataReader dr = cmd.ExecuteReader(CommandBehavior.SingleRow))
					{
						if (!dr.HasRows)
							throw new Exception("Unable to load company details from V1 database");

						if (!dr.Read())
							throw new Exception("Unable to read company details from V1 database");

						// create company from reader
						companyInfo = new cCompany();
						// ObjectToString turns both null and a DBNull field into an empty string,
						// since DBNull.ToString returns an empty string.
						companyInfo.Name = ObjectToString(dr["Name"]);
						companyInfo.PrimaryContact = ObjectToString(dr["Contact"]);
						companyInfo.Telephone = ObjectToString(dr["Tel No"]);
						companyInfo.Fax = ObjectToString(dr["Fax No"]);
						companyInfo.Telephone = ObjectToString(dr["Tel No"]);
						companyInfo.Email = ObjectToString(dr["EMail No"]);
                        NominalPassword = ObjectToString(dr["Nom Pw"]);
                        // An empty ClientSyncMode or Company No field becomes an empty string,
                        // which int.Parse rejects with a FormatException.
                        ClientSyncMode = int.Parse(ObjectToString(dr["ClientSyncMode"]));
                        CompanyNumber = int.Parse(ObjectToString(dr["Company No"]));
                        // IntegrationCode is set only when the column holds a value, so a null
                        // field leaves the new company's default in place.
                        if (!dr.IsDBNull(dr.GetOrdinal("IsBRAROZOCode")))
                            companyInfo.IntegrationCode = ObjectToString(dr["IsBRAROZOCode"]);

						// create address from reader
						cAddress addr = new cAddress();
						addr.Address1 = ObjectToString(dr["Address 1"]);
						addr.Address2 = ObjectToString(dr["Address 2"]);
						addr.Address3 = ObjectToString(dr["Address 3"]);
						addr.County = ObjectToString(dr["Address 4"]);
						addr.Postcode = ObjectToString(dr["Post Code"]);
						addr.Telephone = ObjectToString(dr["Tel No"]);
						addr.Fax = ObjectToString(dr["Fax No"]);
						addr.EMail = ObjectToString(dr["Email No"]);

						// add address to address collection
						companyInfo.Addresses.Add(addr);
						companyInfo.VATNumber = ObjectToString(dr["VAT No"]);
						companyInfo.EECCode.Code = ObjectToString(dr["EEC Code"]);

						int vatReg1 = 0;
						// The indexer returns DBNull rather than null for an empty field, so this
						// check tests for DBNull before int.Parse is called.
						if (!dr.IsDBNull(dr.GetOrdinal("Cash VAT")))
							vatReg1 = int.Parse(dr["Cash VAT"].ToString());

						// Cash VAT mapping: 0, a null field, and any value other than -1, 1 or 2
						// give NonVatRegistered. Both -1 and 1 give Standard, and 2 gives
						// CashAccounting. A field that is not an integer makes int.Parse throw.
						switch (vatReg1)
						{
							case 0:
								vatReg = VatRegistration.NonVatRegistered;
								break;
							case -1:
							case 1:
								vatReg = VatRegistration.Standard;
								break;
							case 2:
								vatReg = VatRegistration.CashAccounting;
								break;
							default:
								vatReg = VatRegistration.NonVatRegistered;
								break;
						}

						// Only these two descriptions are recognised. A V1 database with any other
						// chart description, or an empty one, raises an exception here.
						string chartTypeStr = ObjectToString(dr["Charts Desc"]);
						switch (chartTypeStr)
						{
							case ("Standard Chart"):
								chartType = ChartTypes.Standard;
								break;
							case ("BRAROZO Solution Original"):
								chartType = ChartTypes.BRAROZOOriginal;
								break;
							default:
								throw new Exception(String.Format("Unknown chart type '{0}'", chartTypeStr));
						}

						// The column is read as a 16-bit integer and accepted only if it matches a
						// defined NominalFormat value. An unknown number raises an exception
						// rather than producing an unnamed enum value.
						Int16 nomFormat = (Int16)dr["Nom Format"];
                        if (Enum.IsDefined(typeof(NominalFormat), (Int32)nomFormat))
                            nominalFormat = (NominalFormat)nomFormat;
                        else
                            throw new Exception(String.Format("Unhandled nominal format '{0}'", nomFormat));

						if (dr != null)
						{
							if (!dr.IsClosed)
								dr.Close();
						}
					}
				}
			}
		}

		/// <summary>
		/// Converts null to an empty string and any other value, including DBNull, to its ToString
		/// text.
		/// </summary>
		private static string ObjectToString(object o)
		{
			if (o == null)
				return "";
			else
				return o.ToString();
		}

		/// <summary>
		/// Moves sourceAmount from one nominal account to another as two ledger entries under one
		/// transaction number. The source account gets the negated amount and the destination the
		/// positive amount, and then an audit record is created. The shared counter is incremented
		/// before its value is used. Failures are not thrown: the exception's Source is set to the
		/// time and method name, and the exception is added to exQueue.
		/// </summary>
		public void TransferSum(double sourceAmount, double convRate, cCurrencyCode currCode, string ledgerRef, Int32 transType,
			DateTime transDate, string userRef, Int32 sourceAccountID, Int32 destinationAccountID)
		{
			cLedgerItem ledgerItem = new cLedgerItem(connectBroker, new ExceptionEnqueued(ObjectErrorEnqueued));

			try
			{
				objLookupCodes.Counters.LedgerTransNo += 1;

				ledgerItem.NominalAccount.AccountID = sourceAccountID;
				ledgerItem.BaseAmount = -1 * sourceAmount;
				ledgerItem.ConversionRate = convRate;
				ledgerItem.CurrencyCode = currCode;
				ledgerItem.LedgerRef = ledgerRef;
				ledgerItem.TransactionNumber = int.Parse(objLookupCodes.Counters.LedgerTransNo.ToString());
				ledgerItem.TransactionType = transType;
				ledgerItem.TransDate = transDate;
				ledgerItem.UserReference = userRef;
				ledgerItem.Save();

				// analyze with destination account
				string sourceAnalysisCode = ledgerItem.NominalAccount.AnalysisCode;
				// The destination entry is saved through a variable assigned from ledgerItem.
				// LedgerID is set to 0 and only the account and amount change before the second
				// Save, so the rate, currency, reference, transaction number, date and user
				// reference set above also apply to the destination entry.
				cLedgerItem ledgerItemDestination = ledgerItem;
				ledgerItemDestination.LedgerID = 0;
				ledgerItemDestination.NominalAccount.AccountID = destinationAccountID;
				ledgerItemDestination.BaseAmount = sourceAmount;
				ledgerItemDestination.Save();

				// audit trail
				string auditTransTypeDesc = "";
				int auditLinkType = 0;
				auditTransTypeDesc = TransactionType.Nominal.ToString();
				auditLinkType = (int)TransactionType.Nominal;

				// The audit record is created through the auditTrail constructor and the object is
				// not kept. The user reference is passed twice, and the two amounts are
				// sourceAmount and the destination amount, which equals sourceAmount.
				auditTrail audit2 = new auditTrail(connectBroker, ledgerRef, auditLinkType, currentCompany.Code, ledgerItem.TransDate,
					sourceAnalysisCode, ledgerItem.UserReference, ledgerItem.UserReference,
					"", sourceAmount, ledgerItemDestination.BaseAmount, 0, 0);
			}
			catch (Exception err)
			{
				err.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() +
					" : BRAROZO.SME.Financials.appEngine.TransferSum()";
				exQueue.Add(err);
			}
		}

		/// <summary>
		/// Splits sourceAmount across several destination accounts. In destAccounts, each key is an
		/// account ID and each value is that account's amount, both as text. The values are summed
		/// first, and nothing is posted unless the sum and sourceAmount agree to two decimal
		/// places. Then one negated source entry and one entry per destination are saved under a
		/// single transaction number, followed by an audit record. A mismatch or a value that will
		/// not parse raises an exception, which goes to exQueue.
		/// </summary>
		public void TransferSum(double sourceAmount, double convRate, cCurrencyCode currCode, string ledgerRef, Int32 transType,
			DateTime transDate, string userRef, Int32 sourceAccountID, NameValueCollection destAccounts)
		{
			double totalPosted_SrcCCy = 0;

			try
			{
				// Example: amounts "60" and "40.004" sum to 100.004, which rounds to 100.00 and
				// matches a source of 100. Using "40.01" instead gives 100.01, and the transfer is
				// refused. Values are parsed with the current culture.
				for (int accIdx = 0; accIdx < destAccounts.Count; accIdx++)
				{
					totalPosted_SrcCCy += double.Parse(destAccounts.Get(accIdx));
				}

				// make sure the total of the destination accounts equal the source account before commit
				if (Math.Round(totalPosted_SrcCCy, 2) == Math.Round(sourceAmount, 2))
				{
					cLedgerItem ledgerItem = new cLedgerItem(connectBroker, new ExceptionEnqueued(ObjectErrorEnqueued));
					ledgerItem.NominalAccount.AccountID = sourceAccountID;
					ledgerItem.BaseAmount = -1 * sourceAmount;
					ledgerItem.ConversionRate = convRate;
					ledgerItem.CurrencyCode = currCode;
					ledgerItem.LedgerRef = ledgerRef;
					// As in the single-destination overload, LedgerTransNo is incremented
					// before it is used.
					objLookupCodes.Counters.LedgerTransNo += 1;
					ledgerItem.TransactionNumber = int.Parse(objLookupCodes.Counters.LedgerTransNo.ToString());
					ledgerItem.TransactionType = transType;
					ledgerItem.TransDate = transDate;
					ledgerItem.UserReference = userRef;
					ledgerItem.Save();
					string sourceAnalysisCode = ledgerItem.NominalAccount.AnalysisCode;

					// analyze with destination account
					for (int accIdx = 0; accIdx < destAccounts.Count; accIdx++)
					{
						// Each pass sets LedgerID to 0 and changes only the account and amount
						// before saving, so every destination entry keeps the source entry's
						// transaction number, date, references, rate and currency.
						cLedgerItem ledgerItemDestination = ledgerItem;
						ledgerItemDestination.LedgerID = 0;
						ledgerItemDestination.NominalAccount.AccountID = int.Parse(destAccounts.GetKey(accIdx));
						ledgerItemDestination.BaseAmount = double.Parse(destAccounts.Get(accIdx));
						ledgerItemDestination.Save();
					}

					// audit trail
					string auditTransTypeDesc = "";
					int auditLinkType = 0;
					auditTransTypeDesc = TransactionType.Nominal.ToString();
					auditLinkType = (int)TransactionType.Nominal;

					// Here the audit receives the ledger reference as its second reference and -1
					// * sourceAmount as its second amount, unlike the single-destination overload.
					auditTrail audit2 = new auditTrail(connectBroker, ledgerRef, auditLinkType, currentCompany.Code, ledgerItem.TransDate,
						sourceAnalysisCode, ledgerItem.UserReference, ledgerItem.LedgerRef,
						"", sourceAmount, -1 * sourceAmount, 0, 0);
				}
				else
					throw new Exception("The total destination value does not match the source value");
			}
			catch (Exception err)
			{
				err.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() +
					" : BRAROZO.SME.Financials.appEngine.TransferSum(NameValueCollection)";
				exQueue.Add(err);
			}
		}

		/// <summary>
		/// Uses the current bank counter as the batch number and zero for the invoice-paid amount,
		/// passes separate local variables for the VAT and allocation figures, and returns what the
		/// full overload returns.
		/// </summary>
		public Int32 MakeInvoicePaymentToSupplier(cRemittance paymentRemittance, bool TAFImport)
		{
			double zero = 0;
			double netAccounted = 0, newNetAlloc = 0, newVATAlloc = 0;
			int batchNo = objLookupCodes.Counters.BankCount;

			// Both VAT/net figures and both allocation figures are passed by reference, each to its
			// own local, so a value written to one of them does not change the others.
			return MakeInvoicePaymentToSupplier(paymentRemittance, batchNo, ref zero, ref netAccounted, ref newNetAlloc, ref newVATAlloc, 0.0, TAFImport);
		}

		/// <summary>
		/// Records a payment to a supplier against one purchase invoice. It finds the period for
		/// the payment date, adds payment plus discount to the invoice's paid amount, lowers the
		/// bank balances by the payment, and lowers the supplier's current and monthly balances by
		/// payment plus discount. Under cash accounting it also works out and posts the VAT share.
		/// It returns (int)Errors.PeriodEndLocked when SetPeriodID fails, -1 on success, and 0 when
		/// an exception was caught and added to exQueue.
		/// </summary>
		public Int32 MakeInvoicePaymentToSupplier(cRemittance paymentRemittance, int nBatchNo, ref double dblVATAccounted, ref double dblNetAccounted,
			ref double dblNewNetAlloc, ref double dblNewVATAlloc, double dblInvPaid, bool TAFImport)
		{
            int ledgerTranNo = 0;
			double vatAmount = 0;
            int periodID;
			cPeriod objPeriod = new cPeriod(this.ConnectionBroker);
			cBank Bank = new cBank(this.ConnectionBroker);

			// Get the period ID
			if (!SetPeriodID(paymentRemittance.TransDate, objPeriod, PeriodEndLedger.SalesLedger, TAFImport))
				return (int)Errors.PeriodEndLocked;
			else
				periodID = objPeriod.PeriodId;

			try
			{

				// update the bank balance
				cBankAccount bankAccount = new cBankAccount(connectBroker, new ExceptionEnqueued(ObjectErrorEnqueued));
				bankAccount.NominalAccount.AccountID = paymentRemittance.BankAccount.NominalAccount.AccountID;
				bankAccount.Refresh();

				// increment sales ledger
				objLookupCodes.Counters.LedgerTransNo += 1;

				// "complete" the invoice
				cPurchaseInvoice purInvoice = new cPurchaseInvoice(paymentRemittance.ConnectionBroker, new ExceptionEnqueued(ObjectErrorEnqueued));
				purInvoice.IsNew = false;
				purInvoice.InvoiceID = paymentRemittance.Invoice.InvoiceID;
				purInvoice.Contact.ContactID = paymentRemittance.Supplier.ContactID;
				purInvoice.Refresh();
				// Example: an invoice with BasePaid 200, paid with BaseValue 100 and BaseDiscount
				// 5, ends with BasePaid 305.
				purInvoice.BasePaid = purInvoice.BasePaid + paymentRemittance.BaseDiscount + paymentRemittance.BaseValue;
				purInvoice.ConvRate = paymentRemittance.ConvRate;

                                // if this UC Receipt is being used to PAY this invoice (Advance Payment)
                                if (BRAROZO.SME.Functions.Functions.isInvoiceUnallocated(purInvoice.Status) && purInvoice.BasePaid == 0 && 
										purInvoice.BaseInvoiceTotal == 0)
                                {
                                    // set the amount of VAT on this invoice (should be zero due to pending rating
                                    purInvoice.BaseVatTotal = 0;
                                }

                    purInvoice.Save();

				// update the bank account object
				if (bankAccount.ContactID > 0)
				{
					// Bank balances are lowered only when the bank account is linked to a contact,
					// and by the payment times ConvRate without the discount. For example,
					// BaseValue 100 at rate 1.2 lowers both the bank account and the bank record
					// by 120.
					bankAccount.CurrentBalance = bankAccount.CurrentBalance - (paymentRemittance.BaseValue * paymentRemittance.ConvRate);
					bankAccount.Save();

					Bank.ContactID = bankAccount.ContactID;
					Bank.Refresh();
					Bank.BalNow = Bank.BalNow - (paymentRemittance.BaseValue * paymentRemittance.ConvRate);
					Bank.Save();
				}

				// update the supplier object
				cSupplier objSupplier = new cSupplier(connectBroker, new ExceptionEnqueued(ObjectErrorEnqueued));
				objSupplier.ContactID = paymentRemittance.Supplier.ContactID;
				objSupplier.Refresh();

				// Update monthly balance
				cCustomer objCustomer = new cCustomer();
				// The monthly balance is booked against the invoice's date, not the payment date,
				// and an empty cCustomer is passed for the customer argument. The amount is the
				// negated (BaseValue + BaseDiscount) * ConvRate, the same reduction applied to
				// BalNow below.
				UpdateBalanceForCorrectMonth(ref objCustomer, ref objSupplier, purInvoice.TransDate,
					-1 * ((paymentRemittance.BaseValue + paymentRemittance.BaseDiscount) * paymentRemittance.ConvRate));

				objSupplier.BalNow = objSupplier.BalNow - ((paymentRemittance.BaseValue + paymentRemittance.BaseDiscount) * paymentRemittance.ConvRate);
				objSupplier.Save();

				// The supplier's entry in SupplierMasterList is refreshed after the balance has
				// been saved.
				SupplierMasterList.Items(objSupplier.ContactID).Refresh();

				// audit trail
				cTransactionLine tempLine = new cTransactionLine();
				string vatCode = "";
				// Under cash accounting, the first invoice line's VAT code feeds both the audit
				// record and the reversal branch, so the invoice must have at least one line here.
				if (CashAccounting)
				{
					tempLine = (cTransactionLine)(purInvoice).Lines[0];
					vatCode = tempLine.VATCode.Code;
				}

				// Update the VAT portion of the invoice (CAS only)
				// work out VAT on this payment by looking at the amount of the invoice this payment will allocate
				// if over or full allocation then we'll use the remainder of the invoice VAT otherwise we'll extrapolate

				if (CashAccounting)
					if (!BRAROZO.SME.Functions.Functions.isInvoiceUnallocated(purInvoice.Status))
					{
						double vatMax = 0;

						// vatMax is the share of the invoice that this payment, including
						// discount, covers. Example: BaseValue 60, BaseDiscount 0 and
						// BaseInvoiceTotal 120 give 0.5, and with BaseVatTotal 20 the VAT share is
						// 10. A zero payment or a zero invoice total gives 0.
						if (paymentRemittance.BaseValue != 0 && purInvoice.BaseInvoiceTotal != 0)
							vatMax = (paymentRemittance.BaseValue + paymentRemittance.BaseDiscount) / purInvoice.BaseInvoiceTotal;
						else
							vatMax = 0;

						// Formatting with "N" rounds to two decimals and adds group separators,
						// and parsing the text back gives the rounded value: 10.333 becomes 10.33.
						// Both steps use the current culture.
						vatAmount = double.Parse((purInvoice.BaseVatTotal * vatMax).ToString("N"));

						// vatAmount and vatMax are passed by reference together with the caller's
						// accounted and allocation figures.
						UpdateCASVATTransaction(purInvoice.InvoiceID, ref vatAmount, ref  dblVATAccounted, ref  dblNetAccounted, paymentRemittance.BaseValue, paymentRemittance.TransDate,
							paymentRemittance.Reference, "B" + nBatchNo.ToString(), ref  dblNewNetAlloc, ref  dblNewVATAlloc, ref  vatMax);

						// Post the VAT
						if (TAFImport)
							if (dblNewVATAlloc != 0)
							{
								// VAT is posted here only for TAF imports with a non-zero new VAT
								// allocation. The CAS VAT account gets the negated figure and its
								// contra account the positive one, so the pair nets to zero.
								PostSingleLedgerEntry(controlAccounts.CASVAT.AccountID, paymentRemittance.TransDate, "BANK", "B" + nBatchNo, -1 * dblNewVATAlloc,
									objLookupCodes.Counters.LedgerTransNo, TransactionType.Bank, paymentRemittance.Reference, paymentRemittance.ConvRate, periodID, paymentRemittance.Narrative, 0);

								PostSingleLedgerEntry(controlAccounts.CASVATContra.AccountID, paymentRemittance.TransDate, "BANK", "B" + nBatchNo, dblNewVATAlloc,
									objLookupCodes.Counters.LedgerTransNo, TransactionType.Bank, paymentRemittance.Reference, paymentRemittance.ConvRate, periodID, paymentRemittance.Narrative, 0);
							}

					}
					else if (paymentRemittance.ReverseUC)
					{
						// The else above pairs with the inner status check, so this branch runs
						// under cash accounting when the invoice status counts as unallocated and
						// ReverseUC is set. The VAT comes from the whole payment using the first
						// line's VAT code, rounded to two places. It is saved as an allocation
						// whose net part is payment minus VAT, then posted as the same CAS VAT
						// pair, with no TAF check.
						tempLine.VATCode.Refresh();
						vatAmount = Math.Round(CalculateVATAmount(tempLine.VATCode, paymentRemittance.BaseValue), 2);

						// Save the transaction to the VAT table
						SaveVATTransaction("B" + nBatchNo, paymentRemittance.TransDate, purInvoice.InvoiceID, paymentRemittance.Reference, tempLine.VATCode, 0,
							VatLedger.CashAccountingAllocation, vatAmount, vatAmount, paymentRemittance.BaseValue - vatAmount, paymentRemittance.BaseValue - vatAmount);
						PostSingleLedgerEntry(controlAccounts.CASVAT.AccountID, paymentRemittance.TransDate, "BANK", "B" + nBatchNo, -1 * vatAmount,
							objLookupCodes.Counters.LedgerTransNo, TransactionType.Bank, paymentRemittance.Reference, paymentRemittance.ConvRate, periodID, paymentRemittance.Narrative, 0);
						PostSingleLedgerEntry(controlAccounts.CASVATContra.AccountID, paymentRemittance.TransDate, "BANK", "B" + nBatchNo, vatAmount,
							objLookupCodes.Counters.LedgerTransNo, TransactionType.Bank, paymentRemittance.Reference, paymentRemittance.ConvRate, periodID, paymentRemittance.Narrative, 0);
					}

				paymentRemittance.LedgerTransactionNumber = ledgerTranNo;
				paymentRemittance.Save();

				// audit trail
				string auditTransTypeDesc = "";
				int auditLinkType = 0;
				auditTransTypeDesc = TransactionType.Bank.ToString();
				auditLinkType = (int)TransactionType.Bank;

				// The audit amounts are the net payment (BaseValue minus VAT) times ConvRate, the
				// VAT, the discount, and 0 - (dblVATAccounted - -vatAmount), which equals
				// -(dblVATAccounted + vatAmount); for example, 3 and 10 give -13. Without cash
				// accounting vatAmount stays 0, so the net figure is the whole payment times the
				// rate.
				auditTrail audit = new auditTrail(connectBroker, "B" + nBatchNo.ToString(), auditLinkType, objSupplier.Code, paymentRemittance.TransDate,
					bankAccount.NominalAccount.AnalysisCode, purInvoice.Reference, paymentRemittance.Reference, vatCode,
					(paymentRemittance.BaseValue - vatAmount) * paymentRemittance.ConvRate, vatAmount, paymentRemittance.BaseDiscount,
					0 - (dblVATAccounted - -vatAmount));

				return -1;
			}
			catch (Exception err)
			{
				err.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() +
					" : BRAROZO.SME.Financials.appEngine.MakeInvoicePaymentToSupplier()";
				exQueue.Add(err);
				return 0;
			}
		}
	}
}
