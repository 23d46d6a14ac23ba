' Presents one grid row per fixed-asset posted-depreciation nominal account and posts the chosen
' depreciation corrections as a single journal. The private collection builds its rows when
' constructed, and each row loads cost, depreciation, posted amounts and a stored rate for the
' current period's year, then derives the expected charge and the adjustment from that rate. The
' grid binds straight to the collection, so rate and adjustment edits land on the row objects.
' Posting turns every nonzero adjustment into a journal line, balances the batch against the
' depreciation control account, saves each rate and advances the nominal counter when the engine
' reports success. GetDialog wraps the control in a fixed form whose buttons route through the
' OnOkClicked, OnResetClicked and OnCancelClicked methods.
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Period
Imports Brarozo.SME.Financials.BusinessLogic

''' <summary>
''' User control whose grid, buttons, help provider and labels come from the designer partial;
''' Populate must run before Post, Reset or column resizing can act on any rows.
''' </summary>
Public Class DepreciationAdjuster


#Region " Private"

    ''' <summary>
    ''' One grid row; its public properties become the grid's columns, so renaming one breaks the
    ''' column names used in Populate and OnResize.
    ''' </summary>
    Private Class DepreciationAccount

#Region " Variables and Properties "

        Private mCode As String
        Private mDescription As String
        Private mCost As Double
        Private mRate As Single
        Private mDepreciation As Double
        Private mPosted As Double
        Private mActual As Double
        Private mAdjustment As Double
        ''' <summary>
        ''' Nominal account from the posted-depreciation subgroup; its NominalSet selects the
        ''' matching cost and depreciation balances, and its AccountID keys the stored rate.
        ''' </summary>
        Private mAccount As cNominalAccount
        Private mApplicationEngine As appEngine

        Public ReadOnly Property Code() As String
            Get
                Return mCode
            End Get
        End Property

        Public ReadOnly Property Description() As String
            Get
                Return mDescription
            End Get
        End Property

        Public ReadOnly Property Cost() As Double
            Get
                Return mCost
            End Get
        End Property

        ''' <summary>
        ''' Setting the rate recomputes Actual from Balance and then resets Adjustment to Actual
        ''' minus Posted, discarding any adjustment typed by hand. Example: Balance 8000, rate 25,
        ''' Posted 1500 gives Actual 2000.00 and Adjustment 500.
        ''' </summary>
        Public Property Rate() As Single
            Get
                Return mRate
            End Get
            Set(ByVal Value As Single)
                mRate = Value
                ' Balance reads mCost, so the rate must only be set after Reset has loaded and
                ' negated the cost; otherwise Actual is computed from stale figures.
                mActual = Math.Round(Balance * (mRate / 100), 2)
                Adjustment = Actual - Posted
            End Set
        End Property

        Public ReadOnly Property Depreciation() As Double
            Get
                Return mDepreciation
            End Get
        End Property

        ''' <summary>
        ''' Net book value. After Reset negates the summed cost, e.g. cost balances summing to
        ''' -10000 and depreciation 2000 give Balance 10000 - 2000 = 8000.
        ''' </summary>
        Public ReadOnly Property Balance() As Double
            Get
                Return mCost - mDepreciation
            End Get
        End Property

        Public ReadOnly Property Posted() As Double
            Get
                Return mPosted
            End Get
        End Property

        Public ReadOnly Property Actual() As Double
            Get
                Return mActual
            End Get
        End Property

        ''' <summary>
        ''' Editable in the grid; Post reads this value as is, so a hand-entered amount is posted
        ''' unless the rate is changed afterwards.
        ''' </summary>
        Public Property Adjustment() As Double
            Get
                Return mAdjustment
            End Get
            Set(ByVal Value As Double)
                mAdjustment = Value
            End Set
        End Property

        Public ReadOnly Property Account() As cNominalAccount
            Get
                Return mAccount
            End Get
        End Property

        Public ReadOnly Property ApplicationEngine() As appEngine
            Get
                Return mApplicationEngine
            End Get
        End Property

#End Region

#Region " Methods "

        ''' <summary>
        ''' Leaves every field empty; Reset cannot run on such an instance because it needs Account
        ''' and ApplicationEngine.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Loading happens inside the constructor, so building a row costs several balance queries
        ''' and a rate lookup.
        ''' </summary>
        Public Sub New(ByVal account As cNominalAccount, ByVal applicationEngine As appEngine)
            mAccount = account
            mApplicationEngine = applicationEngine
            Reset()
        End Sub

        ''' <summary>
        ''' Reloads all figures from the ledger, replacing any edits to Rate or Adjustment.
        ''' </summary>
        Public Sub Reset()
            Dim functions As New BRAROZO.SME.Functions.Functions
            Dim Groupcode, subgroupcode As String
            Dim separatorPos As Integer
            Dim cpCurrent As cPeriod
            Dim nomRate As New cNominalRate(ApplicationEngine.ConnectionBroker)
            Dim nominalAccountBalance As cNominalAccountBalance

            Groupcode = functions.GetNominalGroupLetter(NominalGroupIndex.FixedAssets)
            subgroupcode = functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Depreciation)

            cpCurrent = New cPeriod(ApplicationEngine.ConnectionBroker)

            ' Put correct period end date in cpCurrent
            If ApplicationEngine.CurrentNominalPeriodID = 0 Then
                ' With no current nominal period the year-end period is used, so balances come
                ' from that period's year.
                cpCurrent.PeriodId = cpCurrent.GetYearEndPeriodID
            Else
                cpCurrent.PeriodId = ApplicationEngine.CurrentNominalPeriodID
            End If

            ' Refresh fills PeriodYearID, which every balance query below depends on.
            cpCurrent.Refresh()

            ' InStrRev is one-based, so Substring(0, separatorPos - 1) keeps the text before the
            ' last " - ". "Plant - Posted" becomes "Plant"; a description without the
            ' separator is kept whole.
            separatorPos = InStrRev(Account.Description, " - ")
            If separatorPos = 0 Then
                mDescription = Account.Description
            Else
                mDescription = Account.Description.Substring(0, separatorPos - 1)
            End If

            ' AnalysisCode supplies the short code shown in the first grid column.
            mCode = Account.AnalysisCode

            'Cost
            nominalAccountBalance = New cNominalAccountBalance(ApplicationEngine.ConnectionBroker, Groupcode, Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Cost), Account.NominalSet, _
                                    cpCurrent.PeriodYearID, False, True)

            ' Cost, disposal and revaluation balances are summed into one figure for the same
            ' nominal set and year; the last two queries pass False where the cost query passes
            ' True.
            mCost = nominalAccountBalance.NomBalance
            nominalAccountBalance = New cNominalAccountBalance(ApplicationEngine.ConnectionBroker, Groupcode, Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.ActivityDisposal), Account.NominalSet, _
                                            cpCurrent.PeriodYearID, False, False)

            mCost = mCost + nominalAccountBalance.NomBalance
            nominalAccountBalance = New cNominalAccountBalance(ApplicationEngine.ConnectionBroker, Groupcode, Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.RevaluationReserve), Account.NominalSet, _
                                            cpCurrent.PeriodYearID, False, False)

            mCost = mCost + nominalAccountBalance.NomBalance

            'depreciation
            nominalAccountBalance = New cNominalAccountBalance(ApplicationEngine.ConnectionBroker, Groupcode, Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Depreciation), Account.NominalSet, _
                                    cpCurrent.PeriodYearID, False, True)

            ' Depreciation is kept in its stored sign, unlike cost, which is negated below.
            mDepreciation = nominalAccountBalance.NomBalance

            'Posted Depreciation
            nominalAccountBalance = New cNominalAccountBalance(ApplicationEngine.ConnectionBroker, Groupcode, Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.PostedDepreciation), Account.NominalSet, _
                                    cpCurrent.PeriodYearID, False, True)

            ' Posted holds what has already been charged through the posted-depreciation subgroup,
            ' the base the adjustment is measured from.
            mPosted = nominalAccountBalance.NomBalance

            ' Negation happens after all three cost parts are summed and before Rate is assigned,
            ' so Balance sees the final sign.
            mCost = -mCost

            nomRate.AccountId = Account.AccountID
            nomRate.Refresh()

            ' Assigning through the property, not the field, is what derives Actual and Adjustment
            ' for the freshly loaded figures.
            Rate = nomRate.NomRate
        End Sub

        ''' <summary>
        ''' Re-reads the stored rate record by account id before overwriting its rate, so only
        ''' NomRate changes on save.
        ''' </summary>
        Public Sub SaveRate()
            Dim nomRate As New cNominalRate(ApplicationEngine.ConnectionBroker)

            nomRate.AccountID = Account.AccountID
            nomRate.Refresh()

            nomRate.NomRate = mRate
            nomRate.Save()
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Holds the rows the grid is bound to; rows can only be added by the constructor, and the
    ''' grid's delete handler cancels removals.
    ''' </summary>
    Private Class DepreciationAccountCollection
        Inherits System.Collections.CollectionBase
        ''' <summary>
        ''' Kept for Post, which needs the engine for journals, counters, VAT codes and the control
        ''' account.
        ''' </summary>
        Dim applicationEngine As appEngine

#Region " Variables and properties "

        Default Public Property Item(ByVal index As Integer) As DepreciationAccount
            Get
                Return CType(List.Item(index), DepreciationAccount)
            End Get
            Set(ByVal Value As DepreciationAccount)
                List.Item(index) = Value
            End Set
        End Property

#End Region

#Region " Methods "

        Public Sub New(ByVal applicationEngine As appEngine)
            Dim functions As BRAROZO.SME.Functions.Functions = New BRAROZO.SME.Functions.Functions
            Dim accounts As cNominalList = New cNominalList
            Dim account As cNominalAccount
            Dim groupCode As String
            Dim subGroupCode As String

            groupCode = functions.GetNominalGroupLetter(NominalGroupIndex.FixedAssets)
            subGroupCode = functions.GetNominalSubGroupLetter(NominalSubGroupIndex.PostedDepreciation)

            Me.applicationEngine = applicationEngine

            ' Only accounts in the fixed-asset group's posted-depreciation subgroup are listed,
            ' giving one row per asset class.
            accounts.Populate(applicationEngine.ConnectionBroker, groupCode, subGroupCode, False)

            For Each account In accounts
                Add(New DepreciationAccount(account, applicationEngine))
            Next
        End Sub

        Private Function Add(ByVal depreciationAccount As DepreciationAccount) As Integer
            Return List.Add(depreciationAccount)
        End Function

        Private Sub Remove(ByVal depreciationAccount As DepreciationAccount)
            List.Remove(depreciationAccount)
        End Sub

        ''' <summary>
        ''' Reloads every row in place; the grid must be refreshed afterwards to show the new
        ''' values.
        ''' </summary>
        Public Sub Reset()
            Dim depreciationAccount As DepreciationAccount

            For Each depreciationAccount In List
                depreciationAccount.Reset()
            Next
        End Sub

        ''' <summary>
        ''' Builds and posts one balanced journal batch for all rows.
        ''' </summary>
        Public Sub Post()
            Dim journals As cJournalList = New cJournalList
            Dim journal As cJournalItem
            Dim accountJournal As cJournalItem
            Dim account As cNominalAccount
            ' The batch number is read before posting and only advanced on success, so a failed
            ' post leaves the same number for the next try. Example: counter 42 gives reference
            ' J42.
            Dim batchNumber As Integer = applicationEngine.LookupCodes.Counters.NominalCount
            Dim difference As Double
            Dim batchReference As String = "J" & batchNumber
            Dim depreciationAccount As DepreciationAccount
            Dim counters As Codes.cCounters
            Dim result As Integer

            For Each depreciationAccount In List
                ' Rows with a zero adjustment get no journal line, but their rate is still saved
                ' below.
                If depreciationAccount.Adjustment <> 0 Then
                    accountJournal = New cJournalItem(applicationEngine.ConnectionBroker)

                    accountJournal.NominalAccount = depreciationAccount.Account
                    accountJournal.PeriodID = applicationEngine.CurrentNominalPeriodID
                    accountJournal.BaseAmount = depreciationAccount.Adjustment
                    accountJournal.TransDate = applicationEngine.RunDate
                    accountJournal.BatchRef = batchReference
                    accountJournal.LedgerRef = "JE"
                    accountJournal.UserReference = "DPN ADJUST"
                    accountJournal.VATCode = applicationEngine.GetVatCode(cVATCode.enumVATCode.OUTSCOPE)

                    ' Accumulates the negative total of all adjustments so the control line
                    ' cancels them. Example: adjustments 500 and -200 give difference -300, and
                    ' the batch sums to zero.
                    difference = difference - depreciationAccount.Adjustment

                    journals.Add(accountJournal)
                End If

                depreciationAccount.SaveRate()
            Next

            ' The balancing line always goes to the engine's depreciation control account, looked
            ' up fresh by id.
            account = New cNominalAccount(applicationEngine.ConnectionBroker)

            account.AccountID = applicationEngine.ControlAccounts.Depreciation.AccountID
            account.Refresh()

            journal = New cJournalItem(applicationEngine.ConnectionBroker)

            journal.NominalAccount = account
            journal.VATCode = applicationEngine.GetVatCode(cVATCode.enumVATCode.OUTSCOPE)
            journal.PeriodID = applicationEngine.CurrentNominalPeriodID
            journal.TransDate = applicationEngine.RunDate
            journal.BatchRef = batchReference
            journal.LedgerRef = "JE"
            journal.UserReference = "DPN ADJUST"
            journal.BaseAmount = difference

            ' The control line is added whatever the total, so with no nonzero adjustments the
            ' batch holds only this line with an amount of zero.
            journals.Add(journal)

            result = applicationEngine.PostJournalEntries(journals)

            ' A result of 1 shows the closed-period message and leaves the counter alone; only -1
            ' advances it; any other value does nothing here.
            If result = 1 Then
                System.Windows.Forms.MessageBox.Show("A Depreciation Adjustment cannot be posted to a closed period." & System.Environment.NewLine & "Please change the Transaction Date.", "Closed Period", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
            ElseIf result = -1 Then
                counters = applicationEngine.LookupCodes.Counters
                ' Advances the shared nominal counter through the engine's lookup codes, so the
                ' next batch gets a new J reference.
                counters.NominalCount = counters.NominalCount + 1
                applicationEngine.LookupCodes.Counters.Save()
            End If

        End Sub

#End Region

    End Class

#End Region

#Region " UI "

    ''' <summary>
    ''' Raised after the matching On methods finish their own work, so handlers see the posted,
    ''' reset or closed state.
    ''' </summary>
    Public Event OkClicked As System.EventHandler
    Public Event ResetClicked As System.EventHandler
    Public Event CancelClicked As System.EventHandler

#End Region

#Region " UI Code"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

#Region " Properties "

#Region " Private "

    ''' <summary>
    ''' Created by Populate; Post and Reset dereference it without checking, so they require
    ''' Populate to have run.
    ''' </summary>
    Private mDepreciationAccounts As DepreciationAccountCollection

    Private ReadOnly Property DepreciationAccounts() As DepreciationAccountCollection
        Get
            Return mDepreciationAccounts
        End Get
    End Property


#End Region

#Region " Public "

    ''' <summary>
    ''' Host form set by GetDialog; OK posts only when it is set, and Cancel closes it.
    ''' </summary>
    Private mDialog As System.Windows.Forms.Form

    Friend Property Dialog() As System.Windows.Forms.Form
        Get
            Return mDialog
        End Get
        Set(ByVal Value As System.Windows.Forms.Form)
            mDialog = Value
        End Set
    End Property

    Private mShowButtons As Boolean
    ''' <summary>
    ''' Set only by GetDialog and shown in the confirmation message as the journal date; posting
    ''' itself takes the date from the engine's RunDate.
    ''' </summary>
    Private mRunDate As Date

    ''' <summary>
    ''' Shows or hides the rule line and the button panel together, for hosting the control without
    ''' its own buttons.
    ''' </summary>
    Public Property ShowButtons() As Boolean
        Get
            Return mShowButtons
        End Get
        Set(ByVal Value As Boolean)
            mShowButtons = Value
            Rule1.Visible = mShowButtons
            Panel1.Visible = mShowButtons
        End Set
    End Property

#End Region

#End Region

#Region " Methods "

#Region " Public "

    ''' <summary>
    ''' Builds a new collection, which reloads every row from the ledger, then binds it and lays out
    ''' the columns by property name.
    ''' </summary>
    Public Sub Populate(ByVal applicationEngine As appEngine)

        ' Set assets at cost and depreciation as datasources.
        mDepreciationAccounts = New DepreciationAccountCollection(applicationEngine)
        ' The grid derives its columns from the row class's public properties, which is why the
        ' hidden-column lines below are needed.
        UltraGrid1.DataSource = mDepreciationAccounts

        ' Set display layout of depreciation accounts
        UltraGrid1.DisplayLayout.AutoFitColumns = True
        ' Rate is made editable here and the later Rate block does not change that, so
        ' Rate and Adjustment are the columns left editable.
        UltraGrid1.DisplayLayout.Bands(0).Columns("Rate").CellActivation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit

        With UltraGrid1.DisplayLayout.Bands(0).Columns("Code")
            .Header.VisiblePosition = 0
            .Width = 40
            .LockedWidth = True
            .CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        End With

        With UltraGrid1.DisplayLayout.Bands(0).Columns("Description")
            .Header.VisiblePosition = 1
            .Width = 160
            .LockedWidth = True
            .CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        End With

        With UltraGrid1.DisplayLayout.Bands(0).Columns("Balance")
            .Header.VisiblePosition = 2
            .Width = 80
            .LockedWidth = True
            .Format = "#,###,##0.00"
            .CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            .CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        End With

        With UltraGrid1.DisplayLayout.Bands(0).Columns("Rate")
            .Header.VisiblePosition = 3
            .Width = 80
            .LockedWidth = True
            .Format = "#,###,##0.00"
            .CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
        End With

        With UltraGrid1.DisplayLayout.Bands(0).Columns("Actual")
            .Header.VisiblePosition = 4
            .Header.Caption = "Depreciation"
            .Width = 80
            .LockedWidth = True
            .Format = "#,###,##0.00"
            .CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            .CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        End With

        With UltraGrid1.DisplayLayout.Bands(0).Columns("Posted")
            .Header.VisiblePosition = 5
            .Width = 80
            .LockedWidth = True
            .Format = "#,###,##0.00"
            .CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            .CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        End With

        With UltraGrid1.DisplayLayout.Bands(0).Columns("Adjustment")
            .Header.VisiblePosition = 6
            .Width = 80
            .LockedWidth = True
            .Format = "#,###,##0.00"
            .CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
        End With

        ' These properties exist on the row class but are hidden; Balance and Actual show the
        ' derived values instead.
        UltraGrid1.DisplayLayout.Bands(0).Columns("Depreciation").Hidden = True
        UltraGrid1.DisplayLayout.Bands(0).Columns("Cost").Hidden = True
        UltraGrid1.DisplayLayout.Bands(0).Columns("Account").Hidden = True
        UltraGrid1.DisplayLayout.Bands(0).Columns("ApplicationEngine").Hidden = True

    End Sub

    ''' <summary>
    ''' Creates a form sized for the control, fills it from the engine and links both ways: the
    ''' control knows its form and the form knows the buttons.
    ''' </summary>
    Public Shared Function GetDialog(ByVal applicationEngine As appEngine) As System.Windows.Forms.Form

        Dim depreciationAdjuster As DepreciationAdjuster
        Dim result As System.Windows.Forms.Form = New System.Windows.Forms.Form

        ' Set the dialog box
        depreciationAdjuster = New DepreciationAdjuster
        depreciationAdjuster.Dock = System.Windows.Forms.DockStyle.Fill
        depreciationAdjuster.Populate(applicationEngine)
        depreciationAdjuster.Dialog = result
        ' Captured here so the confirmation message can show the journal date.
        depreciationAdjuster.mRunDate = applicationEngine.RunDate


        result.Icon = Nothing
        result.ShowInTaskbar = False
        result.ControlBox = False
        ' Matches the 600 reference width used in OnResize, so the column widths start near their
        ' designed sizes.
        result.Width = 608
        result.Controls.Add(depreciationAdjuster)
        result.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
        result.StartPosition = Windows.Forms.FormStartPosition.CenterParent
        ' Escape triggers Button2, the cancel path; Enter triggers Button3, which asks before
        ' posting.
        result.CancelButton = depreciationAdjuster.Button2
        result.AcceptButton = depreciationAdjuster.Button3
        result.Text = "Adjust Depreciation"

        Return result

    End Function

    Public Sub Post()
        DepreciationAccounts.Post()
    End Sub

    Public Sub Reset()
        DepreciationAccounts.Reset()
    End Sub


#End Region

#Region " Protected "

    ''' <summary>
    ''' Resizes the label panel to fit the wrapped help text, then scales the grid columns to the
    ''' grid's width.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        ' Resize rowheights and columnwidths of the grids
        Dim characterFittedCount As Integer
        Dim linesFilledCount As Integer
        Dim sizeF As New System.Drawing.SizeF(Panel2.Width, 500)
        Dim gr As System.Drawing.Graphics = Panel2.CreateGraphics

        gr.MeasureString(Label1.Text, Label1.Font, sizeF, System.Drawing.StringFormat.GenericDefault, characterFittedCount, linesFilledCount)
        ' Height is lines times font height plus bottom padding. Example: 3 lines, font height 13,
        ' padding 4 gives 43.
        Panel2.Height = linesFilledCount * Label1.Font.Height + Panel2.DockPadding.Bottom
        gr.Dispose()

        ' Before Populate the band has no columns, so column sizing is skipped.
        If UltraGrid1.DisplayLayout.Bands(0).Columns.Count > 0 Then

            ' Widths scale linearly from a 600-pixel layout. Example: a 900-pixel grid gives
            ' factor 1.5, so Code becomes 60 and the other listed columns 120; Description keeps
            ' its width.
            Dim factor As Double = UltraGrid1.Width / 600
            UltraGrid1.DisplayLayout.Bands(0).Columns("Code").Width = CInt(factor * 40)
            UltraGrid1.DisplayLayout.Bands(0).Columns("Rate").Width = CInt(factor * 80)
            UltraGrid1.DisplayLayout.Bands(0).Columns("Posted").Width = CInt(factor * 80)
            UltraGrid1.DisplayLayout.Bands(0).Columns("Actual").Width = CInt(factor * 80)
            UltraGrid1.DisplayLayout.Bands(0).Columns("Balance").Width = CInt(factor * 80)
            UltraGrid1.DisplayLayout.Bands(0).Columns("Depreciation").Width = CInt(factor * 80)
            UltraGrid1.DisplayLayout.Bands(0).Columns("Adjustment").Width = CInt(factor * 80)

        End If

        MyBase.OnResize(e)

    End Sub

    ''' <summary>
    ''' Sets Cancel before closing so the caller of ShowDialog sees a cancelled result; the event is
    ''' raised even without a host form.
    ''' </summary>
    Protected Overridable Sub OnCancelClicked(ByVal e As EventArgs)
        If Dialog IsNot Nothing Then
            Dialog.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Dialog.Close()
        End If
        RaiseEvent CancelClicked(Me, e)
    End Sub

    ''' <summary>
    ''' The confirmation defaults to No; answering Yes posts only when a host form is set, but
    ''' OkClicked is raised either way.
    ''' </summary>
    Protected Overridable Sub OnOkClicked(ByVal e As EventArgs)
        Dim result As DialogResult
        Dim message As String = "Are you sure you want to post a depreciation journal?" & Environment.NewLine & _
        "This journal will be dated " & mRunDate.ToLongDateString

        result = MessageBox.Show(message, "Fixed Asset Depreciation", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)

        If result = Windows.Forms.DialogResult.Yes Then
            If Dialog IsNot Nothing Then
                Post()
                ' For a form shown with ShowDialog, setting DialogResult ends the modal loop, so
                ' no explicit Close is needed here.
                Dialog.DialogResult = System.Windows.Forms.DialogResult.OK
            End If

            RaiseEvent OkClicked(Me, e)
        End If

    End Sub

    ''' <summary>
    ''' Reloads every row, then refreshes the grid rows so they redisplay the reloaded values,
    ''' before raising the event.
    ''' </summary>
    Protected Overridable Sub OnResetClicked(ByVal e As EventArgs)
        Reset()
        UltraGrid1.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.FireInitializeRow)
        RaiseEvent ResetClicked(Me, e)
    End Sub

