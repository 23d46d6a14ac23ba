Namespace Serialization

    ''<summary>
    '' Binder class
    ''</summary>
    Public Class Binder
        Inherits Infragistics.Win.Serialization.Binder

#Region "Constructor"
        ''<summary>
        ''Constructor
        ''</summary>
        Public Sub New()
            MyBase.New()
        End Sub

#End Region 'Constructor

#Region "BindToType"

        ''<summary>
        ''Called to get the type being deserialized
        ''</summary>
        ''<param name="assemblyName">the full name of the assembly, including its version info</param>
        ''<param name="typeName">the name of the type</param>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            ' A missing assembly name, or one outside the grid assembly, goes to the base binder
            ' unchanged.
            If Nothing Is assemblyName OrElse Not assemblyName.StartsWith("Infragistics.Win.UltraWinGrid") Then
                Return MyBase.BindToType(assemblyName, typeName)
            End If

            Dim returnedType As Type = Nothing

            Try
                ' Grid type names are rebound to the grid assembly loaded now, whichever build
                ' wrote the data. The constant below is used only if this lookup throws.
                assemblyName = GetType(UltraGridBase).Assembly.FullName
            Catch
                assemblyName = "Infragistics.Win.UltraWinGrid.v3.1"
            End Try

            returnedType = Type.GetType(String.Format("{0}, {1}", typeName, assemblyName))

            ' in case we still didn't get the type try our original get
            If returnedType Is Nothing Then
                ' The base binder receives the replaced assembly name, not the one from the
                ' stream.
                Return MyBase.BindToType(assemblyName, typeName)
            End If

            Return returnedType
        End Function

#End Region 'BindToType

    End Class 'Binder

End Namespace
