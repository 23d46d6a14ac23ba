Option Explicit On
Option Strict On
''' <summary>
''' Hosts LocateCentralDB. Its buttons close the dialog with OK for Locate and Abort for Cancel.
''' </summary>
Public Class LocateCentralDBDialog
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class
