''' <summary>
''' Lists every DLL in the application's startup folder together with its file version in a
''' read-only, compact grid. The Load handler builds a two-column DataTable with one row per file,
''' binds it to UltraGrid1, and then adjusts the grid's layout by column key. OnLoad calls the base
''' method first, which raises Load and so runs that handler. Only after that is the shared grid
''' style applied, so the style is applied after the table has been bound and laid out.
''' </summary>
Public Class AssemblyListing

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub AssemblyListing_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim filename As String
        Dim filenames As String()
        Dim assemblyCol As New System.Data.DataColumn
        Dim binVersions As New System.Data.DataColumn
        assemblyCol.Caption = "Filename"
        assemblyCol.ColumnName = "Filename"
        binVersions.Caption = "File Version"
        binVersions.ColumnName = "Version"

        Dim Assembly_Listing As New System.Data.DataTable
        Dim newRow As System.Data.DataRow
        Assembly_Listing.Columns.Add(assemblyCol)
        Assembly_Listing.Columns.Add(binVersions)
        ' Searches only the startup folder itself, not its subfolders. If the folder holds no
        ' DLLs, the table stays empty and the grid shows no rows.
        filenames = System.IO.Directory.GetFiles(System.Windows.Forms.Application.StartupPath, "*.dll")
        Dim fileInfo As System.Diagnostics.FileVersionInfo
        For Each filename In filenames
            newRow = Assembly_Listing.NewRow()
            fileInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(filename)
            ' Keeps the text after the last backslash or slash, so "C:\App\Lib.dll" becomes "Lib.dll".
            newRow("Filename") = fileInfo.FileName.Substring(fileInfo.FileName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
            newRow("Version") = fileInfo.FileVersion
            Assembly_Listing.Rows.Add(newRow)
        Next
        ' The grid has to be bound before the Bands(0).Columns lookups below, because the band and
        ' its columns come from the bound table. Those lookups use the ColumnName keys "Filename"
        ' and "Version", not the caption "File Version".
        Me.UltraGrid1.DataSource = Assembly_Listing
        Me.UltraGrid1.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
        Me.UltraGrid1.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None
        Me.UltraGrid1.DisplayLayout.Bands(0).HeaderVisible = False
        Me.UltraGrid1.DisplayLayout.Bands(0).Columns("Filename").Width = 400
        Me.UltraGrid1.DisplayLayout.Bands(0).Columns("Filename").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        Me.UltraGrid1.DisplayLayout.Bands(0).Columns("Version").Width = 100
        Me.UltraGrid1.DisplayLayout.Bands(0).Columns("Version").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        Me.UltraGrid1.DisplayLayout.Bands(0).Columns("Version").CellAppearance.FontData.SizeInPoints = 7
        Me.UltraGrid1.DisplayLayout.Bands(0).Columns("Filename").CellAppearance.FontData.SizeInPoints = 7
        Me.UltraGrid1.DisplayLayout.Override.RowSpacingAfter = 0
        Me.UltraGrid1.DisplayLayout.Override.RowSpacingBefore = 0
        Me.UltraGrid1.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
    End Sub

    ''' <summary>
    ''' MyBase.OnLoad raises Load first, so AssemblyListing_Load has already bound and laid out the
    ''' grid before SetGridStyle runs on it.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(Me.UltraGrid1)
    End Sub
End Class
