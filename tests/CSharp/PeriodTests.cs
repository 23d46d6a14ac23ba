/*
 * Builds a monthly year of periods in a fresh company file and runs the nominal, sales, stock and
 * VAT period ends through the period classes. The sales and stock tests seed one row with a saved
 * insert query, end the period, then read the table back with Row and compare every figure as
 * text. The nominal test also counts AfterSave raises. The VAT test checks that closing a VAT
 * period leaves one closed period and one new open period.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.IO;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME;
using BRAROZO.SME.Ledger;
using BRAROZO.SME.Period;
using Xunit;

namespace FinApp.Tests
{
    /// <summary>
    /// Period (BRAROZO.SME.Period): a year of periods made and saved, and the nominal, sales, stock and VAT period
    /// ends run and read back through its own classes, on a company file made by
    /// dataLayer.CreateNewDatabase.
    /// </summary>
    public class PeriodTests
    {
        // The first row of a query, each value as text.
        static string[] Row(string company, string sql)
        {
            // Opens its own connection on each call. Values come back through ToString, so a null
            // field reads as an empty string and numbers compare as text.
            using (OleDbConnection conn = new OleDbConnection(company))
            {
                conn.Open();
                OleDbDataReader read = new OleDbCommand(sql, conn).ExecuteReader();
                // Fails the test when the query returns no row.
                Assert.True(read.Read());
                string[] values = new string[read.FieldCount];
                for (int i = 0; i < values.Length; i++)
                    values[i] = read[i].ToString();
                read.Close();
                return values;
            }
        }

        [Fact]
        public void PeriodEndIsSavedAndReadBack()
        {
            string company = CompanyFile.New();
            // Monthly periods from a first end date of 31 Jan 2026 give twelve periods, the first
            // running from 1 Jan to 31 Jan 2026.
            new CalculatePeriodEndDates().Calculate(company, PeriodEndType.Monthly, new DateTime(2026, 1, 31), true, false);
            cPeriodList year = new cPeriodList();
            year.Populate(company);
            Assert.Equal(12, year.Count);

            // The nominal period end as the program runs it: the oldest open period is marked
            // and saved.
            cPeriod period = new cPeriod(company);
            // Gives the ID of the period whose nominal end is next. Refresh loads that row so Save
            // writes the whole period back with the flag set.
            int id = period.GetPeriodToEnd(PeriodEndLedger.Nominal);
            Assert.True(id > 0);
            period.PeriodId = id;
            period.Refresh();
            period.NominalPeriodEnd = true;
            int saved = 0;
            period.AfterSave += delegate { saved++; };
            period.Save();
            Assert.Equal(1, saved);

            cPeriod read = new cPeriod(company);
            read.GetPeriod(id);
            Assert.Equal(1, read.PeriodNo);
            Assert.Equal(new DateTime(2026, 1, 1), read.PeriodStartDate);
            Assert.Equal(new DateTime(2026, 1, 31), read.PeriodEndDate);
            Assert.True(read.NominalPeriodEnd);
            Assert.False(read.SalesPeriodEnd);
            // With the first period marked, the next nominal period to end is the second in the
            // list, so the list is expected in period order.
            Assert.Equal(year[1].PeriodId, read.GetPeriodToEnd(PeriodEndLedger.Nominal));
        }

        [Fact]
        public void SalesPeriodEndAgesTheCustomerBalances()
        {
            string company = CompanyFile.New();
            new CalculatePeriodEndDates().Calculate(company, PeriodEndType.Monthly, new DateTime(2026, 1, 31), true, false);
            OleDbCommand insert = new OleDbCommand("qryInsertIntoBalances");
            insert.CommandType = CommandType.StoredProcedure;
            // ContactID 1, a customer: BalTM 100, BalM1 50, BalM2 20, BalM3 10, BalNow 180, ToYTD 500, ToLY 300, ToAT, ToTM 40.
            foreach (object value in new object[] { 1, "C", 100, 50, 20, 10, 180, 500, 300, 800, 40, 0, 0 })
                insert.Parameters.Add("p" + insert.Parameters.Count, value);
            // The reader this returns is not used, because the insert only needs to run.
            dataLayer.ExecuteOLEReader(company, insert);

            cPeriod period = new cPeriod(company);
            int id = period.GetPeriodToEnd(PeriodEndLedger.Sales);
            period.PeriodId = id;
            period.Refresh();
            Assert.True(period.EndPeriod(PeriodEndLedger.Sales, false));
            Assert.NotEqual(id, period.GetPeriodToEnd(PeriodEndLedger.Sales));

            // Ending the sales period shifts each age band. BalTM's 100 moves to BalM1, and
            // BalM1's 50 moves to BalM2. BalM2's 20 joins BalM3's 10 to make 30, and BalTM and
            // ToTM clear to 0. ToYTD and ToLY are left as they were.
            Assert.Equal(new[] { "0", "100", "50", "30", "0", "500", "300" },
                Row(company, "SELECT BalTM, BalM1, BalM2, BalM3, ToTM, ToYTD, ToLY FROM tblBalances"));
        }

        [Fact]
        public void StockPeriodEndRollsTheBinStockFigures()
        {
            string company = CompanyFile.New();
            new CalculatePeriodEndDates().Calculate(company, PeriodEndType.Monthly, new DateTime(2026, 1, 31), true, false);
            OleDbCommand insert = new OleDbCommand("qryInsertIntoBinStock");
            insert.CommandType = CommandType.StoredProcedure;
            // BinID, StockID, levels, then QtyTP 5, QtyTY 20, QtyLY 30, QtyAT, ToTP 50, ToLT 200, ToLY 300, ToAT.
            foreach (int value in new[] { 1, 1, 10, 0, 0, 10, 0, 0, 5, 20, 30, 40, 50, 200, 300, 400 })
                insert.Parameters.Add("p" + insert.Parameters.Count, value);
            dataLayer.ExecuteOLEReader(company, insert);

            cPeriod period = new cPeriod(company);
            period.PeriodId = period.GetPeriodToEnd(PeriodEndLedger.Stock);
            period.Refresh();
            // With the second argument true, the stock end clears the period and this-year figures
            // and moves this year into last year. QtyLY's 30 becomes QtyTY's 20, and ToLY's 300
            // becomes ToLT's 200.
            Assert.True(period.EndPeriod(PeriodEndLedger.Stock, true));

            Assert.Equal(new[] { "0", "0", "20", "0", "0", "200" },
                Row(company, "SELECT QtyTP, QtyTY, QtyLY, ToTP, ToLT, ToLY FROM tblBinStock"));
        }

        [Fact]
        public void VatPeriodEndClosesThePeriodAndOpensTheNext()
        {
            string company = CompanyFile.New();
            // A new company has only the open period.
            cVATPeriodList periods = new cVATPeriodList();
            periods.Populate(company);
            // A new company holds only the open VAT period.
            Assert.Equal(1, periods.Count);

            foreach (DateTime date in new[] { new DateTime(2026, 3, 15), new DateTime(2026, 4, 10) })
            {
                cVatTrans trans = new cVatTrans(company);
                trans.VATCode.Code = "1";
                trans.InvNet = 100;
                trans.InvVAT = 20;
                // Both transactions go into the open period, one dated before and one after the 31
                // Mar 2026 end used below.
                trans.Period = vatTransPeriod.DefaultPeriodMaxDate;
                trans.TransDate = date;
                trans.Reference = "INV" + date.Month;
                trans.BatchRef = "";
                trans.Save();
                Assert.Equal("", trans.Message);
            }

            // The period end is asked for 31 Mar 2026, and the test expects -1 back.
            Assert.Equal(-1, new cVATPeriod(company).VATPeriodEnd(company, new DateTime(2026, 3, 31), false));

            periods.Populate(company);
            Assert.Equal(2, periods.Count);
            cVATPeriod closed = (cVATPeriod)periods[0];
            cVATPeriod open = (cVATPeriod)periods[1];
            Assert.Equal(1, closed.PeriodNo);
            // The first period's start is the text Start of Trading rather than a date.
            Assert.Equal("Start of Trading", closed.PeriodStartDate);
            Assert.Equal(new DateTime(2026, 3, 31), closed.PeriodEndDate);
            Assert.Equal(2, open.PeriodNo);
            // The new open period starts the day after the closed one ends, compared as short date
            // text in the current culture. It ends on the open-period date.
            Assert.Equal(new DateTime(2026, 4, 1).ToShortDateString(), open.PeriodStartDate);
            Assert.Equal(vatTransPeriod.DefaultPeriodMaxDate.Date, open.PeriodEndDate);
        }
    }
}
