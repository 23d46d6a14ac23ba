' A user control that shows details and statistics for two companies: the one picked in a
' selection and the one loaded through a connection string. It subscribes to shared company events
' when built and unsubscribes when disposed. A selection change builds a Jet OLE DB connection
' string from the company's data path for the selected-company statistics. A load event builds a
' cCompany from the connection string and refreshes the loaded-company panels. The edit link
' reloads that company and opens a details form, so AppEngine and WindowsManager must be set
' before it is clicked.
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Licensing
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.Win.Tools
Imports BRAROZO.SME.Financials.Win.Events
Public Class AllCompanyDetails
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The events are shared, so they keep a reference to this instance until RemoveHandlers
        ' runs from the Disposed handler; without that, a disposed control would still get company
        ' events.
        AddHandlers()
        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region "Declarations"
    ''' <summary>
    ''' Used only to raise the toolbar and open-rates events below.
    ''' </summary>
    Private WithEvents m_Events As New Events
    ''' <summary>
    ''' Starts as an empty cCompany and is replaced by each CompanyLoaded call; the edit and VAT
    ''' forms read its ContactID.
    ''' </summary>
    Private m_CompanyObj As New cCompany
    Private m_AppEngine As appEngine
    Private m_oForms As finWindowsManager
#End Region

    Private Sub AllCompanyDetails_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        RemoveHandlers()
    End Sub

    Private Sub RemoveHandlers()
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnCompanySelectionChangedEvent, AddressOf SelectionChanged
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnCompanySelectionEvent, AddressOf CompanyLoaded
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnRenamedCompanyEvent, AddressOf RenamedCompany
    End Sub

    Private Sub AddHandlers()
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCompanySelectionChangedEvent, AddressOf SelectionChanged
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCompanySelectionEvent, AddressOf CompanyLoaded
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnRenamedCompanyEvent, AddressOf RenamedCompany
    End Sub

    Public Property AppEngine() As appEngine
        Get
            Return m_AppEngine
        End Get
        Set(ByVal Value As appEngine)
            m_AppEngine = Value
        End Set
    End Property

    Public Property WindowsManager() As finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    ''' <summary>
    ''' The base handler runs first; a message with this code then reapplies the visual-style
    ''' colours and repaints both panels so their borders match.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        If m.Msg = &H31A Then
            Me.BackColor = BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.BackColor
            Me.Panel1.BackColor = BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.GroupBackColor
            Me.Panel4.BackColor = BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.GroupBackColor
            Me.Panel1.Invalidate()
            Me.Panel4.Invalidate()
        End If
    End Sub

    Private Sub PanelPaint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel4.Paint, Panel1.Paint
        Dim borderPen As New Pen(BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.Border)
        ' Width and height are reduced by one so the right and bottom edges stay inside the panel,
        ' e.g. a 200-pixel-wide panel gets lines at x = 0 and x = 199.
        e.Graphics.DrawRectangle(borderPen, 0, 0, DirectCast(sender, Panel).Width - 1, DirectCast(sender, Panel).Height - 1)
        borderPen.Dispose()
    End Sub

    Private Sub RenamedCompany(ByVal Company As Object)

        ' Company is typed as Object, so DataPath is resolved late, at run time.
        Me.SelectedCompanyDetails1.DataPath.Text = Company.DataPath
    End Sub

    Private Sub SelectionChanged(ByVal Company As Object)
        Dim ConBroker As String

        ' For a data path P this gives "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=P"; the
        ' trailing empty string adds nothing.
        ConBroker = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
                    "Data Source=" & Company.DataPath & _
                    ""
        Me.SelectedCompanyDetails1.SelectionChanged(Company)
        Me.SelectedCompanyStats.ConnectionBroker = ConBroker
        Me.SelectedCompanyStats.RefreshValues()

    End Sub
    ''' <summary>
    ''' Public, and also called by the edit link to reload the company before editing.
    ''' </summary>
    Public Sub CompanyLoaded(ByVal Connect As String)

        Dim oComp As New cCompany(Connect)
        oComp.Refresh()

        m_CompanyObj = oComp
        ' The engine and connection are set before RefreshValues so the statistics query the newly
        ' loaded company.
        Me.LoadedCompanyStats.AppEngine = AppEngine
        Me.LoadedCompanyStats.ConnectionBroker = Connect
        Me.LoadedCompanyStats.RefreshValues()

        Me.LoadedCompanyDetails1.SelectionChanged(Connect, Me.AppEngine)


    End Sub
    Private Sub linkEditCompany_LinkClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles linkEditCompany.Click
        ' Reloads from the engine's connection so m_CompanyObj reflects current data; m_AppEngine
        ' must not be Nothing here.
        CompanyLoaded(m_AppEngine.ConnectionBroker)
        Dim oCompDetails As New CompanyDetails
        m_Events.LoadToolBarEvent("Companies", "Save and Close")

        oCompDetails.AppEngine = m_AppEngine
        oCompDetails.BusinessObject = m_CompanyObj
        ' The address sub-control gets the same company and engine only when it exists; the
        ' windows manager is passed only in this case too.
        If oCompDetails.CompactAddress IsNot Nothing Then
            oCompDetails.CompactAddress.BusinessObject = m_CompanyObj
            oCompDetails.CompactAddress.AppEngine = m_AppEngine
            oCompDetails.WindowsManager = m_oForms
        End If


        ' The company's ContactID goes with the form, together with the tab options and
        ' duplicate-form setting.
        m_oForms.CreateForm(oCompDetails, "Companies", "Edit Company Details", GenericForm.genTabs.Advanced, _
                                  GenericForm.genTabs.ShowAllTabs, _
                                  m_CompanyObj.ContactID, _
                                  BRAROZO.SME.DuplicateFormTypes.None)

    End Sub

    Private Sub lnkVATStats_LinkClicked(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim oStats As New BRAROZO.SME.Ledger.UI.Win.VATStats

        oStats.AppEngine = m_AppEngine
        oStats.WindowsManager = m_oForms

        m_oForms.CreateForm(oStats, "Companies", "VAT Statistics", GenericForm.genTabs.Advanced, _
                                 GenericForm.genTabs.ShowAllTabs, _
                                 m_CompanyObj.ContactID, _
                                 BRAROZO.SME.DuplicateFormTypes.None)

        ' Values are refreshed after the form is created, once the engine and manager have been
        ' assigned.
        oStats.RefreshValues()
    End Sub

    Private Sub AllCompanyDetails_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The help file is expected next to the executable, and every top-level control opens the
        ' same topic.
        Me.HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
        For Each ctl As Control In Me.Controls
            HelpProvider1.SetHelpKeyword(ctl, "company_details.htm")
            HelpProvider1.SetHelpNavigator(ctl, HelpNavigator.Topic)
        Next
        Me.OverviewHeader1.Image = Images.Image(ImageName.colleaguefilter)
        Me.BackColor = BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.BackColor
        Me.Panel1.BackColor = BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.GroupBackColor
        Me.Panel4.BackColor = BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.GroupBackColor
        ' The control starts in the no-company state and switches to the loaded view only when an
        ' engine with a current company is present.
        Me.linkEditCompany.Hide()
        Me.LoadedCompanyDetails1.Hide()
        Me.lbNoCompanyLoaded.Visible = True
        Me.LoadedCompanyStats.Hide()


        If m_AppEngine IsNot Nothing Then

            If m_AppEngine.CurrentCompany IsNot Nothing Then

                Me.linkEditCompany.Show()
                Me.LoadedCompanyDetails1.Show()
                Me.lbNoCompanyLoaded.Visible = False
                Me.LoadedCompanyStats.Show()
                If m_AppEngine.NominalFormat = SME.NominalFormat.Limited Then
                Else
                End If
            End If
        End If




    End Sub

    Private Sub lnkFixedAssets_LinkClicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Both links raise the same event and differ only in the flag, True here and False for
        ' partners.
        m_Events.FireOpenNomianlRates(True)
    End Sub

    Private Sub lnkPartners_LinkClicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_Events.FireOpenNomianlRates(False)
    End Sub
End Class
