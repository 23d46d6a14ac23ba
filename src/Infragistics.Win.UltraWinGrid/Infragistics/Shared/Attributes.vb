' Two attributes resolve property-grid category and description text from the grid's string
' resources instead of showing the given text as written. Both look the text up through
' SR.GetUncustomizedString, so any resource customizer is bypassed and only the built-in resources
' are used.
Imports Infragistics.Win.UltraWinGrid
Imports System.ComponentModel
Imports Infragistics.Shared

Namespace Global.Infragistics.Shared

    ''' -----------------------------------------------------------------------------
    ''' Class	 : Shared.LocalizedCategoryAttribute
    ''' -----------------------------------------------------------------------------
    <AttributeUsage(AttributeTargets.All, AllowMultiple:=False, Inherited:=True)> _
    Friend NotInheritable Class LocalizedCategoryAttribute
        Inherits CategoryAttribute

        Public Sub New(ByVal category As String)
            MyBase.New(category)
        End Sub 'New

        ''' <summary>
        ''' CategoryAttribute calls this with the name given to the constructor. If the lookup
        ''' returns Nothing, the base class keeps showing that name unchanged.
        ''' </summary>
        Protected Overrides Function GetLocalizedString( ByVal value As String ) As String
            Return SR.GetUncustomizedString(value)
        End Function 'GetLocalizedString
    End Class 'LocalizedCategoryAttribute


    ''' -----------------------------------------------------------------------------
    ''' Class	 : Shared.LocalizedDescriptionAttribute
    ''' -----------------------------------------------------------------------------
    <AttributeUsage(AttributeTargets.All, AllowMultiple:=False, Inherited:=True)> _
    Friend NotInheritable Class LocalizedDescriptionAttribute
        Inherits DescriptionAttribute

        Private loaded As Boolean = False

        Public Sub New(ByVal description As String)
            MyBase.New(description)
        End Sub 'New

        Public Overrides ReadOnly Property Description() As String
            Get
                ' The lookup runs only on the first read and then overwrites DescriptionValue with
                ' the result. The flag stops later reads from using the already translated text as
                ' a resource key.
                If (Not Me.loaded) Then
                    Me.loaded = True

                    ' Call SR.GetUncustomizedString because this is also 
                    ' a replacement for the regular DescriptionAttribute and
                    ' we do not want to change to behavior of the property grid
                    '
                    Me.DescriptionValue = SR.GetUncustomizedString(MyBase.Description)
                End If

                Return MyBase.Description
            End Get
        End Property 'Description

    End Class 'LocalizedDescriptionAttribute

End Namespace
