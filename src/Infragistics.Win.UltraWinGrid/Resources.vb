''' <summary>
''' Exposes one shared ResourceCustomizer through Resources.Customizer, which returns the instance
''' that ResourceCustomizerLocator creates once in a shared read-only field; Resources has a private
''' constructor.
''' </summary>
Friend Class ResourceCustomizerLocator
    Friend Shared ReadOnly Customizer As Global.Infragistics.[Shared].ResourceCustomizer = New Global.Infragistics.[Shared].ResourceCustomizer()

    Public Sub New()
    End Sub
End Class

Public Class Resources

    Private Sub New()
    End Sub

    Public Shared ReadOnly Property Customizer() As Global.Infragistics.[Shared].ResourceCustomizer
        Get
            Return Global.ResourceCustomizerLocator.Customizer
        End Get
    End Property
End Class
