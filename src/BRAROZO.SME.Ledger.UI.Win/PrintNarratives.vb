''' <summary>
''' Narratives print choice; "Don't Print Narratives" starts checked.
''' </summary>
Public Class PrintNarratives

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

End Class
