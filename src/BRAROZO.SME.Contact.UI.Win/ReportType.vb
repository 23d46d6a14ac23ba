''' <summary>
''' Numbered codes 1 to 15 for customer, supplier, turnover, aged-balance and nominal
''' control-account reports.
''' </summary>
Public Enum ReportType
    Cust_Ledger = 1
    Cust_Statement = 2
    Supp_Ledger = 3
    Supp_Remiitance = 4
    Cust_History = 5
    Supp_History = 6
    Cust_List = 7
    Supp_List = 8
    Sales_Turnover = 9
    Purchase_Turnover = 10
    Aged_Debtors = 11
    Aged_Creditors = 12
    Nominal_Control_Accounts = 13
    Cust_List_Detailed = 14
    Supp_List_Detailed = 15
End Enum
