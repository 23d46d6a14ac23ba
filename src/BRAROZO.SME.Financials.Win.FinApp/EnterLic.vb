''' <summary>
''' Hosts LicenceEntry1, whose AppEngin and Licence start as Nothing.
''' </summary>
Public Class EnterLic
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class
