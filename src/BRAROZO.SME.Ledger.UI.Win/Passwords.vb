Imports System.Windows.Forms

Public Class Passwords

    Private m_PasswordType As PasswordType

#Region " Properties... " '=================================================================================================

    ''' <summary>
    ''' Only stored here; this class never passes it on to NominalPasswords1, which the designer
    ''' sets to 0.
    ''' </summary>
    Public Property PasswordType() As PasswordType
        Get
            Return m_PasswordType
        End Get
        Set(ByVal Value As PasswordType)
            m_PasswordType = Value
        End Set
    End Property

#End Region 'Properties ====================================================================================================

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

End Class
