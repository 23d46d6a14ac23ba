Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.CustomExceptions
''' <summary>
''' Under ShowDialog, OK closes the dialog returning DialogResult.OK, and Abort returning
''' DialogResult.Abort.
''' </summary>
Public Class LicEntry
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

End Class
