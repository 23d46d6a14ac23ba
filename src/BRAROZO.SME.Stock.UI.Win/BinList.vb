''' <summary>
''' Shows a collection of bins in an Infragistics grid that has a tickable Selected column.
''' Assigning BinsList binds the grid to the collection, restyles it and hides every column except
''' the description and Selected ones. The layout handler adds the unbound Boolean Selected column.
''' Each edit to one of its cells raises a "Bin" report-select event through the shared m_Events
''' object, and OnLoad applies the common grid style.
''' </summary>
Public Class BinList
    Inherits System.Windows.Forms.UserControl

    ' *********** EVENTS **************
    ' Fires  code events
    ' *********** END EVENTS **************

    ' *********** SUBSYSTEMS ***********
    ' Uses   cBinList
    ' ********** END SUBSYSTEMS **************

    ' ********** PRIVATE DECLARATIONS **************
    Public Shared WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events
    ''' <summary>
    ''' Starts as an empty cBinList, so the getter returns a list even before one is assigned.
    ''' </summary>
    Private binCollection As New cBinList
    ' ********** end PRIVATE DECLARATIONS **************

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property BinsList() As cBinList
        Get
            Return binCollection
        End Get
        Set(ByVal Value As cBinList)
            binCollection = Value
            ' Assigning Nothing stores it but leaves the grid bound to whatever list it showed
            ' before.
            If Not binCollection Is Nothing Then LoadBinGrid()

        End Set

    End Property

    ''' <summary>
    ''' The grid must be bound first so that band 0 holds the data columns that setupGridColumns
    ''' renames or hides.
    ''' </summary>
    Private Sub LoadBinGrid()
        grdBinList.DataSource = binCollection
        setupGridStyles()
        setupGridColumns()

    End Sub


    Private Sub setupGridStyles()
        ' clear the styles
        If grdBinList.DisplayLayout.Appearances.Count > 0 Then
            grdBinList.DisplayLayout.Appearances.Clear()
        End If
        ' BeginUpdate and EndUpdate batch the appearance changes into a single repaint.
        grdBinList.BeginUpdate()
        grdBinList.DisplayLayout.Override.CellAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
        grdBinList.DisplayLayout.Override.RowAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
        grdBinList.DisplayLayout.Appearance.BackColor = System.Drawing.SystemColors.Window
        grdBinList.EndUpdate()
    End Sub
    Private Sub setupGridColumns()
        Dim iI As Integer
        Dim iCount As Integer
        Dim sColumnName As String
        Dim bandMain As Infragistics.Win.UltraWinGrid.UltraGridBand = grdBinList.DisplayLayout.Bands(0)
        iCount = bandMain.Columns.Count

        For iI = 0 To iCount - 1
            ' Keys are upper-cased, so "Description" and "description" both match; for example, a
            ' list with ID, Description and Selected columns ends up showing Bin Name (250 wide)
            ' then Selected (50 wide), with ID hidden.
            sColumnName = UCase(bandMain.Columns(iI).Key)
            If sColumnName = "DESCRIPTION" Then
                bandMain.Columns(iI).Width = 250
                bandMain.Columns(iI).Header.Caption = "Bin Name"
                bandMain.Columns(iI).Header.VisiblePosition = 0
            ElseIf sColumnName = "SELECTED" Then
                bandMain.Columns(iI).Width = 50
                bandMain.Columns(iI).Header.VisiblePosition = 1
            Else
                ' Every column other than the two known ones is hidden, so extra properties on the
                ' bin objects stay out of view.
                bandMain.Columns(iI).Hidden = True
            End If

        Next
        bandMain = Nothing

    End Sub

    Private Sub grdBinList_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdBinList.InitializeLayout
        With e.Layout
            ' Add unbound column to identify SELECTED bins
            With grdBinList.DisplayLayout.Bands(0)
                ' Inserting at Columns.Count appends Selected after the bound columns; it is
                ' unbound, so the ticks are held in the grid rows rather than in the cBinList
                ' items.
                .Columns.Insert(.Columns.Count, "Selected")
                .Columns("Selected").DataType = GetType(Boolean)
                .Columns("Selected").Header.VisiblePosition = 1
            End With
        End With

        With e.Layout
            .AutoFitColumns = True
            .Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
        End With

    End Sub

    ''' <summary>
    ''' The key comparison is exact and case-sensitive, so only the added Selected column raises the
    ''' event, and both ticking and unticking raise it.
    ''' </summary>
    Private Sub grdBinList_CellChange(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdBinList.CellChange
        If e.Cell.Column.Key = "Selected" Then
            m_Events.FireReportSelectItemEvent("Bin")

        End If
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        ' Called after the base OnLoad so the shared visual style is applied once the control has
        ' loaded.
        Call BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(grdBinList)

    End Sub


End Class
