' Lists nominal ledger transactions in an Infragistics grid and writes the ones not yet flagged as
' transferred to a CSV file for BRAROZO Accounts Production. One DataTable, dtSource, holds six
' string columns that GetAPDataTable adds once. It is cleared and refilled either with one row per
' ledger item or with one summary row per nominal account, depending on which radio button is
' chosen. Both fillers read through the cLedger that GetAPDataTable creates and the connection
' string taken from the engine, so the engine must be assigned and GetAPDataTable must run before
' either filler. After a CSV is written, the ledger items are flagged as transferred and the host
' form closes.
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles
Imports BRAROZO.SME.Financials.BusinessLogic

Public Class APIntegration
    Inherits System.Windows.Forms.UserControl

#Region "Local Memebers"

    ''' <summary>
    ''' Engine that supplies nominal account lookups, the run date and the current company; load and
    ''' export use it without a check, so it has to be set through setAppEngine first.
    ''' </summary>
    Private appFinancials As Financials.BusinessLogic.appEngine
    ''' <summary>
    ''' Ledger collection created in GetAPDataTable and repopulated by each filler and by the
    ''' export.
    ''' </summary>
    Private NomLedger As SME.Ledger.cLedger

    Private connectionString As String

    ''' <summary>
    ''' Used as the loop variable of GetAPDataTableFull.
    ''' </summary>
    Private LItem As SME.Ledger.cLedgerItem
    ''' <summary>
    ''' Shared by both views and returned by both fillers, so the grid is always bound to this one
    ''' instance; its columns are added only once.
    ''' </summary>
    Private dtSource As New DataTable
    ''' <summary>
    ''' Columns get only a name and a caption, so each keeps the default String type and values such
    ''' as Amount and Date are held as text.
    ''' </summary>
    Private dcNominalID As New DataColumn
    Private dcDate As New DataColumn
    Private dcPEriod As New DataColumn
    Private dcReference As New DataColumn
    Private dcAmount As New DataColumn
    Private dcTransAP As New DataColumn

#End Region

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Setting the engine also captures its connection string, which every Populate call in this
    ''' control uses; it must be set before the Load event fires.
    ''' </summary>
    Public Property setAppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine
        Get
            setAppEngine = appFinancials
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
            appFinancials = Value
            connectionString = appFinancials.ConnectionBroker
        End Set
    End Property

#End Region

#Region " Methods "
    Private Sub setupGridColumns()
        Dim I As Integer
        ' Columns are sized as shares of the control width less a 40-pixel margin, clamped at
        ' zero; for a 540-pixel control W is 500, giving NominalID 50, Date 75, Reference 150 and
        ' Amount 100.
        Dim W As Integer = Me.Width - 40
        If W < 0 Then W = 0

        With grdAPExport.DisplayLayout.Bands(0)

            ' Keys are matched in upper case so the DataTable's mixed-case names hit these cases;
            ' VisiblePosition orders the view as Amount, NominalID, Reference, Date, Period,
            ' Transferred, and any column not listed is hidden.
            For I = 0 To .Columns.Count - 1
                Select Case UCase(.Columns(I).Key)
                    Case "NOMINALID"
                        .Columns(I).Width = W * 0.1
                        .Columns(I).Header.VisiblePosition = 2
                        .Columns(I).CellActivation = Activation.NoEdit

                    Case "DATE"
                        .Columns(I).Width = W * 0.15
                        .Columns(I).Header.VisiblePosition = 4
                        .Columns(I).CellActivation = Activation.NoEdit
                        .Columns(I).Format = "dd/mm/yyyy"

                    Case "PERIOD"
                        .Columns(I).Width = W * 0.15
                        .Columns(I).Header.VisiblePosition = 5
                        .Columns(I).CellActivation = Activation.NoEdit
                    Case "REFERENCE"
                        .Columns(I).Width = W * 0.3
                        .Columns(I).Header.VisiblePosition = 3
                        .Columns(I).CellActivation = Activation.NoEdit

                    Case "AMOUNT"
                        .Columns(I).Header.VisiblePosition = 1
                        .Columns(I).Width = W * 0.2
                        .Columns(I).CellActivation = Activation.NoEdit
                        .Columns(I).CellAppearance.TextHAlign = HAlign.Right
                        .Columns(I).Format = "#0.00"

                    Case "TRANSAP"
                        .Columns(I).Header.VisiblePosition = 6
                        .Columns(I).Width = W * 0.1
                        .Columns(I).CellActivation = Activation.NoEdit
                        ' Only the Transferred column offers row filtering; its drop-down choices
                        ' are rebuilt in grdAPExport_BeforeRowFilterDropDown.
                        .Columns(I).AllowRowFiltering = DefaultableBoolean.True
                    Case Else
                        .Columns(I).Hidden = True

                End Select

            Next
        End With
        
    End Sub

    Private Sub APIntegration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ctl As Control
        ' Every top-level control opens the same help topic, from the chm file beside the
        ' executable.
        HelpProvider1.HelpNamespace = Application.StartupPath + "\bkhelp.chm"
        For Each ctl In Me.Controls
            HelpProvider1.SetHelpKeyword(ctl, "transfer_to_brarozo_accounts_production.htm")
            HelpProvider1.SetHelpNavigator(ctl, HelpNavigator.Topic)
        Next

        ' The guard keeps the columns from being added a second time, which would fail because
        ' each DataColumn and each name can belong to the table only once.
        If dtSource.Columns.Count = 0 Then
            ' Must come before the filler, since it creates NomLedger and the columns the filler
            ' writes to.
            GetAPDataTable()
            grdAPExport.DataSource = GetAPDataTableFull()
            rbAll.Checked = True
            setupGridColumns()
            grdAPExport.DisplayLayout.Bands(0).HeaderVisible = False
        End If
    End Sub

    ''' <summary>
    ''' Builds the schema only; columns are added in the order TransAP, Amount, Reference, Date,
    ''' Period, NominalID, while setupGridColumns sets the order shown.
    ''' </summary>
    Private Sub GetAPDataTable()
        NomLedger = New SME.Ledger.cLedger
        dcNominalID.Caption = "Nominal ID"
        dcNominalID.ColumnName = "NominalID"
        dcDate.Caption = "Date"
        dcDate.ColumnName = "Date"
        dcPEriod.Caption = "Period"
        dcPEriod.ColumnName = "Period"
        dcReference.Caption = "Reference"
        dcReference.ColumnName = "Reference"
        dcAmount.Caption = "Amount"
        dcAmount.ColumnName = "Amount"
        dcTransAP.Caption = "Transferred"
        dcTransAP.ColumnName = "TransAP"

        dtSource.Columns.Add(dcTransAP)
        dtSource.Columns.Add(dcAmount)
        dtSource.Columns.Add(dcReference)
        dtSource.Columns.Add(dcDate)
        dtSource.Columns.Add(dcPEriod)
        dtSource.Columns.Add(dcNominalID)

    End Sub

    ''' <summary>
    ''' Fills one grid row per ledger item returned for "ALL", clearing the previous rows first.
    ''' </summary>
    Private Function GetAPDataTableFull() As DataTable
        Dim dtRow As DataRow

        NomLedger.Populate(connectionString, "ALL")
        dtSource.Clear()
        For Each LItem In NomLedger
            dtRow = dtSource.NewRow()
            ' NominalID holds the account's AnalysisCode, not its AccountID.
            dtRow.Item("NominalID") = appFinancials.GetNominalAccount(LItem.NominalAccount.AccountID).AnalysisCode
            dtRow.Item("Date") = LItem.TransDate.ToShortDateString
            dtRow.Item("Period") = LItem.Period
            ' Trailing spaces of both parts are trimmed before joining, so "INV01   " and "B7 "
            ' give "INV01 B7".
            dtRow.Item("Reference") = (LItem.LedgerRef.TrimEnd(" ") + " " + LItem.BatchRef.TrimEnd(" "))
            dtRow.Item("Amount") = LItem.BaseAmount
            ' The flag becomes the text "Yes" or "No", which the export and the filter compare as
            ' strings.
            If LItem.TransAP = True Then
                dtRow.Item("TransAP") = "Yes"
            Else
                dtRow.Item("TransAP") = "No"
            End If
            dtSource.Rows.Add(dtRow)

        Next
        GetAPDataTableFull = dtSource
    End Function

    ''' <summary>
    ''' Builds a trial-balance style view: one row per nominal account holding the sum of its
    ''' untransferred items, dated today with period "ALL".
    ''' </summary>
    Private Function GetAPDataTableTB() As DataTable
        Dim dtRow As DataRow
        Dim allTransferred As Boolean
        Dim dblTotal As Double
        Dim NLItem As SME.Ledger.cLedgerItem
        Dim LedgerAccounts As New SME.Codes.cNominalList
        Dim NomAccount As SME.Codes.cNominalAccount
        dtSource.Clear()

        LedgerAccounts.Populate(connectionString, True)
        For Each NomAccount In LedgerAccounts
            NomLedger.Populate(connectionString, NomAccount.AccountID, False)
            dblTotal = 0
            allTransferred = True
            For Each NLItem In NomLedger
                ' Transferred items add nothing. For example, untransferred 100 and -30 plus a
                ' transferred 50 give 70 and "No", while an account whose items are all
                ' transferred, or that has none, gives 0 and "Yes".
                If Not NLItem.TransAP Then
                    dblTotal = dblTotal + NLItem.BaseAmount
                    allTransferred = False
                End If
            Next
            dtRow = dtSource.NewRow()
            dtRow.Item("NominalID") = appFinancials.GetNominalAccount(NomAccount.AccountID).AnalysisCode
            dtRow.Item("Date") = Today.ToShortDateString
            dtRow.Item("Period") = "ALL"
            dtRow.Item("Reference") = "TB From " & "IFIN"
            dtRow.Item("Amount") = dblTotal
            If allTransferred Then
                dtRow.Item("TransAP") = "Yes"
            Else
                dtRow.Item("TransAP") = "No"
            End If
            dtSource.Rows.Add(dtRow)
        Next
        GetAPDataTableTB = dtSource

    End Function
