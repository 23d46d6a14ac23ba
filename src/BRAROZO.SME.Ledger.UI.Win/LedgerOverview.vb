' Shows the nominal ledger overview, giving it the shared visual-style background, a "Nominal"
' header with its image, and F1 help that opens one topic in a help file beside the executable.
' The app engine and windows manager properties only hold references that callers set; nothing in
' this class reads them.
Option Strict Off
Option Explicit On

Imports BRAROZO.SME.Ledger
Imports BRAROZO.DataAccess
Imports BRAROZO.SME.Codes

Imports System.Web
Imports BRAROZO.SME
Imports BRAROZO.SME.UI.Win
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Codes.UI.Win
Imports BRAROZO.SME.Financials.Win.Tools
Imports BRAROZO.SME.Financials.Win.Events

Public Class LedgerOverview

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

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

    Private Sub LedgerOverview_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Set the control back colors
        Me.BackColor = ExtendedControlsVB.VisualStyles.Colors.BackColor

        OverviewHeader1.Text = "Nominal"
        OverviewHeader1.Image = Images.Image(ImageName.NominalAccount)

        ' Set up the help provider
        HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"

        'For each control on the form
        For Each c As Control In Me.Controls
            ' Me.Controls holds only the form's direct children, so controls nested inside
            ' containers get no help keyword from this loop.
            HelpProvider1.SetHelpKeyword(c, "Nominal_Ledger_General_Information.htm")
            HelpProvider1.SetHelpNavigator(c, HelpNavigator.TopicId)
        Next
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        ' Default handling runs first, and the background is set again afterwards whenever message
        ' 794 arrives, so the form keeps the shared style color.
        MyBase.WndProc(m)

        If m.Msg = 794 Then
            Me.BackColor = ExtendedControlsVB.VisualStyles.Colors.BackColor
        End If
    End Sub

End Class
