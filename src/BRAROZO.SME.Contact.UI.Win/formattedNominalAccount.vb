Imports BRAROZO.SME.Codes

''' <summary>
'''     This class adds a few extra private variables and properties to the 
'''     inherited nominal account class
''' </summary>
Public Class formattedNominalAccount
    Inherits cNominalAccount
    Private m_NominalBalance As Double
    Private m_ConnectionString As String
    Private m_NominalAccount As cNominalAccount


#Region "property calls"

    ''' <summary>
    ''' Property to return or set the balance of an nominal account
    ''' </summary>
    Public Property NominalBalance() As Double
        Get
            Return Me.m_NominalBalance
        End Get
        Set(ByVal Value As Double)
            Me.m_NominalBalance = Value
        End Set
    End Property


    ''' <summary>
    ''' Setting an account copies its Description, AnalysisCode and VATCode onto this object.
    ''' Setting Nothing clears the reference but keeps the previously copied values.
    ''' </summary>
    Public Property NominalAccount() As cNominalAccount
        Get
            Return Me.m_NominalAccount
        End Get
        Set(ByVal Value As cNominalAccount)

            Me.m_NominalAccount = Value
            If Not Me.m_NominalAccount Is Nothing Then

                Description = Me.m_NominalAccount.Description
                AnalysisCode = Me.m_NominalAccount.AnalysisCode
                VATCode = Me.m_NominalAccount.VATCode

            End If

        End Set
    End Property

#End Region

#Region "codes to get info"

    ''' <summary>
    '''     returns the account balance of Nominal account
    ''' </summary>
    Public Function GetAccountBalance() As Double
        ' Stays 0 when no nominal account is set, so callers cannot tell "no account" from a
        ' zero balance.
        Dim dAccountBalance As Double

        If Not Me.NominalAccount Is Nothing Then
            ' A new balance object is built on every call, and the result is not stored in
            ' NominalBalance.
            Dim objAcountBalance As New cNominalAccountBalance(Me.NominalAccount.ConnectionBroker, Me.NominalAccount.AccountID)
            dAccountBalance = objAcountBalance.NomBalance

        End If

        Return dAccountBalance
    End Function

#End Region

End Class