#End Region

#Region " Grid Layout/Behaviour Methods "

    Private Sub grdAPExport_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdAPExport.InitializeLayout
        e.Layout.Override.RowFilterMode = RowFilterMode.Default
        'do not allow column moving
        e.Layout.Override.AllowColMoving = AllowColMoving.NotAllowed

    End Sub

#End Region

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim ExportFile As String = "c:\grid.csv"
        Dim invalidChars As String = "/:"
        Dim prompt As String
        Dim sFile As String

        prompt = "Warning: The Export to BRAROZO Accounts Production can only" + vbCrLf + _
        "be done once per transaction. You are advised to take" + vbCrLf + _
        "a backup of your datafile before the export" + vbCrLf + _
        "so that you can re-export the selected transaction" + vbCrLf + _
        "if you need to." + vbCrLf + _
        "Press OK to continue with the export, or " + vbCrLf + _
        "cancel to abort the export"

        ' Nothing is written or flagged unless the user confirms with OK.
        If MsgBox(prompt, MsgBoxStyle.OKCancel, "Warning") = MsgBoxResult.Ok Then

            Me.SaveFileDialog.Filter = "BRAROZO Accounts Production Import Files|*.csv"
            Me.SaveFileDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            ' A company name holding any invalid path character is replaced by a fixed name; the
            ' rest of the file name comes from the run date in UTC.
            If appFinancials.CurrentCompany.Name.IndexOfAny(System.IO.Path.InvalidPathChars) = -1 Then
                sFile = appFinancials.RunDate.ToUniversalTime & " " & appFinancials.CurrentCompany.Name & ".CSV"
            Else
                sFile = appFinancials.RunDate.ToUniversalTime & " " & "BRAROZO Financials Company" & ".CSV"
            End If

            ' The date and time text can carry slashes and colons, so these and other characters
            ' awkward in file names become hyphens.
            sFile = sFile.Replace("<", "-")
            sFile = sFile.Replace(">", "-")
            sFile = sFile.Replace("?", "-")
            sFile = sFile.Replace("^", "-")
            sFile = sFile.Replace("%", "-")
            sFile = sFile.Replace("*", "-")
            sFile = sFile.Replace("|", "-")
            sFile = sFile.Replace("#", "-")
            sFile = sFile.Replace("/", "-")
            sFile = sFile.Replace("\", "-")
            sFile = sFile.Replace(":", "-")

            Me.SaveFileDialog.FileName = sFile


            Dim writer As IO.StreamWriter
            Dim NominalCode As String
            Dim NominalDescription As String
            Dim AmountCode As String
            Dim amount As Double
            Dim DateCode As String
            Dim ReferenceCode As String
            Dim csvLine As String
            Dim row1 As UltraGridRow
            Dim nomAccount As SME.Codes.cNominalAccount

            If Me.SaveFileDialog.ShowDialog = DialogResult.OK Then

                writer = New IO.StreamWriter(Me.SaveFileDialog.FileName)
                If Not writer Is Nothing Then

                    For Each row1 In grdAPExport.Rows
                        ' Rows whose Transferred text is "Yes", in any case, are skipped; every
                        ' other row becomes one CSV line.
                        If row1.Cells("TransAP").Text.ToUpper <> "YES" Then

                            amount = CDbl(row1.Cells(grdAPExport.DisplayLayout.Bands(0).Columns("AMOUNT")).Value)
                            ' Subtracting twice the value negates it, so 125.5 becomes 125.5 - 251
                            ' = -125.5 and every sign is reversed in the file.
                            amount = amount - (amount * 2)
                            AmountCode = amount.ToString
                            NominalCode = row1.Cells(grdAPExport.DisplayLayout.Bands(0).Columns("NOMINALID")).Value.ToString
                            nomAccount = appFinancials.GetNominalAccount(NominalCode)
                            NominalDescription = nomAccount.Description
                            DateCode = row1.Cells(grdAPExport.DisplayLayout.Bands(0).Columns("DATE")).Value.ToString
                            ReferenceCode = row1.Cells(grdAPExport.DisplayLayout.Bands(0).Columns("REFERENCE")).Value.ToString

                            ' Fields are written as amount, nominal code, account description,
                            ' date and reference, each passed through CsvField.
                            csvLine = CsvField(AmountCode) + "," + CsvField(NominalCode) + "," + CsvField(NominalDescription) + "," + CsvField(DateCode) + "," + CsvField(ReferenceCode)
                            writer.WriteLine(csvLine.TrimEnd(","))
                            csvLine = ""

                        End If
                    Next
                    ' Flags are saved only after every line is written and the file is closed, so
                    ' an exception while writing leaves the ledger unflagged.
                    writer.Close()

                    'Mark lines to exclude from next export
                    Dim ledgeritem As Ledger.cLedgerItem
                    ' Every item returned for "ALL" is flagged and saved, then Update is called on
                    ' the ledger; from then on each such item reads as "Yes" in both views.
                    NomLedger.Populate(connectionString, "ALL")
                    For Each ledgeritem In NomLedger
                        ledgeritem.TransAP = True
                        ledgeritem.Save()
                    Next
                    NomLedger.Update()

                    'close form
                    Me.ParentForm.Close()
                    ' The host form is closed before the completion message is shown.
                    MsgBox("Export to BRAROZO Accounts Production complete.", , "Export To BRAROZO")

                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' A value holding a comma, a quote or a line break is written in quotes, with its quotes
    ''' doubled, so that a CSV reader reads it back as one field. Other values stay as they are.
    ''' </summary>
    Private Shared Function CsvField(ByVal value As String) As String
        ' A Nothing value passes through unchanged, and the caller's concatenation turns it into
        ' an empty field.
        If value Is Nothing OrElse value.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) = -1 Then Return value
        Return """" + value.Replace("""", """""") + """"
    End Function

    Private Sub rbAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAll.Click
        ' Both fillers return the same dtSource, so the binding is cleared first to make the grid
        ' rebind, then the layout is reapplied to the rebuilt columns.
        grdAPExport.DataSource = Nothing
        grdAPExport.DataSource = GetAPDataTableFull()
        setupGridColumns()
        grdAPExport.Refresh()

    End Sub

    Private Sub rbTB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTB.Click
        ' Same rebinding sequence as rbAll_Click, this time with the per-account totals.
        grdAPExport.DataSource = Nothing
        grdAPExport.DataSource = GetAPDataTableTB()
        setupGridColumns()
        grdAPExport.Refresh()

    End Sub

    Private Sub grdAPExport_BeforeRowFilterDropDown(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowFilterDropDownEventArgs) Handles grdAPExport.BeforeRowFilterDropDown
        ' The count is taken before removal, and index 0 is removed that many times, which empties
        ' the list the grid built.
        Dim lItemCount As Integer = e.ValueList.ValueListItems.Count
        Dim dtEnum As ValueListItemEnumerator

        If UCase(e.Column.Key) = "TRANSAP" Then
            Dim I As Integer
            For I = 0 To lItemCount - 1
                e.ValueList.ValueListItems.Remove(0)
            Next

            ' The list is replaced by three fixed choices: All matches any value through Like "*",
            ' while Yes and No match the flag text exactly.
            Dim lvi As New ValueListItem
            lvi.DisplayText = "All"
            Dim allCondition As New FilterCondition(e.Column, FilterComparisionOperator.[Like], "*")
            lvi.DataValue = allCondition
            e.ValueList.ValueListItems.Add(lvi)

            lvi = New ValueListItem
            lvi.DisplayText = "Yes"
            Dim yesCondition As New FilterCondition(e.Column, FilterComparisionOperator.Equals, "Yes")

            lvi.DataValue = yesCondition
            e.ValueList.ValueListItems.Add(lvi)

            lvi = New ValueListItem
            lvi.DisplayText = "No"
            Dim noCondition As New FilterCondition(e.Column, FilterComparisionOperator.Equals, "No")
            lvi.DataValue = noCondition
            e.ValueList.ValueListItems.Add(lvi)
        End If
    End Sub

    Private Sub APIntegration_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim I As Integer
        Dim W As Integer
        ' Reapplies width shares of the clamped width on each resize, without touching column
        ' order or editing.
        W = Me.Width - 40
        If W < 0 Then W = 0
        With grdAPExport.DisplayLayout.Bands(0)

            For I = 0 To .Columns.Count - 1
                Select Case UCase(.Columns(I).Key)
                    Case "NOMINALID"
                        .Columns(I).Width = W * 0.1
                    Case "DATE"
                        .Columns(I).Width = W * 0.15
                    Case "PERIOD"
                        .Columns(I).Width = W * 0.1
                    Case "REFERENCE"
                        .Columns(I).Width = W * 0.3
                    Case "AMOUNT"
                        .Columns(I).Width = W * 0.2
                    Case "TRANSAP"
                        .Columns(I).Width = W * 0.1
                End Select
            Next
        End With
    End Sub

    Private Sub grdAPExport_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdAPExport.KeyDown
        ' Marking Delete as handled keeps the key from reaching the grid's own handling.
        If e.KeyCode = Keys.Delete Then
            e.Handled = True
        End If
    End Sub

    #Region " Theming "

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' The base call raises Load, so APIntegration_Load binds the data before the grid style is
        ' applied.
        MyBase.OnLoad(e)

        '
        ' Theme the grid
        '
        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(Me.grdAPExport)

    End Sub

#End Region

End Class
