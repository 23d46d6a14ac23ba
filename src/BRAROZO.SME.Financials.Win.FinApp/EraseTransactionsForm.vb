''' <summary>
''' Hosts EraseDatabase1, whose designer leaves engine, manager and groups as Nothing.
''' </summary>
Public Class EraseTransactionsForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

End Class
