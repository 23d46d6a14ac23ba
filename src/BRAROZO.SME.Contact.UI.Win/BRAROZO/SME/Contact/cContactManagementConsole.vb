' Part of a Windows Forms console class that holds a licensing company and a search string as
' private state, and declares an event that passes a company to its handlers.
Imports BRAROZO.SME.Contact.UI.Win
Imports System.Web
Imports Microsoft.VisualBasic
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data.OleDb


Imports Infragistics.Win.UltraWinDataSource
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB
Imports Infragistics.Win.UltraWinGrid
Imports BRAROZO.ExtendedControlsVB

Namespace Global.BRAROZO.SME.Contact
    Partial Public Class cContactManagementConsole
        Inherits System.Windows.Forms.Form

#Region "Declarations"
        ''' <summary>
        ''' Company held by the form; it starts as Nothing until assigned.
        ''' </summary>
        Private m_Company As BRAROZO.SME.Licensing.Company
        ''' <summary>
        ''' Search text held by the form; as a String field it starts as Nothing rather than an
        ''' empty string.
        ''' </summary>
        Private m_SearchText As String
#End Region

        ''' <summary>
        ''' Handlers receive the Licensing.Company that the console reports as selected.
        ''' </summary>
        Public Event SelectedContactChanged(ByVal selectedCompany As BRAROZO.SME.Licensing.Company)
    End Class
End Namespace
