/*
 * Builds a fresh company file per test, posts bank payments or receipts through appEngine, and
 * reads them back with cBankRecList.Populate as the reconciliation screen does. The fourth
 * Populate argument picks the list: true gives one row per payslip, false gives the postings under
 * them. The first test also saves a Reconciled tick and reads it back.
 */
using System;
using System.IO;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Financials.BusinessLogic;
using BRAROZO.SME.Invoice;
using BRAROZO.SME.Ledger;
using BRAROZO.SME.Period;
using Xunit;

namespace FinApp.Tests
{
    /// <summary>
    /// Bank reconciliation (BRAROZO.SME.Contact.UI.Win BankReconciliation over BRAROZO.SME.Invoice cBankRecList): the lists the screen
    /// loads from its start date of 31/12/1899 hold a posted bank payment, and a tick saved on it
    /// is read back; receipts paid in on one payslip are one row, their bank postings under it.
    /// </summary>
    public class BankReconciliationTests
    {
        /// <summary>
        /// Every posting here is dated 2026, so this start date takes in all of them.
        /// </summary>
        static readonly DateTime start = new DateTime(1899, 12, 31);

        /// <summary>
        /// Returns the engine and, through the out parameter, the connection string, because the
        /// ledger classes are built from the connection string alone.
        /// </summary>
        static appEngine Company(out string connection)
        {
            connection = CompanyFile.NewCompany("Reconcile Ltd");
            return new appEngine(connection, true);
        }

        [Fact]
        public void ReconcileListsThePaymentAndStoresItsTick()
        {
            string connection;
            appEngine engine = Company(out connection);
            // Nominal 6400 serves as the bank account; its AccountID is what Populate filters on.
            int bank = engine.GetNominalAccount("6400").AccountID;

            cJournalList payments = new cJournalList();
            cJournalItem payment = new cJournalItem(connection);
            payment.TransDate = new DateTime(2026, 3, 31);
            payment.NominalAccount = engine.GetNominalAccount("7500");
            payment.VATCode = engine.GetVatCode(1);
            // Net 120 with VAT 20; the reconciliation row shows the net 120.
            payment.BaseAmount = 120;
            payment.BaseVATAmount = 20;
            payments.Add(payment);
            // -1 is the value PostBankTransaction returns when the posting succeeds.
            Assert.Equal(-1, engine.PostBankTransaction(false, payments, bank, engine.LookupCodes.Counters.BankCount, false));

            cBankRecList all = new cBankRecList();
            all.Populate(connection, bank, start, true);
            cBankRec row = (cBankRec)Assert.Single(all);
            Assert.Equal(120.0, row.BaseAmount, 2);
            Assert.False(row.Reconciled);
            cBankRecList drillDown = new cBankRecList();
            // A single payment has no payslip, so the posting list also holds one row.
            drillDown.Populate(connection, bank, start, false);
            Assert.Single(drillDown);

            // A new cBankRec holding only the LedgerID and the flag is enough to save the tick
            // onto that ledger row.
            cBankRec tick = new cBankRec(connection);
            tick.LedgerID = row.LedgerID;
            tick.Reconciled = true;
            tick.Save();
            cBankRecList saved = new cBankRecList();
            saved.Populate(connection, bank, start, true);
            Assert.True(((cBankRec)Assert.Single(saved)).Reconciled);
        }

        [Fact]
        public void ReceiptsOfOnePayslipAreOneRowWithTheirPostingsUnderIt()
        {
            string connection;
            appEngine engine = Company(out connection);
            cCustomer customer = new cCustomer(connection);
            customer.Code = "ACME";
            customer.Name = "Acme Ltd";
            int id = customer.Save();
            cBankAccount account = new cBankAccount(connection);
            account.NominalAccount = engine.GetNominalAccount("6400");
            foreach (double amount in new double[] { 50, 30 })
            {
                cReceipt receipt = new cReceipt(connection);
                receipt.Customer.ContactID = id;
                receipt.BankAccount = account;
                receipt.TransDate = new DateTime(2026, 3, 31);
                receipt.Reference = "R" + amount;
                receipt.ConvRate = 1;
                receipt.PaySlipNo = "PS1";
                receipt.PaySlipIntNo = 1;
                // Both receipts carry payslip PS1, internal number 1, which groups them into one
                // reconciliation row.
                Assert.Equal(-1, engine.PostUnallocatedCashReceipt(receipt, amount, 0, engine.GetVatCode(9), false, 1));
            }

            cBankRecList payslips = new cBankRecList();
            payslips.Populate(connection, account.NominalAccount.AccountID, start, true);
            cBankRec payslip = (cBankRec)Assert.Single(payslips);
            Assert.Equal(1, payslip.PaySlipIntNo);
            // The grouped row sums the two receipts, 50 + 30 = 80, and shows the total as -80.
            Assert.Equal(-80.0, payslip.BaseAmount, 2);
            cBankRecList postings = new cBankRecList();
            postings.Populate(connection, account.NominalAccount.AccountID, start, false);
            // The posting list does not group, so each receipt has its own row, and both keep the
            // payslip number.
            Assert.Equal(2, postings.Count);
            foreach (cBankRec posting in postings)
                Assert.Equal("PS1", posting.PaySlipNo);
        }
    }
}
