using System;
using System.IO;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Financials.BusinessLogic;
using BRAROZO.SME.Invoice;
using BRAROZO.SME.Period;

namespace FinApp.Tests
{
    /// <summary>A company file made by the program's own path (dataLayer.CreateNewDatabase with the shipped files).</summary>
    static class CompanyFile
    {
        internal static readonly string Bin = Path.GetDirectoryName(typeof(CompanyFile).Assembly.Location);

        /// <summary>Makes Books.mdb in a new temporary folder; returns its connection string.</summary>
        internal static string New()
        {
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            string file = Path.Combine(dir, "Books.mdb");
            dataLayer.CreateNewDatabase(file, "", Path.Combine(Bin, "financials_schema.xsd"),
                Path.Combine(Bin, "financials_data.xml"), Path.Combine(Bin, "financials_query.xml"));
            return GLOBALS.DBProvider + file + ";";
        }

        /// <summary>
        /// Makes Books.mdb in a new temporary folder through appEngine.NewCompany (standard chart,
        /// limited format), with its charts imported and monthly periods from January 2026; returns
        /// its connection string.
        /// </summary>
        internal static string NewCompany(string name)
        {
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            string file = Path.Combine(dir, "Books.mdb");
            cCompany company = new cCompany();
            company.Name = name;
            appEngine.NewCompany(company, file, "", "", true, ChartType.Standard, NominalFormat.Limited, null);
            string connection = GLOBALS.DBProvider + file + ";";
            appEngine.ImportCharts(connection);
            new CalculatePeriodEndDates().Calculate(connection, PeriodEndType.Monthly, new DateTime(2026, 1, 31), true, false);
            return connection;
        }

        /// <summary>Dates an invoice 31/03/2026 in GBP and adds one 100.00 line on the nominal at VAT code 1.</summary>
        internal static void AddLine(appEngine engine, cTransaction invoice, string nominal, VatLedger ledger)
        {
            invoice.TransDate = new DateTime(2026, 3, 31);
            invoice.CurrCode = engine.GetCurrencyCode("GBP");
            invoice.ConvRate = 1;
            invoice.Reference = "1";
            cTransactionLine line = new cTransactionLine(engine.ConnectionBroker, ledger);
            line.NominalAccount = engine.GetNominalAccount(nominal);
            line.VATCode = engine.GetVatCode(1);
            line.BaseNet = 100;
            line.BaseVat = line.DefaultVatAmount;
            line.BaseGross = line.BaseNet + line.BaseVat;
            invoice.Lines.Add(line);
            invoice.TotalInvoice();
        }
    }
}
