Imports CrystalDecisions.CrystalReports.Engine

Public Class ReportViewerControl

    Public Sub New(ByVal Report As ReportDocument)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Me.CrystalReportViewer1.ReportSource = Report

    End Sub

#Region " Events "


    ''' <summary>
    ''' These run on Load, after the designer settings, and override them for every report
    ''' shown.
    ''' </summary>
    Private Sub ReportViewerControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.CrystalReportViewer1.Zoom(1)
        Me.CrystalReportViewer1.DisplayGroupTree = False
        Me.CrystalReportViewer1.ShowCloseButton = False
    End Sub

#End Region

End Class
