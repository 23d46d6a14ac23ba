Imports System.Drawing.Printing
Imports System.Globalization
Imports Infragistics.Win


Partial Friend Class PrintManager
    ''' <summary>
    ''' Capacity of both page tables: no more than this many columns of pages or rows of pages
    ''' can be recorded, and a higher index throws IndexOutOfRangeException.
    ''' </summary>
    Private Shared PAGE_WIDTHS_ARRAY_MAX As Integer = 10000

    Private logicalPageDimensions As System.Drawing.Size = Size.Empty
    Private grid As Infragistics.Win.UltraWinGrid.UltraGrid = Nothing
    ''' <summary>
    ''' Left origin, in unscaled grid units, of each column of pages. Entry 0 is never written
    ''' and stays 0, so the first column of pages starts at the grid's left edge.
    ''' </summary>
    Private pageHOrigin(PAGE_WIDTHS_ARRAY_MAX - 1) As Int64
    ''' <summary>
    ''' One entry per row of pages, indexed by Page.y, holding that page's first row and its
    ''' layout info.
    ''' </summary>
    Private logicalPageList() As LogicalPageInfo = New LogicalPageInfo(PAGE_WIDTHS_ARRAY_MAX - 1) {}
    Private _printDocument As Printing.PrintDocument = Nothing
    Private _currentPrintingPage As Page = Nothing
    Private _physicalPageMarginBoundsSize As System.Drawing.Size = Size.Empty
    Private _hasCalculatedPageDimensions As Boolean = False
    Private _logicalPageLayoutInfoHolder As LogicalPageLayoutInfo = Nothing
    Private _calledFromPrint As Boolean = False
    Private _defaultLayoutInfo As LogicalPageLayoutInfo = Nothing
    ''' <summary>
    ''' Stays 0 until SetScaleFactor runs. Every division by it relies on
    ''' CalculatePageDimensions calling SetScaleFactor first. A value of 1 means no shrinking.
    ''' </summary>
    Private scaleFactor As Double = 0.0
    Private cachedPrintDocument As Printing.PrintDocument = Nothing
    Private cachedLogicalPageLayoutInfo As LogicalPageLayoutInfo = Nothing
    ''' <summary>
    ''' Printer names that need clipped text. Each entry is matched as an upper-cased substring
    ''' of the selected printer's name.
    ''' </summary>
    Private printerClipError() As String = New String() {"HP LaserJet 4Si", "HP LaserJet 6L", "Hewlett Packard LaserJet 6L", "HP LaserJet 6L (PCL)", "HP DeskJet 870cxi"}

    Private textNeedsClipping As Boolean = False
    Private _printPreviewSettings As PrintPreviewSettings = Nothing

    Friend Sub New(ByVal grid As Infragistics.Win.UltraWinGrid.UltraGrid)
        Me.grid = grid
    End Sub

    Friend Property PrintDocument() As Printing.PrintDocument
        Get
            If Me._printDocument Is Nothing Then

                Me._printDocument = New Printing.PrintDocument()
                ' Need these below to override the default 1 & 9999, respectively
                'This is necessary because the All and Range radio buttons do not get enabled properly otherwise
                ' when PrintDialog.AllowSomePages property = true
                Me._printDocument.PrinterSettings.FromPage = 1
                Me._printDocument.PrinterSettings.ToPage = 1
                Me._printDocument.PrinterSettings.MinimumPage = 1
            End If

            Return Me._printDocument
        End Get
        Set(ByVal Value As Printing.PrintDocument)

            If Me._printDocument IsNot Value Then
                Me._printDocument = Value
            End If

            'This is necessary because the All and Range radio buttons do not get enabled properly otherwise
            ' when PrintDialog.AllowSomePages property = true
            If Me._printDocument.PrinterSettings.FromPage = 0 Then
                Me._printDocument.PrinterSettings.FromPage = 1
                Me._printDocument.PrinterSettings.MinimumPage = 1
            End If
            If Me._printDocument.PrinterSettings.ToPage = 0 Then
                Me._printDocument.PrinterSettings.ToPage = 1
            End If
            ' Paper size or margins may differ on the new document, so cached physical sizes
            ' must be recomputed.
            Me.physicalPaperSizeDirtyFlag = True

        End Set
    End Property

    ''' <summary>
    ''' BeginPrint reads this to tell a real print from a preview, which skips the cache,
    ''' BeforePrint and clipping steps.
    ''' </summary>
    Friend WriteOnly Property CalledFromPrint() As Boolean

        Set(ByVal Value As Boolean)

            If Me._calledFromPrint = Value Then
                Return
            End If

            Me._calledFromPrint = Value
        End Set
    End Property

    Friend Property CurrentPrintingPage() As Page

        Get
            ' Initialize currentPrintingPage if not set yet
            ' 
            If Me._currentPrintingPage Is Nothing Then

                Me._currentPrintingPage = New Page(0, 0)
            End If

            Return Me._currentPrintingPage
        End Get
        Set(ByVal Value As Page)

            If Me._currentPrintingPage Is Value Then
                Return
            End If

            Me._currentPrintingPage = Value
        End Set
    End Property

    ''' <summary>
    ''' The index is a row of pages (Page.y), not a physical page number.
    ''' </summary>
    Friend Function GetLogicalPageInfo(ByVal logicalPage As Int32) As LogicalPageInfo
        Return Me.logicalPageList(logicalPage)
    End Function

    Private Sub SetPageHOrigin(ByVal page As Int32, ByVal origin As Int64)
        Me.pageHOrigin(page) = origin
    End Sub

    Private Function GetPageHOrigin(ByVal page As Int32) As Int64
        Return Me.pageHOrigin(page)
    End Function

    ''' <summary>
    ''' Splits the rows into rows of pages by laying out one page of rows at a time. Each page
    ''' starts at the first row that did not fit on the previous page.
    ''' </summary>
    Private Sub CalculateFirstRows()
        Dim row As UltraGridRow
        Dim region As RowScrollRegion
        Dim ok As Boolean = True
        Dim visibleRow As VisibleRow
        Dim i As Int32
        Dim rowCount As Int32

        ' An empty grid still gets one page so headers and footers can print.
        If (Me.grid.PrintLayout.Rows.Count <= 0) Then

            Me.AddLogicalPrintPage(Nothing)
            Return
        End If

        row = Me.grid.PrintLayout.Rows(0)


        region = Me.grid.PrintLayout.RowScrollRegions(0)

        ' False means a handler cancelled the page or the print range is already covered, so
        ' no more rows are measured.
        ok = Me.AddLogicalPrintPage(row)

        If Not ok Then
            Return
        End If

        'Loop through forcing a new page each time
        Do

            Dim footerHeight As Double
            Dim headerHeight As Double
            Dim totalHeight As Double

            ' A height of -1 means there is no header or footer, which takes no space.
            If Me.LogicalPageLayoutInfoHolder.PageFooterHeight = -1 Then
                footerHeight = 0
            Else
                footerHeight = Me.LogicalPageLayoutInfoHolder.PageFooterHeight
            End If

            If Me.LogicalPageLayoutInfoHolder.PageHeaderHeight = -1 Then
                headerHeight = 0
            Else
                headerHeight = Me.LogicalPageLayoutInfoHolder.PageHeaderHeight
            End If

            ' Incorporate the bottom border of the header (top
            ' borders as well which may not be there) as well as the
            ' bottom border of the footer
            ' Also assume at the moment that the other lines will
            ' be 1 pixel and so don't incorporate them
            '
            headerHeight += (2 * Me.grid.PrintLayout.GetBorderThickness(Me.LogicalPageLayoutInfoHolder.PageHeaderBorderStyle))
            footerHeight += (2 * Me.grid.PrintLayout.GetBorderThickness(Me.LogicalPageLayoutInfoHolder.PageFooterBorderStyle))

            ' Heights are converted to unscaled grid units because PrintPage applies the scale
            ' through Graphics.PageScale. For example, a 1000-unit margin height at scale 0.5
            ' gives 2000 grid units.
            headerHeight = headerHeight / Me.scaleFactor
            footerHeight = footerHeight / Me.scaleFactor
            totalHeight = Me.PhysicalPageMarginBoundsSize.Height

            totalHeight = totalHeight / Me.scaleFactor

            ' What remains is the height available for rows between the header and the footer.
            totalHeight = totalHeight - (footerHeight + headerHeight)

            region.Origin = CInt(Fix(headerHeight))
            region.Height = CInt(Fix(totalHeight))


            region.SetFirstRow(row)
            region.SetDestroyVisibleRows()
            region.RegenerateVisibleRows()

            ' No rows could be laid out, so one more page is recorded and pagination stops.
            If (region.VisibleRows.Count = 0) Then
                Me.AddLogicalPrintPage(Nothing)
                Return
            End If

            rowCount = 0

            i = 0
            Do While (i < region.VisibleRows.Count)
                rowCount += 1

                visibleRow = region.VisibleRows(i)
                row = visibleRow.Row


                ' This is the first row that crosses the bottom of the page, so it starts the
                ' next page.
                If visibleRow.Bottom > region.Extent Then

                    ok = Me.AddLogicalPrintPage(row)

                    ' The very first row on the page is already taller than the page. The next
                    ' row becomes the first row of the following pass, and pagination ends if
                    ' there is none.
                    If rowCount = 1 Then
                        'A page was already added for this row, so continue with the next row
                        i = i + 1
                        If (i < region.VisibleRows.Count) Then
                            row = region.VisibleRows(i).Row
                            Exit Do
                        Else
                            ok = False
                        End If
                    End If
                    Exit Do
                Else

                    ' The row fits. If every row fits, ok stays False and the outer loop ends,
                    ' because the rest of the grid is on this page.
                    ok = False
                End If


                i += 1
            Loop


        Loop While (ok)

    End Sub

    ''' <summary>
    ''' This records the origin of each column of pages, sets the page-column count, and resets
    ''' the page-row count to 0.
    ''' </summary>
    Private Sub CalculateHorizontalOrigins()

        Me.GetBandsOverallWidth(True)

    End Sub

    Private physicalPaperSizeDirtyFlag As Boolean = True
    ''' <summary>
    ''' Chooses a scale so the widest band spans at most FitWidthToPages pages. A value of 0 or
    ''' less leaves printing unscaled.
    ''' </summary>
    Private Sub SetScaleFactor()
        Me.physicalPaperSizeDirtyFlag = True

        ' The holder already exists here because ResetLayoutInfoHolder runs just before this
        ' in CalculatePageDimensions.
        Dim horzPageCount As Int32 = Me._logicalPageLayoutInfoHolder.FitWidthToPages

        Me.scaleFactor = 1

        If horzPageCount <= 0 Then
            Return
        End If

        Dim bandsWidth As Double = CType(Me.grid.PrintLayout.BandsOverallExtent, Double)
        Dim s As Size = Me.PhysicalPageMarginBoundsSize
        Dim maxPageWidth As Double = CType(s.Width, Double) * CType(horzPageCount, Double)

        ' The measured width is under the limit, so the scale stays at 1.
        If Me.GetBandsOverallWidth(False) <= maxPageWidth Then
            Return
        End If

        ' This first guess is the ratio of the limit to the full band extent. For example, 2
        ' pages of 800 give a limit of 1600, and a 2000-wide band gives 0.8.
        Me.scaleFactor = maxPageWidth / bandsWidth

        bandsWidth = Me.GetBandsOverallWidth(False)

        ' Page breaks move as the scale changes, so the width is measured again after each
        ' 0.001 reduction until it fits.
        Do While bandsWidth > maxPageWidth

            Me.scaleFactor -= 0.001
            bandsWidth = Me.GetBandsOverallWidth(False)

        Loop

    End Sub

    Friend ReadOnly Property DefaultLayoutInfo() As LogicalPageLayoutInfo
        Get
            If Me._defaultLayoutInfo Is Nothing Then
                Me._defaultLayoutInfo = New LogicalPageLayoutInfo(Me.grid)
            End If

            Return Me._defaultLayoutInfo
        End Get
    End Property

    Friend ReadOnly Property PrintPreviewSettings() As PrintPreviewSettings
        Get
            If Me._printPreviewSettings Is Nothing Then
                Me._printPreviewSettings = New PrintPreviewSettings()
            End If

            Return Me._printPreviewSettings
        End Get
    End Property

    ''' <summary>
    ''' The order of these steps matters. The scale must exist before horizontal origins are
    ''' measured. The origins set the page-column count and reset the page-row count, and both
    ''' are used while adding row pages.
    ''' </summary>
    Private Sub CalculatePageDimensions()

        'Set the cursor to an hourglass during calculations
        'and/or printing
        Dim saveCursor As Cursor
        saveCursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor

        ' Resetting first gives SetScaleFactor the default FitWidthToPages rather than the
        ' value a previous page's handler left behind.
        Me.ResetLayoutInfoHolder()
        Me.SetScaleFactor()
        Me.CalculateHorizontalOrigins()

        ' Rows are paginated last because AddLogicalPrintPage uses the page-column count to
        ' compare against ToPage.
        Me.CalculateFirstRows()

        Me._hasCalculatedPageDimensions = True
        'Restore the cursor to it's original state
        Cursor.Current = saveCursor

    End Sub

    Private ReadOnly Property HasCalculatedPageDimensions() As Boolean
        Get
            Return Me._hasCalculatedPageDimensions
        End Get
    End Property

    Private ReadOnly Property LogicalPageLayoutInfoHolder() As LogicalPageLayoutInfo

        Get
            If Me._logicalPageLayoutInfoHolder Is Nothing Then
                Me._logicalPageLayoutInfoHolder = New LogicalPageLayoutInfo(Me.grid)

            End If

            Return Me._logicalPageLayoutInfoHolder
        End Get

    End Property

    Friend ReadOnly Property CurrentPrintingLogicalPageInfo() As LogicalPageInfo

        Get
            Return Me.GetLogicalPageInfo(Me._currentPrintingPage.y)

        End Get

    End Property

    ''' <summary>
    ''' Each logical page starts from a fresh copy of the default layout info. Changes a handler
    ''' makes for one page therefore never carry over to the next.
    ''' </summary>
    Private Sub ResetLayoutInfoHolder()

        If Me._defaultLayoutInfo Is Nothing Then

            ' No default layout info has been created yet, so the holder is reset in place.
            ' Reading the property also creates the holder.
            Me.LogicalPageLayoutInfoHolder.Reset()

        Else
            If Me.LogicalPageLayoutInfoHolder IsNot Nothing Then
                Me._logicalPageLayoutInfoHolder = Me._defaultLayoutInfo.Copy()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Records a new row of pages starting at the given row, which may be Nothing for an empty
    ''' grid. It returns False when a handler cancels or the pages so far already reach ToPage.
    ''' </summary>
    Private Function AddLogicalPrintPage(ByVal row As UltraGridRow) As Boolean

        'calculate whether we should start a new page 
        'based on whether the row will fit or not.
        ResetLayoutInfoHolder()

        ' The page number passed to handlers is 1-based: the count of row pages recorded so
        ' far plus one.
        Dim eArgs As New CancelableLogicalPrintPageEventArgs(Me._printDocument, Me._logicalPageLayoutInfoHolder, Me.logicalPageDimensions.Height + 1)

        Me.grid.FireEvent(GridEventIds.InitializeLogicalPrintPage, eArgs)

        ' A cancelled page is not recorded, and pagination stops.
        If eArgs.Cancel Then
            Return False
        End If

        ' The row can no longer be relied on to get the layout
        ' so always calculate the header and footer heights.
        ' 


        ' add a page
        Me.CalculateHeaderFooterHeights()

        ' Heights are computed after the event so that header, footer or height changes made
        ' by a handler are used for this page.
        Me.logicalPageList(Me.logicalPageDimensions.Height) = New LogicalPageInfo(row, Me._logicalPageLayoutInfoHolder)


        Me.logicalPageDimensions.Height += 1
        If (Me.PrintDocument.PrinterSettings.PrintRange = PrintRange.AllPages) Then
            Return True
        End If

        ' Stops once the row pages times the page columns reach ToPage. For example, with 3
        ' page columns and ToPage 7, the third row of pages returns False.
        Return ((Me.logicalPageDimensions.Height * Me.logicalPageDimensions.Width) < Me._printDocument.PrinterSettings.ToPage)

    End Function

    ''' <summary>
    ''' Fills in header and footer heights that are still -1 (not set) and have non-empty text.
    ''' Heights set by a handler, or left at -1 because there is no text, stay as they are.
    ''' </summary>
    Private Sub CalculateHeaderFooterHeights()

        ' Calculate the header/footer height only if it was not set.
        ' Height is -1 if no header or footer on page
        '
        ' The text also needs to be checked to see if there is anything
        ' to print to determine the height, so an empty header or footer
        ' is skipped.
        If Me._logicalPageLayoutInfoHolder.PageFooterHeight = -1 AndAlso Not (Me._logicalPageLayoutInfoHolder.PageFooter Is Nothing OrElse Me._logicalPageLayoutInfoHolder.PageFooter.Length = 0) Then

            Dim t As Object

            Dim footerAppData As New AppearanceData()
            Dim footerFlags As AppearancePropFlags = AppearancePropFlags.AllRenderAndCursor

            Me.ResolveSpecifiedAppearance(footerAppData, footerFlags, Me._logicalPageLayoutInfoHolder.PageFooterAppearance)

            Dim footer As String = Me._logicalPageLayoutInfoHolder.PageFooter
            If footer Is Nothing Then
                footer = ""
            End If

            ' Tab-separated parts are the left, center and right sections. Parts beyond the
            ' third are not measured.
            Dim strings As String() = footer.Split(New Char() {ControlChars.Tab})

            Dim leftFooterSize As New Size()
            Dim centerFooterSize As New Size()
            Dim rightFooterSize As New Size()


            ' An empty or absent section is measured with a placeholder string so the header
            ' or footer still reserves one line of the resolved font's height.
            If strings.Length >= 1 Then
                If Not (strings(0) Is Nothing OrElse strings(0).Length = 0) Then
                    t = strings(0)
                Else
                    t = "lWg"
                End If
            Else
                t = "lWg"
            End If


            leftFooterSize = Me.grid.PrintLayout.CalculateFontSize(footerAppData, CStr(t))

            If strings.Length >= 2 Then
                If Not (strings(1) Is Nothing OrElse strings(1).Length = 0) Then
                    t = strings(1)
                Else
                    t = "lWg"
                End If
            Else
                t = "lWg"
            End If

            centerFooterSize = Me.grid.PrintLayout.CalculateFontSize(footerAppData, CStr(t))

            If strings.Length >= 3 Then
                If Not (strings(2) Is Nothing OrElse strings(2).Length = 0) Then
                    t = strings(2)
                Else
                    t = "lWg"
                End If
            Else
                t = "lWg"
            End If

            rightFooterSize = Me.grid.PrintLayout.CalculateFontSize(footerAppData, CStr(t))

            ' The tallest of the three sections sets the height. For example, 14, 18 and 14
            ' give 18, which becomes 22 after padding.
            Me._logicalPageLayoutInfoHolder.PageFooterHeight = Math.Max(leftFooterSize.Height, Math.Max(centerFooterSize.Height, rightFooterSize.Height))

            ' Adds 4 units of padding to the measured text height.
            Me._logicalPageLayoutInfoHolder.PageFooterHeight += 4

        End If

        If Me._logicalPageLayoutInfoHolder.PageHeaderHeight = -1 AndAlso Not (Me._logicalPageLayoutInfoHolder.PageHeader Is Nothing OrElse Me._logicalPageLayoutInfoHolder.PageHeader.Length = 0) Then

            Dim t As Object

            Dim headerAppData As New AppearanceData()
            Dim headerFlags As AppearancePropFlags = AppearancePropFlags.AllRenderAndCursor

            Me.ResolveSpecifiedAppearance(headerAppData, headerFlags, Me._logicalPageLayoutInfoHolder.PageHeaderAppearance)


            Dim header As String = Me._logicalPageLayoutInfoHolder.PageHeader
            If header Is Nothing Then

                header = ""

            End If

            Dim strings As String() = header.Split(New Char() {ControlChars.Tab})

            Dim leftHeaderSize As New Size()
            Dim centerHeaderSize As New Size()
            Dim rightHeaderSize As New Size()

            If strings.Length >= 1 Then
                If Not (strings(0) Is Nothing OrElse strings(0).Length = 0) Then
                    t = strings(0)
                Else
                    t = "lWg"
                End If
            Else
                t = "lWg"
            End If

            leftHeaderSize = Me.grid.PrintLayout.CalculateFontSize(headerAppData, CStr(t))

            If strings.Length >= 2 Then
                If Not (strings(1) Is Nothing OrElse strings(1).Length = 0) Then
                    t = strings(1)
                Else
                    t = "lWg"
                End If
            Else
                t = "lWg"
            End If


            centerHeaderSize = Me.grid.PrintLayout.CalculateFontSize(headerAppData, CStr(t))

            If strings.Length >= 3 Then
                If Not (strings(2) Is Nothing OrElse strings(2).Length = 0) Then
                    t = strings(2)
                Else
                    t = "lWg"
                End If
            Else
                t = "lWg"
            End If

            rightHeaderSize = Me.grid.PrintLayout.CalculateFontSize(headerAppData, CStr(t))

            Me._logicalPageLayoutInfoHolder.PageHeaderHeight = Math.Max(leftHeaderSize.Height, Math.Max(centerHeaderSize.Height, rightHeaderSize.Height))
            Me._logicalPageLayoutInfoHolder.PageHeaderHeight += 4

        End If

    End Sub

    Friend Sub InternalResolveHeaderAppearance(ByRef appData As AppearanceData, ByRef requestedProps As AppearancePropFlags)

        Me.ResolveSpecifiedAppearance(appData, requestedProps, Me.CurrentPrintingLogicalPageInfo.LogicalPageLayoutInfo.PageHeaderAppearance)

    End Sub

    Friend Sub InternalResolveFooterAppearance(ByRef appData As AppearanceData, ByRef requestedProps As AppearancePropFlags)

        Me.ResolveSpecifiedAppearance(appData, requestedProps, Me.CurrentPrintingLogicalPageInfo.LogicalPageLayoutInfo.PageFooterAppearance)

    End Sub

    ''' <summary>
    ''' Fills appData from the given appearance first, then from the print layout for anything
    ''' still unresolved.
    ''' </summary>
    Friend Sub ResolveSpecifiedAppearance(ByRef appData As AppearanceData, ByRef requestedProps As AppearancePropFlags, ByVal app As Appearance)
        ' ask our owners to resolve

        Dim context As New ResolveAppearanceContext(GetType(UltraGridLayout), requestedProps)

        If app IsNot Nothing Then
            app.MergeData(appData, context.UnresolvedProps)
        End If

        If 0 = context.UnresolvedProps Then

            Return
        End If

        ' BorderColor is withheld from the layout resolve, so only the passed appearance can
        ' supply it. It is put back afterward.
        Dim removedBordersOnlyProps As AppearancePropFlags
        removedBordersOnlyProps = context.UnresolvedProps And AppearancePropFlags.BorderColor

        context.UnresolvedProps = context.UnresolvedProps And Not removedBordersOnlyProps
        Me.grid.PrintLayout.ResolveAppearance(appData, context)
        context.UnresolvedProps = context.UnresolvedProps Or removedBordersOnlyProps

    End Sub 'ResolveSpecifiedAppearance

    Friend Function ShowPageDialog() As DialogResult

        Dim dialog As PageSetupDialog = New PageSetupDialog()

        dialog.Document = Me.PrintDocument

        Return dialog.ShowDialog()


    End Function

    Friend Function ShowPrintDialog() As DialogResult

        Dim dialog As PrintDialog = New PrintDialog()

        dialog.Document = Me.PrintDocument

        ' Lets the user pick a page range. The default FromPage and ToPage values set in
        ' PrintDocument are needed for the range buttons to enable.
        dialog.AllowSomePages = True
        dialog.AllowPrintToFile = False

        Return dialog.ShowDialog()


    End Function

    Friend Sub ShowPrintPreviewDialog()

        Me.physicalPaperSizeDirtyFlag = True

        Dim ppDialog As PrintPreviewDialog = New PrintPreviewDialog()

        ppDialog.Document = Me.PrintDocument

        If Me._printPreviewSettings IsNot Nothing AndAlso Me._printPreviewSettings.Zoom <> -1 AndAlso ppDialog.PrintPreviewControl IsNot Nothing Then
            ppDialog.PrintPreviewControl.Zoom = Me._printPreviewSettings.Zoom
        End If

        ' These are fallback dialog sizes. Each setting left at -1 keeps the default.
        ppDialog.Height = 500
        ppDialog.Width = 400
        ' Manual placement is needed for Left and Top to take effect. Setting either one
        ' switches it on.
        If Me.PrintPreviewSettings.DialogLeft <> -1 OrElse Me.PrintPreviewSettings.DialogTop <> -1 Then
            ppDialog.StartPosition = FormStartPosition.Manual
        End If

        If Me.PrintPreviewSettings.DialogLeft <> -1 Then
            ppDialog.Left = Me.PrintPreviewSettings.DialogLeft
        End If

        If Me.PrintPreviewSettings.DialogTop <> -1 Then
            ppDialog.Top = Me.PrintPreviewSettings.DialogTop
        End If

        If Me.PrintPreviewSettings.DialogHeight <> -1 Then

            ppDialog.Height = Me.PrintPreviewSettings.DialogHeight
        End If


        If Me.PrintPreviewSettings.DialogWidth <> -1 Then
            ppDialog.Width = Me.PrintPreviewSettings.DialogWidth
        End If

        ppDialog.ShowDialog()
        ppDialog.Dispose()


    End Sub

    ''' <summary>
    ''' With All Pages selected, printing starts at the top-left page. Otherwise it starts at
    ''' the page that FromPage maps to.
    ''' </summary>
    Private Sub SetStartPage()

        If (Me.PrintDocument.PrinterSettings.PrintRange = PrintRange.AllPages) Then
            Me.CurrentPrintingPage.Reset()
            Return
        End If

        Me.ConvertPhysicalToLogicalPage(Me.CurrentPrintingPage, Me.PrintDocument.PrinterSettings.FromPage)

    End Sub

    ''' <summary>
    ''' Maps a 1-based physical page number to a page column and page row, counting across and
    ''' then down.
    ''' </summary>
    Private Sub ConvertPhysicalToLogicalPage(ByVal LogicalPage As Page, ByVal PhysicalPage As Int32)

        If PhysicalPage = 1 Then
            LogicalPage.x = 0
            LogicalPage.y = 0
            Return
        End If

        ' Worked example: with 3 page columns, physical page 5 becomes index 4, giving column
        ' 1 and row 1.
        PhysicalPage -= 1
        LogicalPage.x = PhysicalPage Mod Me.logicalPageDimensions.Width
        LogicalPage.y = PhysicalPage \ Me.logicalPageDimensions.Width

    End Sub

    ''' <summary>
    ''' Measures every visible band, then measures the widest one again so that only its page
    ''' breaks are recorded. Returns the widest total extent, which is 0 when no band needs a
    ''' page break.
    ''' </summary>
    Private Function GetBandsOverallWidth(ByVal addPageHOrgin As Boolean) As Double
        If Not (Me.grid.PrintLayout Is Nothing) Then

            Dim band As UltraGridBand = Nothing
            Dim widestBand As UltraGridBand = Nothing

            Dim maxOverallOrigin As Double = 0
            Dim pageExtent As Double = 0
            Dim totalExtent As Double = 0


            Dim i As Int32
            Dim bandCount As Int32 = Me.grid.PrintLayout.Bands.Count
            For i = 0 To bandCount - 1

                band = Me.grid.PrintLayout.Bands(i)
                pageExtent = 0
                totalExtent = 0


                Me.GetBandOverallWidth(pageExtent, totalExtent, band, False)

                ' Later bands replace the widest band only when strictly wider, so the first
                ' band wins a tie. If every band reports 0, no band is chosen and the second
                ' measure does nothing.
                If totalExtent > maxOverallOrigin Then
                    maxOverallOrigin = totalExtent
                    widestBand = band
                End If
            Next i

            ' The page-column count starts at 1, and StartNewPage adds one per break. The
            ' page-row count is cleared so CalculateFirstRows can rebuild the row pages.
            Me.logicalPageDimensions.Width = 1


            Me.logicalPageDimensions.Height = 0
            pageExtent = 0
            totalExtent = 0
            Me.GetBandOverallWidth(pageExtent, totalExtent, widestBand, addPageHOrgin)

            Return maxOverallOrigin
        End If
        Return 0.0
    End Function

    ''' <summary>
    ''' Walks the band's visible columns from left to right and starts a new page whenever a
    ''' column begins past the current page. totalExtent grows only inside StartNewPage, so a
    ''' band that fits on one page leaves it unchanged.
    ''' </summary>
    Private Sub GetBandOverallWidth(ByRef pageExtent As Double, _
                             ByRef totalExtent As Double, _
                             ByVal band As UltraGridBand, _
                             ByVal addPageHOrigin As Boolean)

        If band Is Nothing OrElse band.Columns Is Nothing Then
            Return
        End If

        If Me.grid.PrintLayout Is Nothing OrElse Me.grid.PrintLayout.Bands Is Nothing Then
            Return
        End If

        Dim pageRect As Size = Me.PhysicalPageMarginBoundsSize

        ' A hidden band adds no width and no page breaks.
        If band.HiddenResolved Then
            Return
        End If

        Dim headers As HeadersCollection = band.OrderedHeaders

        Dim colScrollRegions As ColScrollRegionsCollection = Me.grid.PrintLayout.GetColScrollRegions(False)

        colScrollRegions.InitializeMetrics()

        ' We need to calculate the band's metrics based on the layout
        ' and not the grid since the grid may be flagged for a reinitialize
        ' but layout metrics may have not been recalculated.


        If headers IsNot Nothing Then

            Dim column As UltraGridColumn
            Dim x As Int32
            Dim orderedColumns As New ArrayList()

            Dim extent As Int32 = 0
            Dim origin As Int32
            Dim colWidth As Int32

            ' Columns are taken from band.Columns and then sorted by position, so column order
            ' in the collection does not matter.
            For x = 0 To band.Columns.Count - 1
                column = band.Columns(x)
                If column IsNot Nothing AndAlso Not column.Hidden Then
                    origin = column.Header.OverallOrigin

                    colWidth = column.Header.Extent

                    ' In group headers, the column header extent is limited to the width of the
                    ' visible portion of the last column in a level. The (hidden) rest of the
                    ' last column can move to the left, but if it remains in view enough that
                    ' the column can move left, we need the max extent to be the full width of
                    ' the column.
                    If band.GroupsDisplayed AndAlso column.Group IsNot Nothing Then
                        If column.LastItemInLevel Then
                            Dim groupBounds As System.Drawing.Rectangle = New Rectangle()
                            Dim groupRegion As System.Drawing.Rectangle = New Rectangle()

                            column.Group.CalculateHeaderRect(groupBounds, groupRegion)
                            colWidth = groupBounds.Width - column.RelativeOrigin
                        End If
                    End If


                    ' The right edge of the rightmost column becomes the final range, so pages
                    ' are started until that edge is covered.
                    extent = Math.Max(extent, origin + colWidth)

                    orderedColumns.Add(New Range(column, origin, origin + colWidth))

                End If

            Next x
            ' Sorts by start, then by end. The padding range is added after the sort, so it is
            ' always last.
            orderedColumns.Sort()
            ' add a padding 
            orderedColumns.Add(New Range(Nothing, extent, extent))

            Dim ColPageStart As Double

            Dim clipMode As ColumnClipMode

            ColPageStart = pageExtent
            ' Without a holder, the clip mode falls back to Default.
            clipMode = If(Me.LogicalPageLayoutInfoHolder IsNot Nothing, Me.LogicalPageLayoutInfoHolder.ColumnClipMode, ColumnClipMode.Default)

            ' An unset clip mode becomes DontClip for group or row-layout bands, which keeps
            ' columns whole, and AsNecessary otherwise.
            If clipMode = 0 Then
                clipMode = If(band.GroupsDisplayed OrElse band.UseRowLayoutResolved, ColumnClipMode.DontClip, ColumnClipMode.AsNecessary)
            End If

            x = 0
            Do While x < orderedColumns.Count
                Dim range As Range = CType(orderedColumns(x), Range)

                ' A wide gap may need several empty page steps. Each step advances by one page
                ' width less 2 units, in unscaled units. For example, width 800 at scale 0.5
                ' advances 1596.
                While (Me.scaleFactor * (range.Start - ColPageStart) > pageRect.Width)

                    ColPageStart += ((pageRect.Width - 2) / Me.scaleFactor)

                    Me.StartNewPage(pageExtent, totalExtent, CLng(Fix(ColPageStart)), 0.0, addPageHOrigin)
                End While


                ' RepeatClippedColumns applies only when the column's right edge runs past the
                ' current page.
                If (ColumnClipMode.RepeatClippedColumns = clipMode) AndAlso (Me.scaleFactor * (range.End - ColPageStart) > pageRect.Width) Then
                    Dim fitsOnOnePage As Boolean = (Me.scaleFactor * (range.End - range.Start) > pageRect.Width)

                    ' The flag is True when the column is wider than a page, and such a column
                    ' never forces a break. A column starting within 2 units of the row
                    ' selector also stays put, in band 0 or when the view style has no
                    ' multi-row tiers.
                    If Not fitsOnOnePage AndAlso Math.Abs(band.GetOrigin(BandOrigin.RowSelector) - range.Start) <= 2 Then
                        If band.Index = 0 OrElse Not band.Layout.ViewStyleImpl.HasMultiRowTiers Then
                            fitsOnOnePage = True
                        End If
                    End If

                    ' The clipped column is moved whole to a new page that starts at its left
                    ' edge.
                    If Not fitsOnOnePage Then
                        Me.StartNewPage(pageExtent, totalExtent, range.Start, range.End - range.Start, addPageHOrigin)
                        ColPageStart = range.Start
                    End If
                End If

                x += 1
            Loop


        End If

    End Sub

    ''' <summary>
    ''' Closes the current page and opens the next one at origin. colWidth, in unscaled units,
    ''' is carried onto the new page, and origin is recorded only when addPageHOrigin is True.
    ''' </summary>
    Private Sub StartNewPage(ByRef pageExtent As Double, ByRef totalExtent As Double, ByVal origin As Int64, ByVal colWidth As Double, ByVal addPageHOrigin As Boolean)

        ' complete undone space
        totalExtent += Me.PhysicalPageMarginBoundsSize.Width - pageExtent

        ' Counts the unused rest of the current page, so totalExtent is a whole number of page
        ' widths plus the carried width. For example, page width 800 and pageExtent 300 add
        ' 500.
        pageExtent += Me.PhysicalPageMarginBoundsSize.Width - pageExtent

        ' Converts the carried column width to printed units. For example, 100 at scale 0.5
        ' carries 50 onto the new page.
        colWidth *= Me.scaleFactor

        pageExtent += colWidth
        totalExtent += colWidth

        ' starting new page since total extent exceeded page width

        If addPageHOrigin Then
            ' Page column N records the left origin of page N. Entry 0 is always 0.
            Me.SetPageHOrigin(Me.logicalPageDimensions.Width, origin)
            Me.logicalPageDimensions.Width += 1

        End If

        ' The new page already holds the carried column.
        pageExtent = colWidth

    End Sub

    ''' <summary>
    ''' Prints the logical page at CurrentPrintingPage, then advances it and sets HasMorePages.
    ''' </summary>
    Friend Sub PrintPage(ByVal sender As System.Object, ByVal ev As Printing.PrintPageEventArgs)

        Dim g As Graphics = ev.Graphics

        ' Shrinking is done by the graphics scale, so all layout below stays in unscaled grid
        ' units.
        If Me.scaleFactor <> 1.0 Then
            g.PageScale = CType(Me.scaleFactor, Single)
        End If
        Me.grid.IsPrinting = True
        Dim rect As System.Drawing.Rectangle = ev.MarginBounds

        ' Margin bounds are converted to unscaled units to match the PageScale above. For
        ' example, an 800-wide margin at scale 0.5 becomes 1600.
        If Me.scaleFactor <> 1.0 Then
            rect.X = CInt(Fix(rect.X / Me.scaleFactor))
            rect.Y = CInt(Fix(rect.Y / Me.scaleFactor))

            rect.Width = CInt(Fix(rect.Width / Me.scaleFactor))
            rect.Height = CInt(Fix(rect.Height / Me.scaleFactor))

        End If

        ' Set the extent of the ui element to the passed in rect
        ' This used to be done by the Print method of the ui element
        ' but was moved here to ensure it happens before ApplyScroll
        ' is called (since it uses the extent of the ui element)
        '
        CType(Me.grid.PrintLayout.UIElement, UIElement).Rect = rect

        ' Use LogicalPageInfo infrastructure to keep track
        ' of first row and column for each logical page
        ' 
        Dim pageNumber As Int64 = Me.GetPageHOrigin(Me.CurrentPrintingPage.x)
        Dim logicalPage As LogicalPageInfo = Me.GetLogicalPageInfo(Me.CurrentPrintingPage.y)
        Me.grid.PrintLayout.RowScrollRegions(0).SetFirstRow(logicalPage.FirstRow)
        Me.grid.PrintLayout.RowScrollRegions(0).SetDestroyVisibleRows()
        ' Scrolls the columns so the current page column's recorded origin sits at the left
        ' edge.
        Me.grid.PrintLayout.ColScrollRegions(0).Position = CInt(pageNumber)
        Me.grid.PrintLayout.ColScrollRegions(0).SetDestroyVisibleHeaders()
        CType(Me.grid.PrintLayout.UIElement, UIElement).Print(g, textNeedsClipping)
        Me.grid.IsPrinting = False

        ' The page index must be advanced after this page prints, because the print above
        ' reads it.
        ev.HasMorePages = Me.NextPageHelper()
        If Not ev.HasMorePages Then
            ' Resets the page index so a following print or preview starts from the range
            ' start again.
            Me.SetStartPage()
            ' reset flag
            Me.textNeedsClipping = False
        End If

    End Sub

    ''' <summary>
    ''' Advances across and then down. It returns False past the last row of pages or once the
    ''' page number exceeds ToPage.
    ''' </summary>
    Private Function NextPageHelper() As Boolean

        Dim setEOF As Boolean = False

        ' Worked example: with 2 page columns, (1,0) becomes (0,1), which is physical page 3.
        Me.CurrentPrintingPage.x += 1
        If (Me.CurrentPrintingPage.x >= Me.logicalPageDimensions.Width) Then

            Me.CurrentPrintingPage.x = 0
            Me.CurrentPrintingPage.y += 1

            If (Me.CurrentPrintingPage.y < Me.logicalPageDimensions.Height) Then

                setEOF = Me.MorePages()

            End If
        Else

            setEOF = Me.MorePages()


        End If


        Return setEOF
    End Function

    ''' <summary>
    ''' Prepares the page layout and start page before the first PrintPage call.
    ''' </summary>
    Friend Sub BeginPrint(ByVal sender As Object, ByVal e As Printing.PrintEventArgs)
        ' Check the value of calledFromPrint first since this routine can get called 
        ' three times when calling PrintDocument.Print() method
        ' 
        If Me._calledFromPrint Then


            ' We need to save a copy of the layout info so we can 
            ' check it against the layout info for the next print
            ' BeginPrint event. We do this here since this event 
            ' does not fire when doing a print preview
            ' 
            Me.SaveToCache()

            ' Fire the before print event to allow the user to
            ' change the defaultLayoutInfo object or the PrintDocument
            ' object of the Print Manager
            ' 
            Dim eArgs As New CancelablePrintEventArgs(Me.PrintDocument, Me.DefaultLayoutInfo, Me.grid.PrintLayout)

            Me.grid.FireEvent(GridEventIds.BeforePrint, eArgs)

            If eArgs.Cancel Then
                CType(e, Global.System.ComponentModel.CancelEventArgs).Cancel = True
                Return
            End If

            ' if we already calculated the page if and the user changed 
            ' something then reset the flag so we calculate the
            ' page extents again
            ' 
            If Me._hasCalculatedPageDimensions AndAlso Me.HaveCacheValuesChanged() Then
                Me._hasCalculatedPageDimensions = False
            End If

            ' Support for the ClippingOverride property of the
            ' PrintLayout.
            ' If it is set to Unset then test for printing functionality
            ' otherwise set the internal flag based on whether the
            ' property is set to Yes.
            ' We test for the printer functionality when the property is set
            ' to Unset (which also the default value) so we can hide the
            ' functionality from the user
            ' 

            Me.textNeedsClipping = Me.ShouldClipText()

        End If

        ' Calculate metrics even if called as a result of a Print Preview
        ' 
        If Not Me.HasCalculatedPageDimensions Then
            Me.CalculatePageDimensions()

            ' Set calledFromPrint to true in case there is a Print Preview and a
            ' Print
            ' 
            Me._calledFromPrint = True
        End If

        ' Runs on every call, so a preview and a later print each start from the selected
        ' range.
        Me.SetStartPage()
    End Sub

    ' Support for ClippingOverride property
    Private Function ShouldClipText() As Boolean
        ' Only Unset checks the printer name. Yes forces clipping, and any other value leaves
        ' it off.
        Dim returnVal As Boolean = False

        ' Use the defaultLayoutInfo to get the override value since
        ' logicalPageLayoutInfoHolder has already been reset
        ' 
        If Me._defaultLayoutInfo.ClippingOverride = Infragistics.Win.UltraWinGrid.ClippingOverride.Unset Then

            Dim index As Int32

            ' The printer name is upper-cased for every entry. A match on any entry turns
            ' clipping on.
            For index = 0 To Me.printerClipError.Length - 1

                ' _defaultLayoutInfo and the document exist here because BeginPrint read
                ' DefaultLayoutInfo and PrintDocument while building the BeforePrint
                ' arguments.
                Dim name As String = Me._printDocument.PrinterSettings.PrinterName.ToUpper(CultureInfo.CurrentCulture)
                Dim partialName As String = Me.printerClipError(index).ToUpper(CultureInfo.CurrentCulture)


                If name.IndexOf(partialName) <> -1 Then
                    ' bug in printing solved only with clipping turned ON

                    returnVal = True
                End If
            Next index

        ElseIf Me._defaultLayoutInfo.ClippingOverride = UltraWinGrid.ClippingOverride.Yes Then

            returnVal = True
        End If

        Return returnVal
    End Function

    ' We need to save the initial info that we used
    ' in calculating the pages so that we can check
    ' against the info the next time that we print to
    ' ensure that the user hasn't changed anything. If
    ' they have, we have to recalculate the page info.
    ' We store this information in the defaultLayoutInfo
    ' and the PrintDocument objects.
    '
    Private Sub SaveToCache()
        ' Only these fields and the page settings are compared later, so changes to other
        ' layout fields do not trigger recalculation.
        Me.cachedLogicalPageLayoutInfo = New LogicalPageLayoutInfo(Me.grid)
        Me.cachedPrintDocument = New PrintDocument()

        Me.cachedLogicalPageLayoutInfo.FitWidthToPages = Me.DefaultLayoutInfo.FitWidthToPages
        Me.cachedLogicalPageLayoutInfo.PageFooter = Me._defaultLayoutInfo.PageFooter
        Me.cachedLogicalPageLayoutInfo.PageFooterBorderStyle = Me._defaultLayoutInfo.PageFooterBorderStyle
        Me.cachedLogicalPageLayoutInfo.PageFooterHeight = Me._defaultLayoutInfo.PageFooterHeight
        Me.cachedLogicalPageLayoutInfo.PageHeader = Me._defaultLayoutInfo.PageHeader
        Me.cachedLogicalPageLayoutInfo.PageHeaderBorderStyle = Me._defaultLayoutInfo.PageHeaderBorderStyle
        Me.cachedLogicalPageLayoutInfo.PageHeaderHeight = Me._defaultLayoutInfo.PageHeaderHeight

        ' The page settings are cloned so later edits to the live document do not change the
        ' cached copy.
        Me.cachedPrintDocument.DefaultPageSettings = CType(Me.PrintDocument.DefaultPageSettings.Clone(), PageSettings)
    End Sub

    ' We need to save the initial info that we used
    ' in calculating the pages so that we can check
    ' against the info the next time that we print to
    ' ensure that the user hasn't changed anything. If
    ' they have, we have to recalculate the page info.
    ' We store this information in the defaultLayoutInfo
    ' and the PrintDocument objects.
    '
    Private Function HaveCacheValuesChanged() As Boolean
        ' Any difference forces pages to be recalculated. PaperSize is compared by reference,
        ' so a different PaperSize instance counts as a change.
        Return Me.cachedLogicalPageLayoutInfo.FitWidthToPages <> Me._defaultLayoutInfo.FitWidthToPages OrElse Not String.Equals(Me.cachedLogicalPageLayoutInfo.PageFooter, Me._defaultLayoutInfo.PageFooter) OrElse Me.cachedLogicalPageLayoutInfo.PageFooterBorderStyle <> Me._defaultLayoutInfo.PageFooterBorderStyle OrElse Me.cachedLogicalPageLayoutInfo.PageFooterHeight <> Me._defaultLayoutInfo.PageFooterHeight OrElse Not String.Equals(Me.cachedLogicalPageLayoutInfo.PageHeader, Me._defaultLayoutInfo.PageHeader) OrElse Me.cachedLogicalPageLayoutInfo.PageHeaderBorderStyle <> Me._defaultLayoutInfo.PageHeaderBorderStyle OrElse Me.cachedLogicalPageLayoutInfo.PageHeaderHeight <> Me._defaultLayoutInfo.PageHeaderHeight OrElse Me._defaultLayoutInfo.HasAppearanceChanged OrElse Not Me.cachedPrintDocument.DefaultPageSettings.Bounds.Equals(Me.PrintDocument.DefaultPageSettings.Bounds) OrElse Me.cachedPrintDocument.DefaultPageSettings.Landscape <> Me.PrintDocument.DefaultPageSettings.Landscape OrElse Not Me.cachedPrintDocument.DefaultPageSettings.Margins.Equals(Me.PrintDocument.DefaultPageSettings.Margins) OrElse Not Me.cachedPrintDocument.DefaultPageSettings.PaperSize Is Me.PrintDocument.DefaultPageSettings.PaperSize

    End Function

    ''' <summary>
    ''' Applies the print range to the next page index. With All Pages there is no upper limit
    ''' here.
    ''' </summary>
    Private Function MorePages() As Boolean

        If Me.PrintDocument.PrinterSettings.PrintRange = PrintRange.AllPages Then

            Return True
        End If


        ' The page number is 1-based, so a page equal to ToPage is still printed.
        If Me.CurrentPrintingPageNumber <= Me.PrintDocument.PrinterSettings.ToPage Then
            Return True

        End If
        Return False
    End Function

    Friend ReadOnly Property CurrentPrintingPageNumber() As Int32

        Get
            ' Worked example: with 3 page columns, x = 1 and y = 2 give 1 + 1 + 6 = 8.
            Return Me._currentPrintingPage.x + 1 + (Me._currentPrintingPage.y * Me.logicalPageDimensions.Width)
        End Get
    End Property

    Friend ReadOnly Property TotalNumberOfPages() As Int32

        Get
            ' Counts every cell of the page grid, including page columns that a given band
            ' leaves blank.
            Return (Me.logicalPageDimensions.Height * Me.logicalPageDimensions.Width)
        End Get

    End Property

    ''' <summary>
    ''' The horizontal span of one visible column in unscaled grid units. A Nothing column marks
    ''' the final padding span.
    ''' </summary>
    Private Class Range
        Implements IComparable

        Friend [Start] As Int32
        Friend [End] As Int32

        Friend column As UltraGridColumn = Nothing

        Friend Sub New(ByVal column As UltraGridColumn, ByVal start As Int32, ByVal [end] As Int32)

            Me.Start = start
            Me.End = [end]
            Me.column = column
        End Sub

        Private Function IComparable_CompareTo(ByVal x As Object) As Int32 Implements System.IComparable.CompareTo

            ' A range sorts after Nothing.
            If x Is Nothing Then
                Return 1
            End If

            ' Ranges with the same start are ordered by end, so the narrower range comes
            ' first.
            Dim i As Int32 = Me.Start.CompareTo(CType(x, Range).Start)
            If 0 = i Then
                i = Me.End.CompareTo(CType(x, Range).[End])
            End If
            Return i
        End Function

    End Class ' Range

