' Wraps the ContactCategories1 control in a dialog with Save and Cancel buttons and context help.
' Assigning setAppEngine passes the engine on and configures the control for all contact types.
Option Strict On
Option Explicit On 

Public Class Categories

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private appBookKeeping As BRAROZO.SME.Financials.BusinessLogic.appEngine
    Public Property setAppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine
        Get
            Return appBookKeeping
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
            appBookKeeping = Value
            ' Assigning Nothing only clears the stored field and leaves the embedded control as it
            ' was.
            If Not appBookKeeping Is Nothing Then
                ContactCategories1.setAppEngine = appBookKeeping
                ContactCategories1.ReportUse = False
                ContactCategories1.setContactType = BRAROZO.SME.Contact.UI.Win.ContactCategories.ContactType.All
            End If
        End Set
    End Property

    Private WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        ' Save only raises the save-and-close event through m_Events. Unlike Cancel, this method
        ' does not close the form itself.
        m_Events.FireSaveAndCloseContactCategories()
    End Sub

    Private Sub Categories_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider1.HelpNamespace = System.Windows.Forms.Application.StartupPath & "\bkhelp.chm"
        Dim ctrl As System.Windows.Forms.Control
        ' Me.Controls holds only the form's direct children, so controls nested inside containers
        ' are not given the keyword one by one.
        For Each ctrl In Me.Controls
            Me.HelpProvider1.SetHelpKeyword(ctrl, "stock_code_tables_categories.htm")
            Me.HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.Topic)
        Next


    End Sub
End Class