#End Region

    Private Sub UltraGrid1_KeyPress1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UltraGrid1.KeyPress
        Dim functions As New BRAROZO.SME.Functions.Functions()

        ' When the helper returns True the keystroke is marked handled and never reaches the cell.
        e.Handled = functions.ValidateNumericInputChar(e.KeyChar, True)

    End Sub

    Private hasFired As Boolean

    Private Sub UltraGrid1_Error(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ErrorEventArgs) Handles UltraGrid1.Error
        'For some reason this this event is firing twice..
        'The first time through e.DataErrorInfo.Exception.Message returns a useful error message. But next time through this message is just 'Exception of type System.Exception was thrown.'
        'So I've used a module level variable hasFired to report the error messages each time, but reject the dialogs.
        Debug.WriteLine(e.DataErrorInfo.Exception.Message)

        ' The handler alternates: one pass handles the error and sets the flag, the next cancels
        ' silently and clears it.
        If hasFired Then
            e.Cancel = True
            hasFired = False
        Else

            'Note: This message is dependant on the locale
            Select Case e.DataErrorInfo.Exception.Message

                Case "Cannot widen from target type to primitive type."
                    ' An emptied cell is set to zero and the error cancelled, so clearing a number
                    ' means zero; other cells fall through without a change.
                    If e.DataErrorInfo.Cell.Text = "" Then
                        e.DataErrorInfo.Cell.Value = 0.0
                        e.Cancel = True
                    End If

                ' Text that cannot become a number selects the cell, warns the user and cancels
                ' the error dialog.
                Case "Unable to convert from: System.String to System.Double"
                    e.DataErrorInfo.Cell.Selected = True
                    MsgBox("Please enter a valid number.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Adjust Depreciation")
                    e.Cancel = True

            End Select

            hasFired = True
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        OnResetClicked(e)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        OnCancelClicked(e)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        OnOkClicked(e)
    End Sub

    Private Sub DepreciationAdjuster_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ctl As System.Windows.Forms.Control

        HelpProvider1.HelpNamespace = Application.StartupPath & "\" & "bkhelp.chm"

        ' Only direct children of the control receive the help keyword; controls nested inside
        ' panels are not visited.
        For Each ctl In Me.Controls
            HelpProvider1.SetHelpKeyword(ctl, "fixed_assets_adjust_depreciation.htm")
            HelpProvider1.SetHelpNavigator(ctl, System.Windows.Forms.HelpNavigator.Topic)
        Next

    End Sub

    Private Sub UltraGrid1_BeforeRowsDeleted(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventArgs) Handles UltraGrid1.BeforeRowsDeleted
        ' Cancelling every deletion keeps the grid rows matched to the accounts loaded from the
        ' ledger.
        e.Cancel = True
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' The base call raises Load first, so the help setup runs before the shared grid style is
        ' applied.
        MyBase.OnLoad(e)
        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(UltraGrid1)
    End Sub

#End Region

End Class
