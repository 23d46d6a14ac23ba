' Supplies the customer overview panel, which on load points its help at bkhelp.chm next to the
' executable, sets its header to "Customers" with the large contact image, and keeps its
' background colour in step with the current visual style.
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Printing
Imports BRAROZO.SME.Financials.Win.WinManager
Imports DataMigration
Imports BRAROZO.SME.Financials.Win.Tools

Public Class CustomerOverview
    Inherits System.Windows.Forms.UserControl

    Private m_AppEngine As BRAROZO.SME.Financials.BusinessLogic.appEngine
    Private m_oForms As finWindowsManager
#Region "Properties"

    Property AppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine
        Get
            AppEngine = m_AppEngine
        End Get

        Set(ByVal Value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
            m_AppEngine = Value
        End Set

    End Property

    Property WindowsManager() As finWindowsManager
        Get

            WindowsManager = m_oForms
        End Get
        Set(ByVal Value As finWindowsManager)
            m_oForms = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' The help file path is built from the startup folder, so bkhelp.chm must be installed beside
    ''' the executable.
    ''' </summary>
    Private Sub CustomerOverview_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"

        'fix the colours
        Me.BackColor = BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.BackColor
        OverviewHeader1.Text = "Customers"
        OverviewHeader1.Image = Images.Image(ImageName.ContactLarge)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' The base handler runs first so normal message processing is never skipped.
        MyBase.WndProc(m)

        ' On a theme change the background is read again, because the visual-style colour can
        ' differ under the new theme.
        If m.Msg = &H31A Then 'WM_THEMECHANGED
            'Set the styles for the control
            Me.BackColor = BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.BackColor
        End If

    End Sub

End Class
