' SR is a lazily created singleton that wraps one ResourceManager for the grid assembly's string
' table. Every GetString and GetUncustomizedString overload fills in a Nothing culture or Nothing
' arguments and then funnels into GetStringHelper. GetString first asks the resource customizer
' for a replacement; GetUncustomizedString skips that step. Only when no replacement is found is
' the resource table read. GetObject reads the table directly and never consults the customizer.
Imports Infragistics.Win.UltraWinGrid
Imports System.Resources
Imports System.Globalization

Namespace Global.Infragistics.Shared

    Friend NotInheritable Class SR
        Private Sub New()
            Dim baseName As String = "Infragistics.Win.UltraWinGrid.strings"
            ' The ResourceManager looks the base name up in the assembly that declares SR.
            Me.resources = New ResourceManager(baseName, Me.GetType().Assembly)
        End Sub 'New

        Private Shared loader As SR = Nothing

        Dim resources As ResourceManager = Nothing

        Private Shared Function GetLoader() As SR
            ' The outer check avoids taking the lock once the loader exists. The inner check stops
            ' two threads that both saw Nothing from each creating a separate instance.
            If loader Is Nothing Then
                SyncLock GetType(SR)
                    If loader Is Nothing Then
                        loader = New SR
                    End If
                End SyncLock
            End If

            Return loader
        End Function 'GetLoader

        Public Shared Function GetString( ByVal name As String ) As String
            Return SR.GetString( CType(Nothing, CultureInfo), name )
        End Function 'GetString

        Public Shared Function GetString( ByVal name As String, ByVal ParamArray args() As Object ) As String
            Return SR.GetString( CType(Nothing, CultureInfo), name, args )
        End Function 'GetString

        Public Shared Function GetString( ByVal culture As CultureInfo, ByVal name As String ) As String
            Return SR.GetString( culture, name, CType(Nothing, Object()) )
        End Function 'GetString

        Public Shared Function GetString( ByVal culture As CultureInfo, ByVal name As String, ByVal ParamArray args() As Object ) As String
            Return SR.GetStringHelper( True, culture, name, args )
        End Function 'GetString

        ''' <summary>
        ''' When allowCustomizedStrings is True, a non-Nothing string from the customizer wins and
        ''' the resource table is never read. A Nothing from the customizer, or a False flag, falls
        ''' through to the resource lookup.
        ''' </summary>
        Private Shared Function GetStringHelper( ByVal allowCustomizedStrings As Boolean, ByVal culture As CultureInfo, ByVal name As String, ByVal ParamArray args() As Object ) As String
            Dim overridenString As String = Nothing
            If allowCustomizedStrings Then
                overridenString = Global.ResourceCustomizerLocator.Customizer.GetCustomizedString(name)
            End If

            ' only get the string from the resources if it wasn't customized
            If Nothing Is overridenString Then
                Dim sys As SR = SR.GetLoader
                If ( sys Is Nothing ) Then
                    Return Nothing
                End If

                ' A Nothing culture makes ResourceManager use the current UI culture. A name that
                ' is not in the table yields Nothing.
                overridenString = sys.resources.GetString( name, culture )
            End If

            ' Formatting happens only when at least one argument is passed, so a resource text
            ' with braces comes back unformatted when there are no arguments. The Nothing provider
            ' makes String.Format use the current culture.
            If ( Not args Is Nothing AndAlso args.Length > 0 ) Then
                Return [String].Format( CType(Nothing, IFormatProvider), overridenString, args )
            End If

            Return overridenString
        End Function 'GetStringHelper


        Public Shared Function GetUncustomizedString(ByVal name As String) As String
            Return SR.GetUncustomizedString(CType(Nothing, CultureInfo), name)
        End Function

        Public Shared Function GetUncustomizedString(ByVal name As String, ByVal ParamArray args() As Object) As String
            Return SR.GetUncustomizedString(CType(Nothing, CultureInfo), name, args)
        End Function

        Public Shared Function GetUncustomizedString(ByVal culture As CultureInfo, ByVal name As String) As String
            Return SR.GetUncustomizedString(culture, name, CType(Nothing, Object()))
        End Function

        Public Shared Function GetUncustomizedString(ByVal culture As CultureInfo, ByVal name As String, ByVal ParamArray args() As Object) As String
            Return SR.GetStringHelper(False, culture, name, args)
        End Function

        Public Shared Function [GetObject]( ByVal name As String ) As Object
            Return SR.[GetObject]( CType(Nothing, CultureInfo), name )
        End Function '[GetObject]

        ''' <summary>
        ''' This reads resources directly and ignores any customizer.
        ''' </summary>
        Public Shared Function [GetObject]( ByVal culture As CultureInfo, ByVal name As String ) As Object
            Dim sys As SR = SR.GetLoader
            If ( sys Is Nothing ) Then
                Return Nothing
            End If

            Return sys.resources.[GetObject]( name, culture )
        End Function '[GetObject]
    End Class 'SR

End Namespace
