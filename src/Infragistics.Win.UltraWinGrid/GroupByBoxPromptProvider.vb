#Region "GroupByBoxPromptProvider class"
''' <summary>
''' Called by GroupByBoxUIElement when it needs the TextElement to provide text for the element
''' </summary>
Friend Class GroupByBoxPromptProvider
    Inherits Infragistics.Win.TextProviderBase

    ''' <summary>
    ''' Keeps the element so that GetText can reach the box on each call.
    ''' </summary>
    Friend Sub New(ByVal groupByBoxElement As GroupByBoxUIElement)
        MyBase.New(groupByBoxElement)

        Me.groupByBoxElement = groupByBoxElement
    End Sub

    Private groupByBoxElement As GroupByBoxUIElement = Nothing

    Private ReadOnly Property GroupByBox() As GroupByBox
        Get

            If Nothing Is Me.groupByBoxElement Then
                Return Nothing
            End If

            Return Me.groupByBoxElement.GroupByBox
        End Get
    End Property

    ''' <summary>
    ''' Returns the box's Prompt, or an empty string when the element or its box is missing.
    ''' </summary>
    Public Overrides Function GetText(ByVal element As Infragistics.Win.DependentTextUIElement) As String

        If Nothing Is Me.GroupByBox Then
            Return String.Empty
        End If

        Return Me.GroupByBox.Prompt
    End Function

End Class
#End Region
