Imports System.Reflection

' Application.CompanyName, ProductName and ProductVersion come from these attributes; the settings
' and log folders are named after the company name.
<Assembly: AssemblyTitle("BRAROZO.SME.Financials.Win.FinApp")>
<Assembly: AssemblyCompany("BRAROZO")>
<Assembly: AssemblyProduct("BRAROZO Bookkeeping")>
<Assembly: AssemblyVersion("1.0.0.0")>
<Assembly: AssemblyFileVersion("1.0.0.0")>
