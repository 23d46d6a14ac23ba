Imports System.ComponentModel
Imports Infragistics.Win.UltraWinGrid
Public Class BinDropDown
    ''' <summary>
    ''' Shared, so every BinDropDown in the process raises its event through the same Events object.
    ''' Listeners cannot tell which control fired it.
    ''' </summary>
    Public Shared WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private mBinBObject As Object
    Public Property setBinBO() As Object
        Get
            Return mBinBObject
        End Get
        Set(ByVal Value As Object)
            mBinBObject = Value
        End Set
    End Property


    Private mSpecificBinList As cBinList
    Public Property setBinList() As cBinList
        Get
            Return mSpecificBinList
        End Get
        Set(ByVal Value As cBinList)
            mSpecificBinList = Value

            cmbBin.DataSource = mSpecificBinList
            setupGridColumns()

        End Set
    End Property

    Private appFinancials As BRAROZO.SME.Financials.BusinessLogic.appEngine
    '---Assign the Financial application object
    Private connectionString As String
    ''' <summary>
    ''' Setting a non-Nothing engine reloads the bins from its database. Setting Nothing keeps the
    ''' previous list and connection string.
    ''' </summary>
    Public Property setAppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine
        Get
            Return appFinancials
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
            appFinancials = Value

            If Not appFinancials Is Nothing Then
                connectionString = appFinancials.ConnectionBroker
                Populate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only the description column stays visible, at width 300 and in first position. Every other
    ''' bound column is hidden. Keys are compared upper-cased, so any casing matches.
    ''' </summary>
    Private Sub setupGridColumns()
        Dim curLayout As UltraGridLayout
        Dim ii As Integer
        Dim ColName As String

        curLayout = cmbBin.DisplayLayout

        For ii = 0 To curLayout.Bands(0).Columns.Count - 1
            ColName = UCase(curLayout.Bands(0).Columns(ii).Key)

            Select Case ColName
                Case "DESCRIPTION"
                    'Assign the correct width and ensure column is visible
                    curLayout.Bands(0).Columns(ii).Width = 300

                    'Assign its correct position
                    curLayout.Bands(0).Columns(ii).Header.VisiblePosition = 0
                Case Else
                    curLayout.Bands(0).Columns(ii).Hidden = True
            End Select

        Next
        ' The cells this list serves hold the bin's description (the default bin, a level's bin), as
        ' BinCombo's text does: with no member set the list gives its first column, the bin id.
        cmbBin.ValueMember = "DESCRIPTION"
        cmbBin.DisplayMember = "DESCRIPTION"

    End Sub

    Private Sub cmbBin_RowSelected(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowSelectedEventArgs) Handles cmbBin.RowSelected
        If e.Row Is Nothing Then
            Exit Sub
        End If

        ' Assumes the data source is a cBinList, so each row's bound object is a cBin.
        Me.setBinBO = DirectCast(e.Row.ListObject, cBin)
        m_Events.FireStockBinSelectedEvent()
    End Sub


    Private Sub cmbBin_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles cmbBin.InitializeLayout
        cmbBin.DisplayLayout.Override.CellAppearance.BorderColor = Color.FromKnownColor(KnownColor.ControlLight)
        cmbBin.DisplayLayout.Override.RowAppearance.BorderColor = Color.FromKnownColor(KnownColor.ControlLight)
        cmbBin.DisplayLayout.Appearance.BackColor = Color.FromKnownColor(KnownColor.Window)
        ' -1 lets the drop-down size itself to its columns instead of to the control width.
        cmbBin.DropDownWidth = -1

    End Sub

    Public Sub Populate()
        Dim BinMap As cBinList
        BinMap = New cBinList
        BinMap.Populate(connectionString)
        cmbBin.DataSource = BinMap

        setupGridColumns()
    End Sub


    Private Sub cmbBin_BeforeDropDown(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmbBin.BeforeDropDown
        ' Skips the resize when nothing is bound yet, because the DESCRIPTION lookup needs that
        ' column.
        If cmbBin.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns.Count > 0 Then
            cmbBin.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns("DESCRIPTION").PerformAutoResize(PerformAutoSizeType.VisibleRows)
        End If
    End Sub
End Class
