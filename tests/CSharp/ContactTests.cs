/*
 * Saves customers, suppliers, banks and contacts into new company files and reads them back
 * through fresh instances and through the list classes. Address builds an unsaved cAddress for a
 * given connection and town. Several tests write directly with OleDb. Setting PurchCreditLimit to
 * NULL makes the supplier, customer and bank lists throw FormatException. Count runs a scalar SQL
 * count to show that a note is stored once after repeated saves. Other tests check that a contact
 * saved inside an OleDb transaction disappears on rollback, and that a cancelled address edit
 * restores the old values after nested BeginEdit calls. The last test checks that a bank
 * reconciliation report's remittances appear in its viewer's subreport tab.
 */
using System;
using System.IO;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME.Contact;
using Xunit;

namespace FinApp.Tests
{
    /// <summary>
    /// Contact (BRAROZO.SME.Contact): a customer and a supplier saved and read back through their own classes,
    /// on a company file made by dataLayer.CreateNewDatabase; a bank account's and a contact's note stored once
    /// when saved again or read back and saved; a contact saved in a transaction going with its rollback.
    /// </summary>
    public class ContactTests
    {
        /// <summary>
        /// Builds the address in memory only; as the read-back of Town below shows, it is stored
        /// when the owning contact is saved.
        /// </summary>
        static cAddress Address(string company, string town)
        {
            cAddress address = new cAddress(company);
            address.Description = "Main";
            address.Address1 = "1 High Street";
            address.Town = town;
            return address;
        }

        [Fact]
        public void CustomerIsSavedAndReadBack()
        {
            string company = CompanyFile.New();
            cCustomer customer = new cCustomer(company);
            customer.Code = "ACME";
            customer.Name = "Acme Ltd";
            customer.Email = "sales@acme.test";
            customer.CreditLimit = 2500;
            customer.BalTM = 120.5;
            customer.Addresses.Add(Address(company, "Leeds"));
            // The address added above is saved with the customer; the returned id becomes the
            // ContactID used to read it back.
            int id = customer.Save();
            Assert.Equal("", customer.Message);
            Assert.True(id > 0);

            cCustomer read = new cCustomer(company);
            read.ContactID = id;
            read.Refresh();
            Assert.Equal("ACME", read.Code);
            Assert.Equal("Acme Ltd", read.Name);
            Assert.Equal("sales@acme.test", read.Email);
            Assert.Equal(2500.0, read.CreditLimit);
            Assert.Equal(120.5, read.BalTM);
            // Addresses holds untyped items, so a cast is needed to reach Town.
            Assert.Equal("Leeds", ((cAddress)read.Addresses[0]).Town);

            cCustomerList list = new cCustomerList();
            list.Populate(company);
            Assert.Equal(1, list.Count);
            // The customer list is indexed by code and gives back the same ContactID that Save
            // returned.
            Assert.Equal(id, list["ACME"].ContactID);
        }

        [Fact]
        public void SupplierIsSavedAndReadBack()
        {
            string company = CompanyFile.New();
            cSupplier supplier = new cSupplier(company);
            supplier.Code = "PAPER";
            supplier.Name = "Paper Co";
            supplier.CreditLimit = 800;
            supplier.Addresses.Add(Address(company, "York"));
            int id = supplier.Save();
            Assert.Equal("", supplier.Message);

            cSupplierList list = new cSupplierList();
            list.Populate(company);
            Assert.Equal(1, list.Count);
            // The change is made with BeginEdit and EndEdit on the list item and written by
            // list.Update, the way a grid commits an edited row.
            list[0].BeginEdit();
            list[0].Name = "Paper Company";
            list[0].EndEdit();
            list.Update();

            cSupplier read = new cSupplier(company);
            read.ContactID = id;
            read.Refresh();
            Assert.Equal("Paper Company", read.Name);
            Assert.Equal(800.0, read.CreditLimit);
            Assert.Equal("York", ((cAddress)read.Addresses[0]).Town);
            // Saved back from the supplier list, it is still a supplier and no customer.
            cContact contact = new cContact(company);
            contact.ContactID = id;
            contact.Refresh();
            // cContact reads the same contact row, so its flags show which type the list's update
            // left in place.
            Assert.False(contact.IsCustomer);
            Assert.True(contact.IsSupplier);
        }

