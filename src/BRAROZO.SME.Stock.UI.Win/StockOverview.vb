Option Strict Off
Option Explicit On

Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.Win.Tools

''' <summary>
''' Overview panel of the Stock group, as its siblings: a themed header and the help file beside
''' the executable. FinApp sets AppEngine and WindowsManager before it is shown.
''' </summary>
Public Class StockOverview

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private m_AppEngine As Financials.BusinessLogic.appEngine
    Private m_oForms As finWindowsManager

    Property AppEngine() As Financials.BusinessLogic.appEngine
        Get
            Return m_AppEngine
        End Get
        Set(ByVal Value As Financials.BusinessLogic.appEngine)
            m_AppEngine = Value
        End Set
    End Property

    Property WindowsManager() As finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    Private Sub StockOverview_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Set the control back colors
        Me.BackColor = BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.BackColor

        OverviewHeader1.Text = "Stock"
        OverviewHeader1.Image = Images.Image(ImageName.Stock, ImageSize.Large)

        HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)

        If m.Msg = &H31A Then 'WM_THEMECHANGED
            Me.BackColor = BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.BackColor
        End If
    End Sub

End Class
