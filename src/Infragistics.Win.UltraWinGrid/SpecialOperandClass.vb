' Holds an operand's text together with whether it is a regular expression or a wildcard pattern;
' both are fixed at construction because neither has a setter.
#Region "Using directives"

Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Security.Permissions

Imports Infragistics.Win
Imports Infragistics.[Shared]

#End Region ' Using directives

Friend Class SpecialOperandClass
    Friend Sub New(ByVal operandType As SpecialOperandType, ByVal val As String)
        Me.val = val
        Me.operandTypeValue = operandType
    End Sub

    Friend ReadOnly Property OperandType() As SpecialOperandType
        Get
            Return Me.operandTypeValue
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' A Nothing value passed to the constructor comes back as an empty string, so ToString
        ' never returns Nothing to callers.
        If Me.val Is Nothing Then
            Return ""
        Else
            Return Me.val
        End If
    End Function

    Friend Enum SpecialOperandType
        Regex = 0
        Wildcard = 1
    End Enum

    Private operandTypeValue As SpecialOperandType

    Private val As String
End Class