        [Fact]
        public void SupplierAndCustomerListsReportARowTheyCannotRead()
        {
            string company = CompanyFile.New();
            foreach (string code in new string[] { "AAA", "BBB" })
            {
                cSupplier supplier = new cSupplier(company);
                supplier.Code = code;
                supplier.Name = code + " Ltd";
                supplier.Save();
                cCustomer customer = new cCustomer(company);
                customer.Code = "C" + code;
                customer.Name = code + " plc";
                customer.Save();
            }
            // A customer saved without balances, as the accountant's import saves a new one, is listed.
            cCustomer imported = new cCustomer(company);
            imported.Code = "CIMP";
            imported.Name = "Imported plc";
            // With isNotSaveBalances set, the customer is saved without balances; the list is
            // still expected to count it, giving 3.
            imported.isNotSaveBalances = true;
            imported.Save();
            cCustomerList customers = new cCustomerList();
            customers.Populate(company);
            Assert.Equal(3, customers.Count);
            using (System.Data.OleDb.OleDbConnection conn = new System.Data.OleDb.OleDbConnection(company))
            {
                conn.Open();
                // Every business-rules row loses its PurchCreditLimit, so both the suppliers and
                // the customers now have a row the lists cannot convert.
                new System.Data.OleDb.OleDbCommand("UPDATE tblBusinessRules SET PurchCreditLimit = NULL", conn).ExecuteNonQuery();
            }

            // As the engine fills its master lists when a company is opened.
            Assert.Throws<FormatException>(() => new cSupplierList().Populate(company));
            // Each list is expected to throw FormatException instead of skipping the unreadable
            // row or giving it a default.
            Assert.Throws<FormatException>(() => new cCustomerList().Populate(company));
        }

        [Fact]
        public void BankListReportsARowItCannotRead()
        {
            string company = CompanyFile.New();
            foreach (string code in new string[] { "AAA", "BBB" })
            {
                cBank bank = new cBank(company);
                bank.Code = code;
                bank.Name = code + " Bank";
                bank.Save();
            }
            using (System.Data.OleDb.OleDbConnection conn = new System.Data.OleDb.OleDbConnection(company))
            {
                conn.Open();
                // Only the row of bank AAA, found through tblContact by its code, is set to NULL;
                // one bad row out of two is enough for the bank list to throw.
                new System.Data.OleDb.OleDbCommand("UPDATE tblBusinessRules SET PurchCreditLimit = NULL WHERE ContactID = (SELECT ContactID FROM tblContact WHERE ContactCode = 'AAA')", conn).ExecuteNonQuery();
            }

            // As the Banks list fills itself.
            Assert.Throws<FormatException>(() => new cBankList().Populate(company));
        }

        /// <summary>
        /// Opens its own connection for each count, so it sees only what has been committed, and
        /// converts the scalar result to int.
        /// </summary>
        static int Count(string company, string sql)
        {
            using (System.Data.OleDb.OleDbConnection conn = new System.Data.OleDb.OleDbConnection(company))
            {
                conn.Open();
                return Convert.ToInt32(new System.Data.OleDb.OleDbCommand(sql, conn).ExecuteScalar());
            }
        }

        [Fact]
        public void BankAccountNoteIsStoredOnce()
        {
            // NewCompany is used because it imports the charts, which lets GetNominalAccount find
            // nominal 6400.
            string company = CompanyFile.NewCompany("Bank Notes Ltd");
            cBank bank = new cBank(company);
            bank.Code = "HSBC";
            bank.Name = "High Street Bank";
            cBankAccount account = new cBankAccount(company);
            // The bank's Save returns its id, which becomes the bank account's ContactID.
            account.ContactID = bank.Save();
            account.NominalAccount = new BRAROZO.SME.Financials.BusinessLogic.appEngine(company, true).GetNominalAccount("6400");
            account.AccountNumber = "12345678";
            account.AddNarrative("Opened", "Branch account");
            account.Save();
            // A second Save of the same account must not add the note again, so the count stays at
            // 1.
            account.Save();
            Assert.Equal(1, Count(company, "SELECT COUNT(*) FROM tblAccountNarrative"));
            // Read back and saved again, as an account is after it is loaded.
            cBankAccount read = new cBankAccount(company);
            read.ContactID = account.ContactID;
            read.NominalAccount = account.NominalAccount;
            // GetNarratives loads the stored note into the fresh instance; the Save after it must
            // treat the note as existing and not insert a copy.
            read.GetNarratives();
            read.Save();
            Assert.Equal(1, Count(company, "SELECT COUNT(*) FROM tblAccountNarrative"));
        }

        [Fact]
        public void ContactNoteIsStoredOnce()
        {
            string company = CompanyFile.New();
            cCustomer customer = new cCustomer(company);
            customer.Code = "ACME";
            customer.Name = "Acme Ltd";
            customer.AddNarrative("Met", "At the show");
            using (System.Data.OleDb.OleDbConnection conn = new System.Data.OleDb.OleDbConnection(company))
            {
                conn.Open();
                System.Data.OleDb.OleDbTransaction transaction = conn.BeginTransaction();
                // Both saves use the caller's connection and transaction, which the test commits
                // itself.
                customer.Save(conn, transaction);
                customer.Save(conn, transaction);
                transaction.Commit();
            }
            Assert.Equal(1, Count(company, "SELECT COUNT(*) FROM tblContactNarrative"));
            cCustomer read = new cCustomer(company);
            read.ContactID = customer.ContactID;
            read.Refresh();
            // Refresh and GetNarratives load the customer as a loaded contact is saved again; the
            // count must stay at 1.
            read.GetNarratives();
            read.Save();
            Assert.Equal(1, Count(company, "SELECT COUNT(*) FROM tblContactNarrative"));
        }