End Class ' PrintManager


''' <summary>
''' A position in the page grid: x is the zero-based page column and y is the zero-based page
''' row.
''' </summary>
Friend Class Page
    Public x As Int32 = 0
    Public y As Int32 = 0

    Friend Sub New(ByVal x As Int32, ByVal y As Int32)

        Me.x = x
        Me.y = y
    End Sub

    Friend Sub Reset()

        Me.x = 0
        Me.y = 0
    End Sub

End Class

Public Class PrintPreviewSettings

    ''' <summary>
    ''' A value of -1 means unset for every setting, and ShowPrintPreviewDialog keeps its own
    ''' value in that case.
    ''' </summary>
    Private _zoom As Double = -1
    Private _dialogHeight As Int32 = -1
    Private _dialogWidth As Int32 = -1
    Private _dialogLeft As Int32 = -1
    Private _dialogTop As Int32 = -1

    Friend Sub New()
    End Sub

    Public Property Zoom() As Double

        Get
            Return Me._zoom
        End Get
        Set(ByVal Value As Double)

            If Me._zoom = Value Then
                Return
            End If

            Me._zoom = Value
        End Set
    End Property

    Public Property DialogHeight() As Int32
        Get
            Return Me._dialogHeight
        End Get
        Set(ByVal Value As Int32)
            If Me._dialogHeight = Value Then
                Return
            End If

            Me._dialogHeight = Value
        End Set
    End Property

    Public Property DialogWidth() As Int32
        Get
            Return Me._dialogWidth
        End Get
        Set(ByVal Value As Int32)
            If Me._dialogWidth = Value Then
                Return
            End If

            Me._dialogWidth = Value
        End Set
    End Property

    Public Property DialogTop() As Int32
        Get
            Return Me._dialogTop
        End Get
        Set(ByVal Value As Int32)
            If Me._dialogTop = Value Then
                Return
            End If

            Me._dialogTop = Value
        End Set
    End Property

    Public Property DialogLeft() As Int32
        Get
            Return Me._dialogLeft
        End Get
        Set(ByVal Value As Int32)
            If Me._dialogLeft = Value Then
                Return
            End If
            Me._dialogLeft = Value
        End Set
    End Property

End Class
