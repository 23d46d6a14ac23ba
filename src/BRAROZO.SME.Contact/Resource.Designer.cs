namespace BRAROZO.SME.Contact {
    internal class Resource {
        public Resource() {
        }
        
        public static string LastChange {
            get {
                return "LastChange";
            }
        }
        
        public static string AddressID {
            get {
                return "AddressID";
            }
        }
        
        public static string Description {
            get {
                return "Description";
            }
        }
        
        public static string Address1 {
            get {
                return "Address1";
            }
        }
        
        public static string Address2 {
            get {
                return "Address2";
            }
        }
        
        public static string Address3 {
            get {
                return "Address3";
            }
        }
        
        public static string Town {
            get {
                return "Town";
            }
        }

        public static string County {
            get {
                return "County";
            }
        }

        public static string PostCode {
            get {
                return "PostCode";
            }
        }
        
        public static string Country {
            get {
                return "Country";
            }
        }
        
        public static string AddressContact {
            get {
                return "AddressContact";
            }
        }
        
        public static string Telephone {
            get {
                return "Telephone";
            }
        }
        
        public static string Fax {
            get {
                return "Fax";
            }
        }
        
        public static string Email {
            get {
                return "Email";
            }
        }
        
        public static string IsDefault {
            get {
                return "IsDefault";
            }
        }
        
        public static string altTelephone {
            get {
                return "AddressTelephone";
            }
        }
        
        public static string altFax {
            get {
                return "AddressFax";
            }
        }
        
        public static string altEmail {
            get {
                return "AddressEmail";
            }
        }
        
        public static string SelectBankRecRemittances {
            get {
                return "qrySelectBankRecsRemittances";
            }
        }

        public static string SelectBankRecReceipts {
            get {
                return "qrySelectBankRecsReceipts";
            }
        }

        public static string InsertAddress {
            get {
                return "qryInsertIntoAddress";
            }
        }
        
        public static string UpdateAddress {
            get {
                return "qryUpdateAddress";
            }
        }
        
        public static string SelectContactAddresses {
            get {
                return "qrySelectAddressbyContactID";
            }
        }
        
        public static string SelectAddress {
            get {
                return "qrySelectAddressbyAddressID";
            }
        }
        
        public static string paramAddressID {
            get {
                return "pnAddressID";
            }
        }
        
        public static string paramDescription {
            get {
                return "psDescription";
            }
        }
        
        public static string paramAddress1 {
            get {
                return "psAddress1";
            }
        }
        
        public static string paramAddress2 {
            get {
                return "psAddress2";
            }
        }
        
        public static string paramAddress3 {
            get {
                return "psAddress3";
            }
        }

        public static string paramTown {
            get {
                return "psTown";
            }
        }

        public static string paramCounty {
            get {
                return "psCounty";
            }
        }

        public static string paramPostCode {
            get {
                return "psPostCode";
            }
        }
        
        public static string paramCountry {
            get {
                return "psCountry";
            }
        }
        
        public static string paramAddressContact {
            get {
                return "psAddressContact";
            }
        }
        
        public static string paramTelephone {
            get {
                return "psTelephone";
            }
        }
        
        public static string paramFax {
            get {
                return "psFax";
            }
        }
        
        public static string paramEmail {
            get {
                return "psEmail";
            }
        }
        
        public static string paramIsDefault {
            get {
                return "psIsDefault";
            }
        }
        
        public static string BalanceType {
            get {
                return "BalanceType";
            }
        }
        
        public static string BalTM {
            get {
                return "BalTM";
            }
        }
        
        public static string BalM1 {
            get {
                return "BalM1";
            }
        }
        
        public static string BalM2 {
            get {
                return "BalM2";
            }
        }
        
        public static string BalM3 {
            get {
                return "BalM3";
            }
        }
        
        public static string BalNow {
            get {
                return "BalNow";
            }
        }

        public static string ToYTD {
            get {
                return "ToYTD";
            }
        }

        public static string ToLY {
            get {
                return "ToLY";
            }
        }

        public static string ToAT {
            get {
                return "ToAT";
            }
        }

        public static string ToTM {
            get {
                return "ToTM";
            }
        }

        public static string ToEE {
            get {
                return "ToEE";
            }
        }

        public static string Unallocated {
            get {
                return "Unallocated";
            }
        }

        public static string InsertBalances {
            get {
                return "qryInsertIntoBalances";
            }
        }
        
        public static string UpdateBalances {
            get {
                return "qryUpdateBalances";
            }
        }
        
        public static string paramBalanceType {
            get {
                return "psBalanceType";
            }
        }
        
        public static string paramBalTM {
            get {
                return "pcurBalTM";
            }
        }
        
        public static string paramBalM1 {
            get {
                return "pcurBalM1";
            }
        }

        public static string paramBalM2 {
            get {
                return "pcurBalM2";
            }
        }

        public static string paramBalM3 {
            get {
                return "pcurBalM3";
            }
        }

        public static string paramBalNow {
            get {
                return "pcurBalNow";
            }
        }

        public static string paramToYTD {
            get {
                return "pcurToYTD";
            }
        }

        public static string paramToLY {
            get {
                return "pcurToLY";
            }
        }

        public static string paramToAT {
            get {
                return "pcurToAT";
            }
        }

        public static string paramToTM {
            get {
                return "pcurToTM";
            }
        }

        public static string paramToEE {
            get {
                return "pcurToEE";
            }
        }

        public static string paramUnallocated {
            get {
                return "pcurUnallocated";
            }
        }

        public static string SortCode {
            get {
                return "SortCode";
            }
        }
        
        public static string AccountNumber {
            get {
                return "AccountNumber";
            }
        }
        
        public static string AccountType {
            get {
                return "AccountType";
            }
        }
        
        public static string CurrentBalance {
            get {
                return "CurrentBalance";
            }
        }
        
        public static string ReconciledBalance {
            get {
                return "ReconciledBalance";
            }
        }
        
        public static string RollNo {
            get {
                return "RollNumber";
            }
        }

        public static string TransactionsPosted {
            get {
                return "TransactionsPosted";
            }
        }
        
        public static string InsertBankAccount {
            get {
                return "qryInsertIntoBankAccount";
            }
        }
        
        public static string UpdateBankAccount {
            get {
                return "qryUpdateBankAccount";
            }
        }
        
        public static string AccountNominalID {
            get {
                return "AccountNominalID";
            }
        }
        
        public static string paramSortCode {
            get {
                return "psSortCode";
            }
        }
        
        public static string paramAccountNumber {
            get {
                return "psAccNo";
            }
        }
        
        public static string paramAccountType {
            get {
                return "psAccountType";
            }
        }
        
        public static string paramCurrentBalance {
            get {
                return "pcurCurBal";
            }
        }
        
        public static string paramReconciledBalance {
            get {
                return "pcurRecBal";
            }
        }
        
        public static string paramRollNo {
            get {
                return "psRollNo";
            }
        }
        
        public static string paramTransactionsPosted {
            get {
                return "pbTransactionsPosted";
            }
        }
        
        public static string Cat1 {
            get {
                return "Cat1";
            }
        }
        
        public static string Cat2 {
            get {
                return "Cat2";
            }
        }
        
        public static string VATNumber {
            get {
                return "VatNumber";
            }
        }
        
        public static string EECCode {
            get {
                return "EECCode";
            }
        }
        
        public static string CurrCode {
            get {
                return "CurrCode";
            }
        }
        
        public static string PurchCreditLimit {
            get {
                return "PurchCreditLimit";
            }
        }
        
        public static string SalesCreditLimit {
            get {
                return "SalesCreditLimit";
            }
        }
        
        public static string PSDiscount {
            get {
                return "PSDisc";
            }
        }
        
        public static string NominalID {
            get {
                return "NominalID";
            }
        }

        public static string NominalCode {
            get {
                return "NominalCode";
            }
        }

        public static string NominalDesc {
            get {
                return "Description";
            }
        }

        public static string Group {
            get {
                return "Group";
            }
        }

        public static string SubGroup {
            get {
                return "SubGroup";
            }
        }

        public static string Customer {
            get {
                return "Customer";
            }
        }
        
        public static string Supplier {
            get {
                return "Supplier";
            }
        }
        
        public static string Bank {
            get {
                return "Bank";
            }
        }
        
        public static string ReportingCurrCode {
            get {
                return "ReportingCurrCode";
            }
        }
        
        public static string LastInvoiceDate {
            get {
                return "LastInvoiceDate";
            }
        }
        
        public static string InsertBusinessRules {
            get {
                return "qryInsertIntoBusinessRules";
            }
        }
        
        public static string UpdateBusinessRules {
            get {
                return "qryUpdateBusinessRule";
            }
        }
        
        public static string paramCat1 {
            get {
                return "psCat1";
            }
        }
        
        public static string paramCat2 {
            get {
                return "psCat2";
            }
        }
        
        public static string paramVATNumber {
            get {
                return "psVatNo";
            }
        }
        
        public static string paramEECCode {
            get {
                return "psEECCode";
            }
        }
        
        public static string paramCurrCode {
            get {
                return "psCurrCode";
            }
        }
        
        public static string paramPurchCreditLimit {
            get {
                return "pcurPurchCreditLimit";
            }
        }
        
        public static string paramSalesCreditLimit {
            get {
                return "pcurSalesCreditLimit";
            }
        }
        
        public static string paramPSDiscount {
            get {
                return "psPSDisc";
            }
        }
        
        public static string paramNominalID {
            get {
                return "pnNominalID";
            }
        }
        
        public static string paramCustomer {
            get {
                return "pboolCustomer";
            }
        }
        
        public static string paramSupplier {
            get {
                return "pboolSupplier";
            }
        }
        
        public static string paramBank {
            get {
                return "pboolBank";
            }
        }
        
        public static string paramReportingCurrCode {
            get {
                return "psReportingCurrCode";
            }
        }
        
        public static string paramLastInvoiceDate {
            get {
                return "pdtLastInvoiceDate";
            }
        }
        
        public static string ContactID {
            get {
                return "ContactID";
            }
        }
        
        public static string Code {
            get {
                return "Code";
            }
        }
        
        public static string ContactCode {
            get {
                return "ContactCode";
            }
        }

        public static string Name {
            get {
                return "Name";
            }
        }
        
        public static string altName {
            get {
                return "ContactName";
            }
        }
        
        public static string PrimaryContact {
            get {
                return "PrimaryContact";
            }
        }
        
        public static string ContactPrimary {
            get {
                return "ContactPrimary";
            }
        }

        public static string ContactTelephone {
            get {
                return "ContactTelephone";
            }
        }

        public static string ContactFax {
            get {
                return "ContactFax";
            }
        }

        public static string ContactEmail {
            get {
                return "ContactEMail";
            }
        }
        
        public static string Company {
            get {
                return "Company";
            }
        }
        
        public static string Web {
            get {
                return "Web";
            }
        }
        
        public static string URL {
            get {
                return "URL";
            }
        }
        
        public static string CompanyPeriod {
            get {
                return "CompanyPeriodCount";
            }
        }
        
        public static string InsertContact {
            get {
                return "qryInsertIntoContact";
            }
        }
        
        public static string UpdateContact {
            get {
                return "qryUpdateContact";
            }
        }
        
        public static string paramContactID {
            get {
                return "pnContactID";
            }
        }
        
        public static string paramOldNominalID {
            get {
                return "pnOldNominalID";
            }
        }
        
        public static string paramCode {
            get {
                return "psCode";
            }
        }
        
        public static string paramContactCode {
            get {
                return "psContactCode";
            }
        }

        public static string paramName {
            get {
                return "psName";
            }
        }
        
        public static string paramPrimaryContact {
            get {
                return "psPrimeContact";
            }
        }
        
        public static string paramCompany {
            get {
                return "pboolCompany";
            }
        }
        
        public static string paramWeb {
            get {
                return "psWeb";
            }
        }
        
        public static string paramCompanyPeriod {
            get {
                return "pnPeriodCount";
            }
        }
        
        public static string paramLastChange {
            get {
                return "pnLastChange";
            }
        }
        
        public static string SelectBanksAll {
            get {
                return "qrySelectBanksAll";
            }
        }
        
        public static string SelectBankByID {
            get {
                return "qrySelectBankByContactID";
            }
        }

        public static string SelectBankByContactCode {
            get {
                return "qrySelectBankByContactCode";
            }
        }

        public static string SelectBankAccountByContact {
            get {
                return "qrySelectBankAccountByContactID";
            }
        }

        public static string SelectBankAccountByContactAndNominal {
            get {
                return "qrySelectBankAccountByContactIDAndNominalID";
            }
        }

        public static string SelectBankAccountByNominal {
            get {
                return "qrySelectBankAccountByNominalID";
            }
        }

        public static string SelectBankAccountsAll {
            get {
                return "qrySelectBankAccountsAll";
            }
        }
        
        public static string SelectCompany {
            get {
                return "qrySelectCompany";
            }
        }
        
        public static string SelectContactsAll {
            get {
                return "qrySelectContactsAll";
            }
        }
        
        public static string SelectContactByID {
            get {
                return "qrySelectContactByContactID";
            }
        }

        public static string SelectContactByCode {
            get {
                return "qrySelectContactByContactCode";
            }
        }

        public static string SelectCustomerByContactCode {
            get {
                return "qrySelectCustomerByContactCode";
            }
        }
        
        public static string SelectCustomerByID {
            get {
                return "qrySelectCustomerByContactID";
            }
        }
        
        public static string SelectCustomersAll {
            get {
                return "qrySelectCustomersAll";
            }
        }

        public static string SelectSupplierByContactCode {
            get {
                return "qrySelectSupplierByContactCode";
            }
        }

        public static string SelectSupplierByID {
            get {
                return "qrySelectSupplierByContactID";
            }
        }
        
        public static string SelectSuppliersAll {
            get {
                return "qrySelectSuppliersAll";
            }
        }
        
        public static string SelectMaxAddress {
            get {
                return "qrySelectMaxAddressID";
            }
        }
        
        public static string MaxAddress {
            get {
                return "MaxAddressID";
            }
        }
        
        public static string SelectMaxContact {
            get {
                return "qrySelectMaxContactID";
            }
        }
        
        public static string MaxContact {
            get {
                return "MaxContactID";
            }
        }
        
        public static string SelectAgedDebtors {
            get {
                return "qrySelectAgedDebtors";
            }
        }
        
        public static string SelectAgedCreditors {
            get {
                return "qrySelectAgedCreditors";
            }
        }
        
        public static string SelectAgedContacts {
            get {
                return "qrySelectInvoicePayments";
            }
        }
        
        public static string SelectTurnover {
            get {
                return "qrySelectTurnoverComplex";
            }
        }
        
        public static string SelectDatabaseStats {
            get {
                return "qrySelectDatabaseStats";
            }
        }
        
        public static string DeleteContact {
            get {
                return "qryDeleteContact";
            }
        }
        
        public static string DeleteAddress {
            get {
                return "qryDeleteAddress";
            }
        }
        
        public static string DeleteAccount {
            get {
                return "qryDeleteAccount";
            }
        }
        
        public static string InsertNarrative {
            get {
                return "qryInsertIntoContactNarrative";
            }
        }
        
        public static string SelectNarrative {
            get {
                return "qrySelectContactNarrative";
            }
        }
        
        public static string InsertAccountNarrative {
            get {
                return "qryInsertIntoAccountNarrative";
            }
        }
        
        public static string SelectAccountNarrative {
            get {
                return "qrySelectBankAccountNarrative";
            }
        }
    }
}