        [Fact]
        public void ContactSavedInATransactionGoesWithItsRollback()
        {
            string company = CompanyFile.New();
            using (System.Data.OleDb.OleDbConnection conn = new System.Data.OleDb.OleDbConnection(company))
            {
                conn.Open();
                System.Data.OleDb.OleDbTransaction transaction = conn.BeginTransaction();
                // Built on the open connection and transaction, so its Save takes part in them.
                cContact contact = new cContact(conn, transaction);
                contact.Code = "ACME";
                contact.Name = "Acme Ltd";
                contact.Addresses.Add(Address(company, "Leeds"));
                Assert.True(contact.Save() > 0);
                // The rollback must remove both the contact and its address; both tables are
                // counted once the connection is closed.
                transaction.Rollback();
            }
            Assert.Equal(0, Count(company, "SELECT COUNT(*) FROM tblContact WHERE ContactCode = 'ACME'"));
            Assert.Equal(0, Count(company, "SELECT COUNT(*) FROM tblAddress"));
        }

        [Fact]
        public void CancelledAddressEditPutsTheOldValuesBack()
        {
            // An empty connection string is enough here because the edits never reach the
            // database.
            cAddress address = Address("", "Leeds");
            // A grid begins the edit again for each cell it edits.
            address.BeginEdit();
            address.Town = "York";
            // This second BeginEdit must not replace the values saved by the first one, since
            // CancelEdit is expected to restore Leeds, not York.
            address.BeginEdit();
            address.Address1 = "2 Low Lane";
            address.CancelEdit();
            Assert.Equal("Leeds", address.Town);
            Assert.Equal("1 High Street", address.Address1);
        }

        [Fact]
        public void DetailRemittancesReportShowsTheRemittancesInItsRemittancesSubreport()
        {
            string connection = CompanyFile.NewCompany("Remit Ltd");
            // The chart and monthly periods from NewCompany let the posting find nominals 4000 and
            // 6400 and a period for its date.
            BRAROZO.SME.Financials.BusinessLogic.appEngine engine = new BRAROZO.SME.Financials.BusinessLogic.appEngine(connection, true);
            int bank = engine.GetNominalAccount("6400").AccountID;
            BRAROZO.SME.Ledger.cJournalList receipts = new BRAROZO.SME.Ledger.cJournalList();
            BRAROZO.SME.Ledger.cJournalItem receipt = new BRAROZO.SME.Ledger.cJournalItem(connection);
            receipt.TransDate = new DateTime(2026, 3, 31);
            receipt.NominalAccount = engine.GetNominalAccount("4000");
            receipt.VATCode = engine.GetVatCode(1);
            // Both the amount (120) and its VAT (20) are set directly, not worked out from the VAT
            // code.
            receipt.BaseAmount = 120;
            receipt.BaseVATAmount = 20;
            receipts.Add(receipt);
            // The test expects -1 from a successful bank posting against the 6400 account.
            Assert.Equal(-1, engine.PostBankTransaction(false, receipts, bank, engine.LookupCodes.Counters.BankCount, true));

            // BankRec.rpt, the layout that ships, reads the remittances in its Remittances subreport.
            cContactReports.BankReconciliationReportRemittances report =
                new cContactReports.BankReconciliationReportRemittances(connection, CompanyFile.Bin, bank);
            // dTable holds the rows the report reads; the single receipt must give exactly one
            // remittance.
            System.Data.DataTable remittances = report.dTable;
            Assert.Equal(1, remittances.Rows.Count);
            CrystalDecisions.Windows.Forms.CrystalReportViewer viewer = new CrystalDecisions.Windows.Forms.CrystalReportViewer();
            viewer.ReportSource = report.Report;
            System.Windows.Forms.TabPage page = null;
            // The viewer's tab controls are searched for the page titled with the subreport and
            // its query; if several pages match, the last one is kept.
            foreach (System.Windows.Forms.Control control in viewer.Controls)
                if (control is System.Windows.Forms.TabControl)
                    foreach (System.Windows.Forms.TabPage each in ((System.Windows.Forms.TabControl)control).TabPages)
                        if (each.Text == "Remittances: qrySelectBankRecsRemittances")
                            page = each;
            Assert.NotNull(page);
            // The page's first control is a grid bound to a DataView of the subreport's rows,
            // which is compared with dTable by LedgerID.
            System.Data.DataView rows = (System.Data.DataView)((System.Windows.Forms.DataGridView)page.Controls[0]).DataSource;
            Assert.Equal(1, rows.Count);
            Assert.Equal(remittances.Rows[0]["LedgerID"].ToString(), rows[0]["LedgerID"].ToString());
        }
    }
}
