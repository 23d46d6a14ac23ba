' Wraps a cBankAccount with display text for its bank name, nominal code, nominal description and
' balance. A caller sets BankAccount and then calls FormatMyself, which copies the wrapped
' account's fields onto this object. It then fills the nominal fields from that account's nominal
' account and looks up the bank name for its contact. GetNominalCode, GetNominalDescription and
' GetBank each store what they find in the matching private field as well as returning it, so they
' can also be called on their own.
Imports BRAROZO.SME.Codes
Public Class formattedBankAccount
    Inherits cBankAccount
    Private m_BankName As String
    Private m_NominalCode As String
    Private m_NominalDescription As String
    Private m_NominalAccount As cNominalAccount
    ''' <summary>
    ''' Source account read by FormatMyself; until it is set, FormatMyself changes nothing.
    ''' </summary>
    Private m_BankAccount As cBankAccount
    Private m_CurrentBalanceText As String

#Region "property calls"
    Public Property BankAccount() As cBankAccount
        Get
            Return Me.m_BankAccount
        End Get
        Set(ByVal Value As cBankAccount)
            Me.m_BankAccount = Value
        End Set
    End Property

    Public Property BankName() As String
        Get
            Return Me.m_BankName
        End Get
        Set(ByVal Value As String)
            Me.m_BankName = Value
        End Set
    End Property

    Public Property NominalCode() As String
        Get
            Return Me.m_NominalCode
        End Get
        Set(ByVal Value As String)
            Me.m_NominalCode = Value
        End Set
    End Property

    Public Property NominalDescription() As String
        Get
            Return Me.m_NominalDescription
        End Get
        Set(ByVal Value As String)
            Me.m_NominalDescription = Value
        End Set
    End Property

    Public Property CurrentBalanceText() As String
        Get
            Return Me.m_CurrentBalanceText
        End Get
        Set(ByVal Value As String)
            Me.m_CurrentBalanceText = Value
        End Set
    End Property

#End Region

#Region "codes to get info"

    Public Sub New(ByVal connectString As String)
        MyBase.New(connectString)
    End Sub

    ''' <summary>
    '''     This function sets the current nominal code
    ''' </summary>
    Public Function GetNominalCode(ByVal nomAcc As cNominalAccount) As String

        ' nomAcc must not be Nothing, or reading AnalysisCode throws a NullReferenceException.
        Dim strNoCode As String = nomAcc.AnalysisCode
        Me.m_NominalCode = strNoCode
        Return strNoCode

    End Function
    ''' <summary>
    '''     This function sets the current nominal description
    ''' </summary>
    Public Function GetNominalDescription(ByVal nomAcc As cNominalAccount) As String

        Dim strNoDesc As String = nomAcc.Description
        Me.m_NominalDescription = strNoDesc
        Return strNoDesc

    End Function

    ''' <summary>
    '''     This function sets the current bank name
    ''' </summary>
    Public Function GetBank(ByVal iContactID As Integer) As cBank

        Dim bank As cBank
        Dim banks As New cBankList
        ' Loads the banks linked to the contact through this object's ConnectionBroker, so the
        ' broker must already be set.
        banks.Populate(ConnectionBroker, iContactID)
        ' Only the first bank is used; with an empty list bank stays Nothing and the stored bank
        ' name keeps its old value.
        If banks.Count > 0 Then
            bank = CType(banks.Item(0), cBank)
        End If

        If Not bank Is Nothing Then
            Me.m_BankName = bank.Name
        End If
        Return bank

    End Function


    ''' <summary>
    '''     This function copies the bankaccount and all the extra
    '''     information into the correct variables
    ''' </summary>

    Public Function FormatMyself() As Object

        ' Without a wrapped account no field is touched, so every property keeps its earlier
        ' value.
        If Not Me.m_BankAccount Is Nothing Then

            Me.AccountNumber = Me.m_BankAccount.AccountNumber
            Me.CancelDelete = Me.m_BankAccount.CancelDelete
            ' The broker and contact ID are copied before GetBank runs below, because GetBank
            ' reads both of them from this object.
            Me.ConnectionBroker = Me.m_BankAccount.ConnectionBroker
            Me.ContactID = Me.m_BankAccount.ContactID
            Me.CurrentBalance = Me.m_BankAccount.CurrentBalance
            Me.HasChanged = Me.m_BankAccount.HasChanged
            Me.IsEditing = Me.m_BankAccount.IsEditing
            Me.IsNew = Me.m_BankAccount.IsNew
            Me.LastChange = Me.m_BankAccount.LastChange
            Me.Narrative = Me.m_BankAccount.Narrative
            Me.NewRecord = Me.m_BankAccount.NewRecord
            Me.NominalAccount = Me.m_BankAccount.NominalAccount
            Me.Pessimistic = Me.m_BankAccount.Pessimistic
            Me.ReconciledBalance = Me.m_BankAccount.ReconciledBalance
            Me.RollNumber = Me.m_BankAccount.RollNumber
            Me.SortCode = Me.m_BankAccount.SortCode
            ' The wrapped account's NominalAccount must be set here, since both lookups read its
            ' properties directly.
            Me.m_NominalCode = Me.GetNominalCode(Me.m_BankAccount.NominalAccount)
            Me.m_NominalDescription = Me.GetNominalDescription(Me.m_BankAccount.NominalAccount)
            ' The contact ID copied above picks which banks are loaded, e.g. contact 42 gives the
            ' name of contact 42's first bank.
            Dim myBank As cBank = Me.GetBank(Me.ContactID)
            If Not myBank Is Nothing Then
                Me.m_BankName = myBank.Name
            End If

        End If

    End Function

#End Region

End Class
