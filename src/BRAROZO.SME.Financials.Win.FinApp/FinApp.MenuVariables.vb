Imports Microsoft.VisualBasic.ControlChars
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Licensing
Imports System.Data.SqlClient
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Shared
Imports Infragistics.Win
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Licences.UI.Win
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Codes.UI.Win
Imports BRAROZO.SME.Reports.UI.Win

Partial Public Class FinApp
    Inherits System.Windows.Forms.Form

#Region "Member Variables - Customers Menu"


#End Region

#Region "Member Variables - Suppliers Menu"


#End Region

#Region "Member Variables - Stock Menu"


#End Region

#Region "Member Variables - Bank Menu"


#End Region

#Region "Member Variables - Nominal Menu"




#End Region

#Region "Member Variables - Period End Menu"


#End Region

End Class
