Option Strict On
Option Explicit On 

Partial Public Class LicEntry

    ''' <summary>
    ''' Builds the fixed-size licence dialog with LicenceEntry1, its only control.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class
