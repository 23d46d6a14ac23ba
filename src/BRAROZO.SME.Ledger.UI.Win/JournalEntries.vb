' Provides a nominal journal entry editor: a grid bound to m_TempJournals, where each row holds
' one nominal account with either a debit or a credit, a VAT code, a VAT amount, a VAT in/out type
' and a narrative. Grid events check each edit in BeforeCellUpdate, copy it into the matching list
' item in AfterCellUpdate, and drive keyboard navigation in KeyDown. Shared application events for
' account and VAT selection, save-and-close, save-and-new, clear and form activation are
' subscribed in New and released on Disposed. Saving goes through SaveJournals: it checks the date
' and that the entries balance, reserves a batch number, builds signed postings in m_FinalPostings
' with GeneratePostingsList, posts them through the app engine and fires refresh events. AppEngine
' must be set before the control loads, because Load builds the dropdowns and the first row from
' it.
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.UI.Win.Controls
Imports BRAROZO.SME.Financials.Win.WinManager
Imports Infragistics
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles
Imports BRAROZO.SME.Functions


''' <summary>
''' Grid row index and m_TempJournals index are treated as the same throughout, so every Update
''' method and handler finds a cell's item with Row.Index. Each item this code adds to
''' m_TempJournals is a cCustomLedgerItem, and the later casts rely on that.
''' </summary>
Public Class JournalEntries
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Holds a single description string through Desc.
    ''' </summary>
    Private Class VAT_TYPE
        Private sDesc As String
        Public Sub New()
        End Sub

        Public Property Desc() As String
            Get
                Return sDesc
            End Get
            Set(ByVal Value As String)
                sDesc = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Journal item that adds separate Debits and Credits fields for grid entry. Every write in
    ''' this control stores a non-negative value, so the side of a line is known by which field is
    ''' non-zero; signs are applied only when GeneratePostingsList builds the postings.
    ''' </summary>
    Private Class cCustomLedgerItem
        Inherits cJournalItem
        Private m_dblDebits As Double
        Private m_dblCredits As Double

        Public Sub New()
        End Sub

        Public Property Debits() As Double
            Get
                Return m_dblDebits
            End Get
            Set(ByVal Value As Double)
                m_dblDebits = Value
            End Set
        End Property

        Public Property Credits() As Double
            Get
                Return m_dblCredits
            End Get
            Set(ByVal Value As Double)
                m_dblCredits = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The subscribed events are shared, so every open instance receives them; the selection
    ''' handlers filter by active control, and JournalEntries_Disposed removes the same six handlers
    ''' so the shared events stop reaching a disposed control.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()

        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNomAccountSelectedEvent, AddressOf NomAccountSelectedHandler
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnVATCodeSelectedEvent, AddressOf VATCodeSelectedHandler
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnJournalSaveAndCloseEvent, AddressOf JournalsSaveAndCloseHandler
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnJournalSaveAndNewEvent, AddressOf JournalsSaveAndNewHandler
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnJournalsClearEvent, AddressOf ClearJournalsEventHandler
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf SetAsActiveWindow
    End Sub

#Region "Property Declarations"
    ''' <summary>
    ''' Instance used only to raise refresh events (nominal list, balances, transaction grid, bank
    ''' contacts) after a successful post.
    ''' </summary>
    Private WithEvents m_Events As BRAROZO.SME.Financials.Win.Events.Events = New BRAROZO.SME.Financials.Win.Events.Events

    ''' <summary>
    ''' Saving only checks whether this is set before it decides on the bank contacts refresh; the
    ''' category test itself reads a shared member of finWindowsManager.
    ''' </summary>
    Public Property WindowsManager() As finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be assigned before Load, which uses its ConnectionBroker, RunDate and VAT code lookup;
    ''' every save and lookup path also goes through it.
    ''' </summary>
    Public WriteOnly Property AppEngine() As appEngine
        Set(ByVal Value As appEngine)
            m_AppIFin = Value
        End Set
    End Property

    Public Property Toolbar() As UltraToolbar
        Get
            Return m_Toolbar
        End Get
        Set(ByVal Value As UltraToolbar)
            m_Toolbar = Value
        End Set
    End Property

    Public Property ToolbarManager() As UltraToolbarsManager
        Get
            Return m_ToolbarManager
        End Get
        Set(ByVal Value As UltraToolbarsManager)
            m_ToolbarManager = Value
        End Set
    End Property

    ''' <summary>
    ''' The backing field has no declared type, so the getter converts it with CStr; the value is
    ''' used to build the cBank passed with the contacts refresh event after posting.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return CStr(m_sConnectionString)
        End Get
        Set(ByVal Value As String)
            m_sConnectionString = Value
        End Set
    End Property

    ''' <summary>
    ''' Set true by grid cell changes, reference text, date changes and each added default line;
    ''' cleared at the end of Load, by ClearJournals and by a successful save.
    ''' </summary>
    Public Property ChangesMade() As Boolean
        Get
            Return m_bChangesMade
        End Get
        Set(ByVal Value As Boolean)
            m_bChangesMade = Value
        End Set
    End Property

#End Region

#Region " Private Member Declarations "
    ''' <summary>
    ''' Two format sections, positive then negative: 1234.5 shows as "1,234.50 " with a trailing
    ''' space, and -1234.5 as "(1,234.50)-". Zero uses the positive section, giving "0.00 ".
    ''' </summary>
    Private Const JE_VALUE_FORMAT As String = "#,##0.00 ;(#,##0.00)-"
    Private Const INPUT_VAT_DESC As String = "INPUT"
    Private Const OUTPUT_VAT_DESC As String = "OUTPUT"
    Private m_AppIFin As appEngine
    Private m_Toolbar As UltraToolbar
    Private m_ToolbarManager As UltraToolbarsManager
    Private m_sConnectionString
    Private m_TempJournals As cJournalList = New cJournalList
    Private m_FinalPostings As cJournalList = New cJournalList
    ''' <summary>
    ''' Key of the last activated grid column, updated in grdJournals_AfterCellActivate; it starts
    ''' on the date column.
    ''' </summary>
    Private m_sCurCol As String = KEY_TRANSDATE
    ''' <summary>
    ''' Guards the one-time setup in JournalEntries_Load so that a second Load does not rebuild the
    ''' dropdowns or add another default line.
    ''' </summary>
    Private m_bInitialised As Boolean
    ''' <summary>
    ''' Batch number shared by all postings of one save; it forms the "J" batch reference in
    ''' GeneratePostingsList and is zero when none is held.
    ''' </summary>
    Private m_nBatchNo As Integer
    Private m_bChangesMade As Boolean
    Private NomCodeDropDown1 As NomCodeDropDown
    Private VATCodeDropDown1 As VATCodeDropDown
    ''' <summary>
    ''' Latest choices from the shared selection events; each is also written straight into the
    ''' active row's item.
    ''' </summary>
    Private m_SelectedNomAcc As cNominalAccount
    Private m_SelectedVATCode As cVATCode
    Private VATDescArray As ArrayList
    ''' <summary>
    ''' True only while SaveJournals runs from the two event-driven save handlers; grdJournals_Error
    ''' reads it to switch to save-time behaviour.
    ''' </summary>
    Private m_bJournalSave As Boolean
    Private m_oForms As finWindowsManager
    ''' <summary>
    ''' False until the first activation has loaded the journal toolbar; later activations rebuild
    ''' it from the two collections below.
    ''' </summary>
    Private bLocalToolbarCreated As Boolean
    ''' <summary>
    ''' Tool and popup button collections copied from CommonLedgerFuncs on first activation and
    ''' passed back to CreateSpecificToolbar on each later activation.
    ''' </summary>
    Private gToolsToInsertColl As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
    Private gNewPopupButtonsColl As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection

#Region "Nominal Code Selected Public Sub"
    ''' <summary>
    ''' Applies a nominal account chosen from the shared selection event to the active row, resets
    ''' its VAT code and amount, and fills the VAT In/Out cell.
    ''' </summary>
    Protected Sub NomAccountSelectedHandler()
        ' grdJournals_BeforeCellActivate sets this flag when an N/C cell that already has text is
        ' activated; the next selection event is then swallowed once and the flag is cleared, so
        ' merely entering a filled cell does not reset its VAT.
        If m_DisableNomCodeSelectedEvent = True Then
            m_DisableNomCodeSelectedEvent = False
            Exit Sub
        End If
        ' Because the event is shared, every open journal control receives it; only the control
        ' that has focus in its own form acts on it.
        If Me.ParentForm.ActiveControl Is Me Then
            Dim LI As cCustomLedgerItem
            m_SelectedNomAcc = NomCodeDropDown1.SetNomAccount
            m_TempJournals.Item(Me.grdJournals.ActiveRow.Index).NominalAccount = m_SelectedNomAcc
            LI = New cCustomLedgerItem
            LI = m_TempJournals(Me.grdJournals.ActiveRow.Index)
            LI.NominalAccount = m_SelectedNomAcc
            LI.VatType = GetDefaultVATType(LI.NominalAccount)
            ' Unlocks the VAT code and VAT amount cells once the row has an account.
            Me.grdJournals.DisplayLayout.Bands(0).Columns(KEY_VATCODE).CellActivation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit
            Me.grdJournals.DisplayLayout.Bands(0).Columns(KEY_BASEVATAMOUNT).CellActivation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit
            ' Changing the account always resets the VAT code to out of scope (9) and recomputes the
            ' VAT amount from it. Any VAT the user keyed in before is lost.
            LI.VATCode = m_AppIFin.GetVatCode(cVATCode.enumVATCode.OUTSCOPE)
            LI.BaseVATAmount = LI.DefaultVatAmount
            m_TempJournals(Me.grdJournals.ActiveRow.Index) = LI

            ' ReloadData makes InitializeRow copy the new account, code and amounts from the item
            ' into the unbound cells before the display is redrawn.
            Me.grdJournals.Rows.Refresh(RefreshRow.ReloadData)
            Me.grdJournals.Rows.Refresh(RefreshRow.RefreshDisplay)

            ' The In/Out cell is filled only when the row shows a VAT code; otherwise it is
            ' blanked.
            If Me.grdJournals.ActiveRow.Cells(KEY_VATCODE).Text <> "" Then
                If LI.VatType = BRAROZO.SME.VATType.InputVAT Then
                    Me.grdJournals.ActiveRow.Cells(KEY_VAT_TYPE).Value = INPUT_VAT_DESC '"INPUT"
                Else
                    Me.grdJournals.ActiveRow.Cells(KEY_VAT_TYPE).Value = OUTPUT_VAT_DESC '"OUTPUT"
                End If
            Else
                Me.grdJournals.ActiveRow.Cells(KEY_VAT_TYPE).Value = ""
            End If
        End If
    End Sub
#End Region

#Region "VAT Code Selected Public Sub"
    ''' <summary>
    ''' Stores a VAT code chosen from the shared selection event on the active row and refreshes the
    ''' In/Out cell from the account's group. Unlike UpdateVATCodeColumn it leaves BaseVATAmount as
    ''' it was.
    ''' </summary>
    Protected Sub VATCodeSelectedHandler()
        If Me.ParentForm.ActiveControl Is Me Then
            Dim LI As cCustomLedgerItem
            m_SelectedVATCode = VATCodeDropDown1.SetVATCode
            m_TempJournals.Item(Me.grdJournals.ActiveRow.Index).VATCode = m_SelectedVATCode
            LI = m_TempJournals(Me.grdJournals.ActiveRow.Index)
            LI.VatType = GetDefaultVATType(LI.NominalAccount)
            If LI.VatType = BRAROZO.SME.VATType.InputVAT Then
                Me.grdJournals.ActiveRow.Cells(KEY_VAT_TYPE).Value = INPUT_VAT_DESC '"INPUT"
            Else
                Me.grdJournals.ActiveRow.Cells(KEY_VAT_TYPE).Value = OUTPUT_VAT_DESC '"OUTPUT"
            End If
        End If
    End Sub
#End Region

#End Region

#Region "Form Load"
    ''' <summary>
    ''' Runs when the base Load event is raised from OnLoad, before the grid style is applied there.
    ''' </summary>
    Private Sub JournalEntries_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
        Dim ctl As Control
        ' Only direct child controls of this control get the help keyword and topic navigator;
        ' nested controls are not visited.
        For Each ctl In Me.Controls
            Me.HelpProvider1.SetHelpKeyword(ctl, "nominal_journal_entry.htm")
            Me.HelpProvider1.SetHelpNavigator(ctl, HelpNavigator.Topic)
        Next

        ' Order matters: the dropdowns and the In/Out list must exist before
        ' ConfigureJournalEntryGrid attaches them as value lists, and the data source must be
        ' bound before the first line is added and the columns are configured.
        If Not m_bInitialised Then
            NomCodeDropDown1 = New NomCodeDropDown(m_AppIFin.ConnectionBroker, NomCodeDropDown.NominalListSelection.None)
            VATCodeDropDown1 = New VATCodeDropDown(m_AppIFin.ConnectionBroker)
            CreateVATTypes()
            Me.grdJournals.DataSource = m_TempJournals
            AddDefaultJELine()
            ConfigureJournalEntryGrid()
            Me.dateEdJournalDate.Value = m_AppIFin.RunDate
            m_bInitialised = True
            ' Setting the date fires dateEdJournalDate_ValueChanged and AddDefaultJELine also sets
            ' the flag, so it is cleared last to start the form with no pending changes.
            m_bChangesMade = False
        End If
    End Sub

    ''' <summary>
    ''' Save prompt for the closing form. Cancel keeps the form open, Yes keeps it open only if
    ''' SaveJournals fails, and No disposes this control without saving.
    ''' </summary>
    Protected Sub GenericFormClosing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim bSaved As Boolean
        Dim frm As System.Windows.Forms.Form = CType(sender, System.Windows.Forms.Form)
        Dim MsgBRes As MsgBoxResult
        ' The sender may be any form; only a close of this control's own parent form is acted on,
        ' matched by window handle.
        If frm.Handle.Equals(Me.ParentForm.Handle) Then
            MsgBRes = MsgBox("Do you wish to save the Journal Entries?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question)
            If MsgBRes = MsgBoxResult.Cancel Then
                e.Cancel = True
            ElseIf MsgBRes = MsgBoxResult.Yes Then
                bSaved = SaveJournals()
                If Not bSaved Then e.Cancel = True
            Else
                Me.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' When bTestIfCanBeSaved is True it returns enum value 1 without saving. Otherwise it runs
    ''' SaveJournals and returns enum value 3 on failure; on success the result is left at the
    ''' function's default value.
    ''' </summary>
    Public Function SaveData(ByVal bTestIfCanBeSaved As Boolean) As BRAROZO.SME.SaveReturnEnum
        If Not bTestIfCanBeSaved Then
            If Not SaveJournals() Then
                SaveData = CType(3, BRAROZO.SME.SaveReturnEnum)
            End If
        Else
            SaveData = CType(1, BRAROZO.SME.SaveReturnEnum)
        End If
    End Function
#End Region

    ''' <summary>
    ''' Appends a line that balances the entries so far. With a debit row of 100 and a credit row of
    ''' 40 the total from CalculateTotalAdjustments is -60, so the new line gets Credits 60; with
    ''' credit 100 and debit 40 it is +60 and the line gets Debits 60. On an empty or balanced list
    ''' the line is a zero credit.
    ''' </summary>
    Private Sub AddDefaultJELine()
        Dim LI As New cCustomLedgerItem
        Dim dblTempTotal As Double
        dblTempTotal = CalculateTotalAdjustments()
        If dblTempTotal > 0 Then
            LI.Debits = Math.Abs(dblTempTotal)
        Else
            LI.Credits = Math.Abs(dblTempTotal)
        End If
        LI.BaseAmount = Math.Abs(dblTempTotal)
        ' The VAT amount is taken from the default before the VAT code is assigned, so it reflects
        ' the item's state at that point and not the out-of-scope code set next.
        LI.BaseVATAmount = LI.DefaultVatAmount
        LI.VATCode = m_AppIFin.GetVatCode(cVATCode.enumVATCode.OUTSCOPE)
        m_TempJournals.Add(LI)
        Me.grdJournals.Rows.Refresh(RefreshRow.RefreshDisplay)
        m_bChangesMade = True
    End Sub
    ''' <summary>
    ''' Returns the sum of credits minus debits over all temp lines; positive means credits exceed
    ''' debits. An empty list gives 0.
    ''' </summary>
    Private Function CalculateTotalAdjustments() As Double
        Dim LI As cCustomLedgerItem
        For Each LI In m_TempJournals
            CalculateTotalAdjustments += -LI.Debits + LI.Credits
        Next
    End Function
    ''' <summary>
    ''' The In/Out dropdown lists the two plain strings INPUT and OUTPUT; UpdateVATTypeColumn maps
    ''' them back to the VATType enum.
    ''' </summary>
    Private Sub CreateVATTypes()
        VATDescArray = New ArrayList
        VATDescArray.Add(INPUT_VAT_DESC)
        VATDescArray.Add(OUTPUT_VAT_DESC)
        Me.VATTypeDropDown.DataSource = VATDescArray
    End Sub

#Region "Configure Journal Grid"
    ''' <summary>
    ''' Sets which columns show, their dropdowns, captions, widths, order, number formats and the
    ''' three footer totals. It expects grdJournals_InitializeLayout to have added the unbound
    ''' columns and the two dropdown controls to exist.
    ''' </summary>
    Private Sub ConfigureJournalEntryGrid()
        Dim iColIndex As Integer
        Dim i As Integer
        Dim sKey As String

        Me.grdJournals.DisplayLayout.AutoFitColumns = True
        With Me.grdJournals.DisplayLayout.Bands(0)
            iColIndex = .Columns.Count
            ' Every column key is upper-cased and compared with the KEY_ constants; only the eight
            ' listed columns stay visible and all others in the band are hidden.
            For i = 0 To iColIndex - 1
                sKey = .Columns(i).Key.ToUpper
                Select Case sKey
                    Case KEY_NOMCODE, KEY_NOMDESC, KEY_DEBIT, KEY_CREDIT, KEY_VATCODE, KEY_NARRATIVE, KEY_BASEVATAMOUNT, KEY_VAT_TYPE
                        .Columns(i).Hidden = False
                    Case Else
                        .Columns(i).Hidden = True
                End Select
            Next

            ' DropDownValidate with a value list limits these cells to entries of the nominal, VAT
            ' code and In/Out lists; invalid entries end up in grdJournals_Error.
            .Columns(KEY_NOMCODE).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate
            .Columns(KEY_NOMCODE).ValueList = NomCodeDropDown1.ultraDropNom
            .Columns(KEY_VATCODE).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate
            .Columns(KEY_VATCODE).ValueList = VATCodeDropDown1.ultraDropVAT
            .Columns(KEY_VAT_TYPE).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate
            .Columns(KEY_VAT_TYPE).ValueList = Me.VATTypeDropDown

            .Columns(KEY_NOMCODE).Header.Caption = "N/C"
            .Columns(KEY_NOMDESC).Header.Caption = "Nominal Account"
            .Columns(KEY_VATCODE).Header.Caption = "VAT/C"
            .Columns(KEY_BASEVATAMOUNT).Header.Caption = "VAT Amount"
            .Columns(KEY_NARRATIVE).Header.Caption = "Narrative"

            ' Date and Reference are hidden by the loop above, so these captions only appear if
            ' the columns are later shown.
            .Columns(KEY_TRANSDATE).Header.Caption = "Date"
            .Columns(KEY_DEBIT).Header.Caption = "Debits"
            .Columns(KEY_CREDIT).Header.Caption = "Credits"

            .Columns(KEY_REF).Header.Caption = "Reference"
            .Columns(KEY_VAT_TYPE).Header.Caption = "VAT In/Out"

            .Columns(KEY_DEBIT).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Columns(KEY_CREDIT).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Columns(KEY_BASEVATAMOUNT).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Columns(KEY_DEBIT).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Columns(KEY_CREDIT).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Columns(KEY_BASEVATAMOUNT).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Columns(KEY_DEBIT).Format = JE_VALUE_FORMAT
            .Columns(KEY_CREDIT).Format = JE_VALUE_FORMAT
            .Columns(KEY_BASEVATAMOUNT).Format = JE_VALUE_FORMAT

            .Columns(KEY_NOMCODE).Width = 62
            .Columns(KEY_NOMDESC).Width = 200
            .Columns(KEY_DEBIT).Width = 120
            .Columns(KEY_CREDIT).Width = 120
            .Columns(KEY_VATCODE).Width = 60
            .Columns(KEY_VAT_TYPE).Width = 60
            .Columns(KEY_BASEVATAMOUNT).Width = 100

            ' Sets the left-to-right order N/C, Nominal Account, Debits, Credits, VAT/C, VAT
            ' Amount, VAT In/Out, Narrative, which KeyDown's NextCell and PrevCell then follow.
            .Columns(KEY_NOMCODE).Header.VisiblePosition = 0
            .Columns(KEY_NOMDESC).Header.VisiblePosition = 1
            .Columns(KEY_DEBIT).Header.VisiblePosition = 2
            .Columns(KEY_CREDIT).Header.VisiblePosition = 3
            .Columns(KEY_VATCODE).Header.VisiblePosition = 4
            .Columns(KEY_BASEVATAMOUNT).Header.VisiblePosition = 5
            .Columns(KEY_VAT_TYPE).Header.VisiblePosition = 6
            .Columns(KEY_NARRATIVE).Header.VisiblePosition = 7


            ' The account description is filled from the chosen account in InitializeRow, so users
            ' cannot edit it; the disabled fore colour keeps its text readable.
            .Columns(KEY_NOMDESC).CellActivation = Activation.NoEdit
            .Columns(KEY_NOMDESC).CellAppearance.ForeColorDisabled = SystemColors.WindowText

            ' Footer sums of debits, credits and VAT, each keyed by its column key so the Update
            ' methods can refresh them by name. "{0:###,###0.00}" shows 1234567.5 as
            ' "1,234,567.50".
            .Summaries.Add(KEY_DEBIT, Infragistics.Win.UltraWinGrid.SummaryType.Sum, .Columns(KEY_DEBIT))
            .Summaries.Add(KEY_CREDIT, Infragistics.Win.UltraWinGrid.SummaryType.Sum, .Columns(KEY_CREDIT))
            .Summaries.Add(KEY_BASEVATAMOUNT, Infragistics.Win.UltraWinGrid.SummaryType.Sum, .Columns(KEY_BASEVATAMOUNT))
            .Summaries.Item(KEY_DEBIT).Appearance.BackColor = SystemColors.Window
            .Summaries.Item(KEY_CREDIT).Appearance.BackColor = SystemColors.Window
            .Summaries.Item(KEY_DEBIT).Appearance.BorderColor = SystemColors.ControlLight
            .Summaries.Item(KEY_CREDIT).Appearance.BorderColor = SystemColors.ControlLight
            .Summaries.Item(KEY_BASEVATAMOUNT).Appearance.BorderColor = SystemColors.ControlLight
            .Summaries.Item(KEY_BASEVATAMOUNT).Appearance.BackColor = SystemColors.Window
            .SummaryFooterCaption = ""
            .Summaries.Item(KEY_DEBIT).Appearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Summaries.Item(KEY_DEBIT).DisplayFormat = "{0:###,###0.00}"
            .Summaries.Item(KEY_CREDIT).Appearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Summaries.Item(KEY_CREDIT).DisplayFormat = "{0:###,###0.00}"
            .Summaries.Item(KEY_BASEVATAMOUNT).Appearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Summaries.Item(KEY_BASEVATAMOUNT).DisplayFormat = "{0:###,###0.00}"
        End With


        Me.grdJournals.DisplayLayout.Bands(0).Override.SummaryFooterCaptionVisible = Infragistics.Win.DefaultableBoolean.False
        Me.grdJournals.DisplayLayout.Override.BorderStyleSummaryFooter = Infragistics.Win.UIElementBorderStyle.Solid
        Me.grdJournals.DisplayLayout.Override.SummaryFooterAppearance.BackColor = SystemColors.Window
        Me.grdJournals.DisplayLayout.Override.SummaryFooterAppearance.BorderColor = SystemColors.ControlLight

        Me.grdJournals.DisplayLayout.Override.RowAppearance.BorderColor = SystemColors.ControlLight
        Me.grdJournals.DisplayLayout.Bands(0).Override.CellAppearance.BorderColor = SystemColors.ControlLight
    End Sub
#End Region
    ' Begin Mod - Raised for Bug id:5100 04/04/2008
    Private Sub grdJournals_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdJournals.InitializeLayout
        ' Adds seven unbound columns at the end of the band when the layout is first built;
        ' InitializeRow fills them from the list items. The other keys the grid uses, such as
        ' BASEVATAMOUNT, TRANSDATE and USERREFERENCE, are not inserted here and are expected on
        ' the band from the bound list.
        Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid)
        Dim layout As Infragistics.Win.UltraWinGrid.UltraGridLayout = e.Layout
        Dim band As Infragistics.Win.UltraWinGrid.UltraGridBand = grid.DisplayLayout.Bands(0)

        ' insert the new column
        band.Columns.Insert(band.Columns.Count, KEY_NOMCODE)
        band.Columns(KEY_NOMCODE).DataType = GetType(System.String)
        band.Columns.Insert(band.Columns.Count, KEY_NOMDESC)
        band.Columns.Insert(band.Columns.Count, KEY_DEBIT)
        band.Columns.Insert(band.Columns.Count, KEY_CREDIT)
        band.Columns.Insert(band.Columns.Count, KEY_VATCODE)
        band.Columns.Insert(band.Columns.Count, KEY_NARRATIVE)
        band.Columns.Insert(band.Columns.Count, KEY_VAT_TYPE)
        band.Columns(KEY_NOMDESC).DataType = GetType(System.String)
        ' Debits and Credits are typed as Double so the footer Sum summaries can total them.
        band.Columns(KEY_DEBIT).DataType = GetType(System.Double)
        band.Columns(KEY_CREDIT).DataType = GetType(System.Double)
        band.Columns(KEY_VATCODE).DataType = GetType(System.Int32)
        band.Columns(KEY_NARRATIVE).DataType = GetType(System.String)
        band.Columns(KEY_VAT_TYPE).DataType = GetType(System.String)
        ' Begin Mod - Raised for Bug id:5220 28/04/2008
        layout.Override.ExpansionIndicator = Infragistics.Win.UltraWinGrid.ShowExpansionIndicator.Never
        ' End Mod - Raised for Bug id:5220 28/04/2008
    End Sub

    ''' <summary>
    ''' All keys are upper case because handlers compare them with Column.Key.ToUpper; a lower-case
    ''' key here would never match there.
    ''' </summary>
    Private Const KEY_VATCODE As String = "TAXCODE"
    Private Const KEY_NARRATIVE As String = "JE_NARRATIVE"
    Private Const KEY_NOMCODE As String = "NOMCODE"
    Private Const KEY_NOMDESC As String = "NOMDESC"
    Private Const KEY_TRANSDATE As String = "TRANSDATE"
    Private Const KEY_REF As String = "USERREFERENCE"
    Private Const KEY_DEBIT As String = "DEBITS"
    Private Const KEY_CREDIT As String = "CREDITS"
    Private Const KEY_BASEAMOUNT As String = "BASEAMOUNT"
    Private Const KEY_BASEVATAMOUNT As String = "BASEVATAMOUNT"
    Private Const KEY_VAT_TYPE As String = "VAT_TYPE"
    ''' <summary>
    ''' Supplies the per-character input filters used in grdJournals_KeyPress.
    ''' </summary>
    Private m_Funcs As BRAROZO.SME.Functions.Functions = New BRAROZO.SME.Functions.Functions

    ''' <summary>
    ''' Copies each bound item into the unbound cells: account code and description, VAT code,
    ''' formatted debit and credit, and the In/Out text.
    ''' </summary>
    Private Sub grdJournals_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdJournals.InitializeRow
        Dim tempNarrative As cNarrative = New cNarrative
        Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid
        grid = CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid)

        ' Cell activation and row activation events are switched off while cell values are
        ' written, so filling a row does not run those handlers, and are switched back on at the
        ' end.
        grid.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.BeforeCellActivate, False)
        grid.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.AfterRowActivate, False)

        Dim cellText As String
        cellText = CType(grid.DataSource, cJournalList).Item(e.Row.Index).NominalAccount.AnalysisCode
        e.Row.Cells(KEY_NOMCODE).Value = cellText
        cellText = CType(grid.DataSource, cJournalList).Item(e.Row.Index).NominalAccount.Description
        e.Row.Cells(KEY_NOMDESC).Value = cellText

        cellText = CType(grid.DataSource, cJournalList).Item(e.Row.Index).VATCode.Code
        ' A row with no VAT code shows "0" in the integer-typed VAT/C column instead of an empty
        ' string.
        If cellText = "" Then cellText = "0"
        e.Row.Cells(KEY_VATCODE).Value = cellText

        ' Amounts are shown as absolute values through JE_VALUE_FORMAT, so a debit of 1500 appears
        ' as "1,500.00 " and the negative section is not reached.
        cellText = Format(System.Math.Abs(CType(grid.DataSource, cJournalList).Item(e.Row.Index).Debits), JE_VALUE_FORMAT)
        e.Row.Cells(KEY_DEBIT).Value = cellText

        cellText = Format(System.Math.Abs(CType(grid.DataSource, cJournalList).Item(e.Row.Index).Credits), JE_VALUE_FORMAT)
        e.Row.Cells(KEY_CREDIT).Value = cellText

        ' The enum name is compared as text; a VAT type that is neither InputVAT nor OutputVAT
        ' leaves the In/Out cell as it was.
        cellText = CType(grid.DataSource, cJournalList).Item(e.Row.Index).VatType.ToString
        If cellText = BRAROZO.SME.VATType.InputVAT.ToString Then
            e.Row.Cells(KEY_VAT_TYPE).Value = INPUT_VAT_DESC
        ElseIf cellText = BRAROZO.SME.VATType.OutputVAT.ToString Then
            e.Row.Cells(KEY_VAT_TYPE).Value = OUTPUT_VAT_DESC
        End If

        grid.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.BeforeCellActivate, True)
        grid.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.AfterRowActivate, True)

    End Sub
    ''' <summary>
    ''' Set when Tab or Enter rejects an invalid nominal code, and cleared at the start of each
    ''' KeyDown; while set, grdJournals_BeforeEnterEditMode skips its empty-code check.
    ''' </summary>
    Dim isNomChecked As Boolean = False
    ''' <summary>
    ''' Text the user typed in the N/C cell, kept so it can be restored when it does not match the
    ''' dropdown's selected code.
    ''' </summary>
    Dim nomText As String = String.Empty

    ''' <summary>
    ''' Keyboard handling while a cell is active: F6 copies from the row above, F8 switches the
    ''' dropdown display, arrow keys move between cells staying in edit mode, and Tab or Enter check
    ''' codes, move on and add new lines.
    ''' </summary>
    Private Sub grdJournals_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdJournals.KeyDown
        isNomChecked = False
        With CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid)
            If Not .ActiveCell Is Nothing Then
                ' F6 copies the value of the same column from the previous row into the active
                ' cell; on the first row it does nothing.
                If e.KeyData = Keys.F6 Then
                    With CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid)
                        e.Handled = True
                        If Not .ActiveCell Is Nothing Then
                            Dim row As Infragistics.Win.UltraWinGrid.UltraGridRow
                            Dim cell As Infragistics.Win.UltraWinGrid.UltraGridCell
                            row = .ActiveCell.Row
                            cell = .ActiveCell

                            If row.Index >= 1 Then
                                If cell.Column.Key <> KEY_NARRATIVE Then
                                    cell.Value = .Rows(row.Index - 1).Cells(cell.Column).Value
                                    .Rows.Refresh(RefreshRow.ReloadData)
                                Else
                                    ' The narrative lives in the item and not only in the cell, so
                                    ' it is copied between list items instead of through the cell
                                    ' value.
                                    Dim LI As cJournalItem
                                    Dim LI_Prev As cJournalItem
                                    LI_Prev = CType(m_TempJournals.Item(row.Index - 1), cJournalItem)
                                    LI = CType(m_TempJournals.Item(row.Index), cJournalItem)
                                    LI.Narrative = LI_Prev.Narrative
                                    m_TempJournals.Item(row.Index) = LI
                                End If
                            End If

                        End If

                    End With
                ElseIf e.KeyCode = Keys.F8 Then
                    ' F8 changes what the N/C and VAT/C dropdowns display: N/C toggles between
                    ' code and description, VAT/C goes code, description, rate, then back to code.
                    ' Other columns are unaffected.
                    Dim sColKey As String
                    sColKey = Me.grdJournals.ActiveCell.Column.Key
                    Dim displayMember As String
                    If sColKey = KEY_NOMCODE Then
                        If Me.NomCodeDropDown1.ultraDropNom.DisplayMember = "ANALYSISCODE" Then
                            Me.NomCodeDropDown1.SetDisplayMember("DESCRIPTION")
                        Else
                            Me.NomCodeDropDown1.SetDisplayMember("ANALYSISCODE")
                        End If
                    ElseIf sColKey = KEY_VATCODE Then
                        displayMember = Me.VATCodeDropDown1.ultraDropVAT.DisplayMember
                        If displayMember = "CODE" Then
                            Me.VATCodeDropDown1.SetDisplayMember("DESCRIPTION")
                        ElseIf displayMember = "DESCRIPTION" Then
                            Me.VATCodeDropDown1.SetDisplayMember("RATE")
                        ElseIf displayMember = "RATE" Then
                            Me.VATCodeDropDown1.SetDisplayMember("CODE")
                        End If
                    End If
                Else
                    Dim sUpperColKey As String
                    sUpperColKey = UCase(Me.grdJournals.ActiveCell.Column.Key)
                    ' e.KeyValue is the pressed key's code. The local sUpperColKey holds the
                    ' upper-cased column key.
                    Select Case e.KeyValue
                        ' Up and Down move between rows only while the dropdown list is closed;
                        ' with the list open the keys are left to move the selection inside the
                        ' list.
                        Case Windows.Forms.Keys.Up
                            If Not .ActiveCell.DroppedDown Then
                                .PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                                .PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.AboveCell, False, False)
                                e.Handled = True
                                .PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                            End If
                        Case Windows.Forms.Keys.Down
                            If Not .ActiveCell.DroppedDown Then
                                .PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                                .PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.BelowCell, False, False)
                                e.Handled = True
                                .PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                            End If

                        ' Left and Right always move cell by cell, leaving edit mode first and
                        ' entering it again in the new cell.
                        Case Windows.Forms.Keys.Right
                            .PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                            .PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.NextCell, False, False)
                            e.Handled = True
                            .PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)

                        ' Tab and Enter behave alike. In any column but Narrative they check codes
                        ' and move one cell; in Narrative they move to the first cell of the next
                        ' row.
                        Case Windows.Forms.Keys.Tab, Windows.Forms.Keys.Enter
                            If sUpperColKey <> KEY_NARRATIVE Then
                                ' The display is reset to the code so the selected row's
                                ' ANALYSISCODE can be compared with what was typed. Typing "4000"
                                ' with "4000" selected passes; typing "40" while "4000" is
                                ' selected restores "40", raises the invalid-code message and sets
                                ' isNomChecked.
                                If Me.grdJournals.ActiveCell.Column.Key = KEY_NOMCODE Then
                                    NomCodeDropDown1.SetDisplayMember("ANALYSISCODE")
                                    If Not NomCodeDropDown1.ultraDropNom.SelectedRow Is Nothing Then
                                        nomText = Me.grdJournals.ActiveCell.Text
                                        Me.grdJournals.ActiveCell.Value = NomCodeDropDown1.ultraDropNom.SelectedRow.Cells("ANALYSISCODE").Value
                                        If Not (nomText.Equals(Me.grdJournals.ActiveCell.Value)) Then
                                            Me.grdJournals.ActiveCell.Value = nomText
                                            isNomChecked = True
                                            MsgBox("Invalid Nominal Code. Please Re-enter.", MsgBoxStyle.Information, "Invalid Value")
                                        Else
                                            isNomChecked = False
                                        End If
                                    End If
                                End If
                                ' For VAT/C the cell takes the CODE of the row selected in the
                                ' dropdown, whatever the dropdown was displaying.
                                If Me.grdJournals.ActiveCell.Column.Key = KEY_VATCODE Then
                                    VATCodeDropDown1.SetDisplayMember("CODE")
                                    If Not VATCodeDropDown1.ultraDropVAT.SelectedRow Is Nothing Then
                                        Me.grdJournals.ActiveCell.Value = VATCodeDropDown1.ultraDropVAT.SelectedRow.Cells("CODE").Value
                                    End If
                                End If

                                ' Shift+Tab on the N/C cell of the first row leaves the grid for
                                ' the reference box; elsewhere it moves back one cell.
                                If e.Shift Then
                                    If (Me.grdJournals.ActiveRow.ListIndex = 0) And (Me.grdJournals.ActiveCell.Column.Key = KEY_NOMCODE) Then
                                        Me.txtRef.Focus()
                                        Exit Sub
                                    Else
                                        .PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.PrevCell, False, False)
                                    End If
                                Else
                                    EnterOrTabKeyDown(e, CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid), False)
                                End If

                            Else
                                ' Tab or Enter from the Narrative of the last row first appends a
                                ' balancing line through AddDefaultJELine, so there is always a
                                ' row below to move to.
                                If Not Me.grdJournals.ActiveRow Is Nothing Then
                                    If grdJournals.ActiveRow.Index = (m_TempJournals.Count - 1) Then
                                        AddDefaultJELine()
                                    End If
                                    grdJournals.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)
                                    grdJournals.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.BelowCell)
                                    grdJournals.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.FirstCellInRow)
                                    e.Handled = True
                                    grdJournals.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)

                                End If
                            End If

                        Case Windows.Forms.Keys.Left
                            .PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                            .PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.PrevCell, False, False)
                            e.Handled = True
                            .PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                    End Select
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Common move for Tab and Enter: leave edit mode, step back when Shift is held or
    ''' bForceShiftPress is set and forward otherwise, mark the key handled, and enter edit mode in
    ''' the new cell.
    ''' </summary>
    Private Sub EnterOrTabKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs, ByVal Grid As Infragistics.Win.UltraWinGrid.UltraGrid, ByVal bForceShiftPress As Boolean)
        ' An exception while leaving edit mode is caught and ignored, so the move to the next cell
        ' still happens.
        Try
            Grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
        Catch ex As Exception
        End Try

        If e.Shift Or bForceShiftPress Then
            Grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.PrevCell, False, False)
        Else
            Grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.NextCell, False, False)
        End If

        e.Handled = True
        Grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
    End Sub
    ' End Mod - Raised for Bug id:5100 04/04/2008

    Private Sub UpdateNomCodeColumn(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)
        ' Looks up the nominal account from the typed code, sets the VAT type from its group and
        ' resets the VAT code to out of scope.
        Dim LI As cCustomLedgerItem = New cCustomLedgerItem
        LI = m_TempJournals.Item(e.Cell.Row.Index)
        LI.NominalAccount = m_AppIFin.GetNominalAccount(e.Cell.Value)
        LI.VatType = GetDefaultVATType(LI.NominalAccount)
        LI.VATCode = m_AppIFin.GetVatCode(cVATCode.enumVATCode.OUTSCOPE)

        ' The grid is reloaded before BaseVATAmount is recalculated, so the reload shows the new
        ' account and code while the VAT amount is set on the item afterwards.
        Me.grdJournals.Rows.Refresh(RefreshRow.ReloadData)
        LI.BaseVATAmount = LI.DefaultVatAmount
        m_TempJournals(e.Cell.Row.Index) = LI
    End Sub
    ''' <summary>
    ''' "INPUT", in any letter case, gives InputVAT; any other text, including empty, gives
    ''' OutputVAT.
    ''' </summary>
    Private Sub UpdateVATTypeColumn(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)
        Dim LI As cCustomLedgerItem = New cCustomLedgerItem
        LI = m_TempJournals.Item(e.Cell.Row.Index)
        If e.Cell.Text.ToUpper = INPUT_VAT_DESC Then '"INPUT" Then
            LI.VatType = BRAROZO.SME.VATType.InputVAT
        Else
            LI.VatType = BRAROZO.SME.VATType.OutputVAT
        End If
        m_TempJournals(e.Cell.Row.Index) = LI
    End Sub
    ''' <summary>
    ''' After a VAT code change the VAT amount follows the line's side: on a credit line a default
    ''' of 20 is stored as -20, and on a debit line as 20. This matches BeforeCellUpdate, which
    ''' rejects positive VAT on credit lines.
    ''' </summary>
    Private Sub UpdateVATCodeColumn(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)
        Dim LI As cCustomLedgerItem = New cCustomLedgerItem
        LI = m_TempJournals.Item(e.Cell.Row.Index)
        LI.VATCode = m_AppIFin.GetVatCode(e.Cell.Value)
        If LI.Credits <> 0 Then
            LI.BaseVATAmount = -LI.DefaultVatAmount
        Else
            LI.BaseVATAmount = LI.DefaultVatAmount
        End If

        m_TempJournals(e.Cell.Row.Index) = LI
        Me.grdJournals.DisplayLayout.Bands(0).Summaries(KEY_BASEVATAMOUNT).Refresh()
    End Sub
    ''' <summary>
    ''' True when the code matches the analysis code of the control VAT nominal account; any other
    ''' code returns the Boolean default, False.
    ''' </summary>
    Private Function IsVatNominalCode(ByVal sCode As String) As Boolean
        If sCode = m_AppIFin.ControlAccounts.VatNominalAccount.AnalysisCode Then
            Return True
        End If
    End Function
    ''' <summary>
    ''' An account whose group letter matches one of the seven listed nominal group indexes defaults
    ''' to input VAT; any other group defaults to output VAT.
    ''' </summary>
    Private Function GetDefaultVATType(ByVal NomAccount As cNominalAccount) As BRAROZO.SME.VATType
        Select Case NomAccount.Group
            Case BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(CType(1, BRAROZO.SME.NominalGroupIndex)), _
                BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(CType(2, BRAROZO.SME.NominalGroupIndex)), _
                BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(CType(3, BRAROZO.SME.NominalGroupIndex)), _
                BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(CType(4, BRAROZO.SME.NominalGroupIndex)), _
                BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(CType(5, BRAROZO.SME.NominalGroupIndex)), _
                BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(CType(9, BRAROZO.SME.NominalGroupIndex)), _
                BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(CType(10, BRAROZO.SME.NominalGroupIndex))

                Return BRAROZO.SME.VATType.InputVAT
        End Select
        Return BRAROZO.SME.VATType.OutputVAT
    End Function
    ''' <summary>
    ''' Copies the cell value into the item's UserReference.
    ''' </summary>
    Private Sub UpdateReferenceColumn(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)
        Dim LI As cCustomLedgerItem = New cCustomLedgerItem
        LI = m_TempJournals.Item(e.Cell.Row.Index)
        LI.UserReference = e.Cell.Value
        m_TempJournals(e.Cell.Row.Index) = LI
    End Sub
    ''' <summary>
    ''' Passes the cell text to AddNarrative with an empty first argument.
    ''' </summary>
    Private Sub UpdateNarrativeColumn(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)
        Dim LI As cCustomLedgerItem = New cCustomLedgerItem
        LI = m_TempJournals.Item(e.Cell.Row.Index)
        LI.AddNarrative("", e.Cell.Value)
        m_TempJournals(e.Cell.Row.Index) = LI
    End Sub
    ''' <summary>
    ''' Entering a value on one side clears the other, so a line is always either a debit or a
    ''' credit. Typing 50 in Credits on a line that had Debits 80 leaves Credits 50, Debits 0 and
    ''' BaseAmount 50, then recalculates the default VAT and refreshes all three footer totals.
    ''' </summary>
    Private Sub UpdateDebitsCreditsColumn(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs, ByVal sCol As String)
        Dim LI As cCustomLedgerItem = New cCustomLedgerItem
        LI = m_TempJournals.Item(e.Cell.Row.Index)
        If sCol = KEY_DEBIT Then
            LI.Debits = System.Math.Abs(e.Cell.Value)
            LI.Credits = 0
        Else
            LI.Credits = System.Math.Abs(e.Cell.Value)
            LI.Debits = 0
        End If
        LI.BaseAmount = System.Math.Abs(e.Cell.Value)
        LI.BaseVATAmount = LI.DefaultVatAmount
        m_TempJournals(e.Cell.Row.Index) = LI

        Me.grdJournals.DisplayLayout.Bands(0).Summaries(KEY_DEBIT).Refresh()
        Me.grdJournals.DisplayLayout.Bands(0).Summaries(KEY_CREDIT).Refresh()
        Me.grdJournals.DisplayLayout.Bands(0).Summaries(KEY_BASEVATAMOUNT).Refresh()
    End Sub
    ''' <summary>
    ''' Stores the typed VAT amount as entered; its sign was already checked in
    ''' grdJournals_BeforeCellUpdate.
    ''' </summary>
    Private Sub UpdateVATAmountColumn(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)
        Dim LI As cCustomLedgerItem = New cCustomLedgerItem
        LI = m_TempJournals.Item(e.Cell.Row.Index)
        LI.BaseVATAmount = e.Cell.Value
        m_TempJournals(e.Cell.Row.Index) = LI
        Me.grdJournals.DisplayLayout.Bands(0).Summaries(KEY_BASEVATAMOUNT).Refresh()
    End Sub
    ''' <summary>
    ''' Sends each committed cell edit to the Update method for its column; columns not listed, such
    ''' as the account description, are not written back to the list.
    ''' </summary>
    Private Sub grdJournals_AfterCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdJournals.AfterCellUpdate
        Dim sColKey As String = e.Cell.Column.Key.ToUpper
        Select Case sColKey
            Case KEY_NOMCODE
                UpdateNomCodeColumn(e)
            Case KEY_VATCODE
                UpdateVATCodeColumn(e)
            Case KEY_BASEVATAMOUNT
                UpdateVATAmountColumn(e)
            Case KEY_DEBIT, KEY_CREDIT
                UpdateDebitsCreditsColumn(e, e.Cell.Column.Key.ToUpper)
            Case KEY_REF
                UpdateReferenceColumn(e)
            Case KEY_VAT_TYPE
                UpdateVATTypeColumn(e)
            Case KEY_NARRATIVE
                UpdateNarrativeColumn(e)
        End Select
    End Sub

    ''' <summary>
    ''' Totals debits and credits and checks every line that has an amount for an account and a VAT
    ''' code, selecting the first failing row. Returns True only when nothing failed and the totals
    ''' agree to two decimals; otherwise it returns False.
    ''' </summary>
    Private Function ValidateJournalEntries() As Boolean

        Dim LI As cCustomLedgerItem
        Dim iCounter As Integer
        Dim dblTotalCredits As Double
        Dim dblTotalDebits As Double
        Dim bAbort As Boolean

        With m_TempJournals
            For iCounter = 0 To m_TempJournals.Count - 1
                LI = m_TempJournals.Item(iCounter)
                ' A Double used as a condition is true when non-zero, so these lines add only
                ' non-zero amounts.
                If LI.Debits Then dblTotalDebits += LI.Debits
                If LI.Credits Then dblTotalCredits += LI.Credits

                ' Lines with no amount, such as an unused default line, are not checked for an
                ' account or VAT code.
                If (LI.Credits + LI.Debits) > 0 Then
                    If LI.NominalAccount.AccountID = 0 Then
                        MsgBox("You must select a nominal account.", MsgBoxStyle.Exclamation, "Journal Entries")
                        grdJournals.ActiveRow = grdJournals.Rows(iCounter)
                        bAbort = True
                        Exit For
                    ElseIf LI.VATCode.Code = "" Then
                        MsgBox("You must select a VAT code." & ControlChars.Cr & ControlChars.Cr & "Select VAT Code (Out of Scope) if VAT is not applicable.", _
                         MsgBoxStyle.Exclamation, "Journal Entries")
                        grdJournals.ActiveRow = grdJournals.Rows(iCounter)
                        bAbort = True
                        Exit For
                    End If
                End If
            Next iCounter
        End With

        If bAbort = False Then
            ' Rounding lets tiny floating-point differences pass: totals of 100.004 and 100.00
            ' both round to 100.00 and balance, while 100.01 against 100.00 shows the message.
            If System.Math.Round(dblTotalDebits, 2) = System.Math.Round(dblTotalCredits, 2) Then
                Return True
            Else
                MsgBox("Total Debits must equal Total Credits!", MsgBoxStyle.Exclamation, "Journal Entries")
            End If
        End If

    End Function
    ''' <summary>
    ''' Rebuilds m_FinalPostings from scratch, one posting per line that has an amount and an
    ''' account; other lines are skipped. The posting's BaseAmount is net of VAT and signed negative
    ''' for debits.
    ''' </summary>
    Private Sub GeneratePostingsList()

        Dim iCounter As Integer
        Dim LI As cCustomLedgerItem
        Dim SingleLI As cJournalItem
        Me.m_FinalPostings.Clear()
        With m_TempJournals
            For iCounter = 0 To m_TempJournals.Count - 1
                LI = m_TempJournals.Item(iCounter)
                If (LI.Debits + LI.Credits) > 0 Then
                    SingleLI = New cJournalItem(m_AppIFin.ConnectionBroker)
                    If LI.NominalAccount.AccountID <> 0 Then
                        SingleLI.NominalAccount = LI.NominalAccount
                        SingleLI.VATCode = LI.VATCode
                        ' Debit line: Debits 120 with VAT 20 gives BaseAmount -100 and
                        ' BaseVATAmount -20.
                        If LI.Debits Then
                            SingleLI.BaseAmount = -(LI.Debits - System.Math.Abs(LI.BaseVATAmount))
                            SingleLI.BaseVATAmount = -LI.BaseVATAmount
                        Else
                            ' Credit line: the stored VAT is made positive first, which also
                            ' changes the temp item. Credits 120 with VAT -20 gives VAT 20,
                            ' BaseAmount 100 and BaseVATAmount 20.
                            If LI.BaseVATAmount < 0 Then LI.BaseVATAmount = -LI.BaseVATAmount
                            SingleLI.BaseAmount = LI.Credits - System.Math.Abs(LI.BaseVATAmount)
                            SingleLI.BaseVATAmount = LI.BaseVATAmount
                        End If
                        SingleLI.VatType = LI.VatType
                        SingleLI.TransDate = Me.dateEdJournalDate.Value
                        SingleLI.UserReference = Me.txtRef.Text.Trim
                        ' Every posting carries ledger reference "JE", the "GBP" currency code at
                        ' rate 1, the form's date and reference, and the current period from the
                        ' app's counters.
                        SingleLI.LedgerRef = "JE"
                        SingleLI.CurrencyCode = m_AppIFin.GetCurrencyCode("GBP")
                        SingleLI.ConversionRate = 1
                        ' With batch number 57 every posting of this save gets batch reference
                        ' "J57".
                        SingleLI.BatchRef = "J" & m_nBatchNo
                        SingleLI.Narrative = LI.Narrative
                        SingleLI.Period = m_AppIFin.LookupCodes.Counters.CurrentPeriod
                        Me.m_FinalPostings.Add(SingleLI)
                    End If
                End If
            Next iCounter
        End With
    End Sub

#Region "Save Journal Entries"
    ''' <summary>
    ''' Posts m_FinalPostings without the batch flag. Result 1 shows the closed-period message; any
    ''' other result refreshes the nominal list and, when the bank category is current, the bank
    ''' contacts list.
    ''' </summary>
    Private Function SaveJournalEntries() As Integer

        Dim iError As Integer
        iError = m_AppIFin.PostJournalEntries(m_FinalPostings)
        If iError = 1 Then
            System.Windows.Forms.MessageBox.Show("A Nominal Transaction cannot be posted to a closed period." & vbNewLine & "Please change the Transaction Date.", _
                "Closed Period", System.Windows.Forms.MessageBoxButtons.OK, _
                System.Windows.Forms.MessageBoxIcon.Error)
        Else
            m_Events.FireNominalListViewRefresh()
            Dim bank As cBank = New cBank(Me.ConnectionString)
            Dim gBanks As ExplorerGroups
            gBanks = New ExplorerGroups
            ' The bank refresh is skipped when no windows manager has been assigned.
            If m_oForms IsNot Nothing Then
                If finWindowsManager.m_CurrentCategory = gBanks.Banks Then
                    m_Events.FireRefreshContactsListView(bank)
                End If
            End If
        End If
        Return iError

    End Function
    ''' <summary>
    ''' Posts m_FinalPostings, passing whether this save reserved a new batch number. The result is
    ''' returned for SaveJournals to act on; only the closed-period case, 1, is reported here.
    ''' </summary>
    Private Function SaveJournalEntries(ByVal bIncBatch As Boolean) As Integer

        Dim iError As Integer
        iError = m_AppIFin.PostJournalEntries(bIncBatch, m_FinalPostings)
        If iError = 1 Then
            System.Windows.Forms.MessageBox.Show("A Nominal Transaction cannot be posted to a closed period." & vbNewLine & "Please change the Transaction Date.", _
                "Closed Period", System.Windows.Forms.MessageBoxButtons.OK, _
                System.Windows.Forms.MessageBoxIcon.Error)
        End If
        Return iError

    End Function
#End Region

    ''' <summary>
    ''' Full save: checks the posting date, validates the lines, reserves a batch number if none is
    ''' held, builds the postings and posts them. Returns True only when the post returns -1.
    ''' </summary>
    Private Function SaveJournals() As Boolean

        Dim bIncBatch As Boolean
        Dim iError As Integer
        Dim bSaveOK As Boolean

        ' A date that fails ValidatePostingDate stops the save before any line is checked.
        If Not BRAROZO.SME.Functions.Functions.ValidatePostingDate(dateEdJournalDate.Value, "Journal Entries") Then
            Return False
        End If

        If ValidateJournalEntries() Then

            ' For an Integer, Nothing is 0, so a batch number is taken from NominalCount only when
            ' none is held, and it is released if the post that took it fails. ClearJournals does
            ' not reset it, so Save and New keeps the same "J" batch reference.
            If m_nBatchNo = Nothing Then
                m_nBatchNo = m_AppIFin.LookupCodes.Counters.NominalCount
                bIncBatch = True
            End If

            ' Postings are built after the batch number is known, since each posting copies it
            ' into BatchRef.
            GeneratePostingsList()

            iError = SaveJournalEntries(bIncBatch)
            ' -1 is success, 0 shows a general error, and 1 was already reported as a closed
            ' period by SaveJournalEntries; other values are not handled here.
            Select Case iError
                Case -1
                    ' The shared nominal counter is advanced and saved only after a successful
                    ' post that used a newly reserved number, so a failed post does not consume
                    ' one.
                    If bIncBatch Then
                        m_AppIFin.LookupCodes.Counters.NominalCount += 1
                        m_AppIFin.SaveLookUpCodesCountersForJournalEntries(m_AppIFin.LookupCodes.Counters)
                        bIncBatch = False
                    End If
                    bSaveOK = True
                    m_bChangesMade = False
                    ' After posting, the nominal transaction grid, balances and nominal list are
                    ' refreshed, then bank contacts under the same condition as in
                    ' SaveJournalEntries().
                    m_Events.FireNomTransGridUpdateEvent()
                    m_Events.FireUpdateBalanceNow()
                    m_Events.FireNominalListViewRefresh()
                    Dim bank As cBank = New cBank(Me.ConnectionString)
                    Dim gBanks As ExplorerGroups
                    gBanks = New ExplorerGroups
                    If m_oForms IsNot Nothing Then
                        If finWindowsManager.m_CurrentCategory = gBanks.Banks Then
                            m_Events.FireRefreshContactsListView(bank)
                        End If
                    End If

                Case 0
                    MsgBox("Error saving Journals.", MsgBoxStyle.Exclamation, "Journal Entries")
            End Select
            If Not bSaveOK And bIncBatch Then
                m_nBatchNo = 0
            End If
        End If

        Return bSaveOK
    End Function
    ''' <summary>
    ''' Saves and, only on success, clears the grid for the next journal.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim lOK As Boolean
        lOK = SaveJournals()
        If lOK = True Then
            ClearJournals()
        End If

    End Sub
    ''' <summary>
    ''' Empties both lists and adds one default line, which is a zero credit on an empty list, then
    ''' marks the form unchanged. The batch number is kept.
    ''' </summary>
    Private Sub ClearJournals()

        m_TempJournals.Clear()
        Me.m_FinalPostings.Clear()
        AddDefaultJELine()
        Me.grdJournals.Rows.Refresh(RefreshRow.RefreshDisplay)
        m_bChangesMade = False

    End Sub

    ''' <summary>
    ''' Marks that an already filled N/C cell is being activated, so NomAccountSelectedHandler
    ''' ignores the selection event this may cause and does not reset the row's VAT.
    ''' </summary>
    Private Sub grdJournals_BeforeCellActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelableCellEventArgs) Handles grdJournals.BeforeCellActivate
        If e.Cell.Column.Key = KEY_NOMCODE And _
            e.Cell.Text.Trim.Length > 0 Then
            m_DisableNomCodeSelectedEvent = True
        End If
    End Sub

    Private Sub grdJournals_AfterRowActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdJournals.AfterRowActivate

    End Sub

    ''' <summary>
    ''' Keeps at least one row in the grid; deleting the last line adds a fresh default line.
    ''' </summary>
    Private Sub grdJournals_AfterRowsDeleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdJournals.AfterRowsDeleted

        If m_TempJournals.Count = 0 Then
            AddDefaultJELine()
        End If
        Me.grdJournals.Rows.Refresh(RefreshRow.RefreshDisplay)
    End Sub


    ''' <summary>
    ''' Discards the current lines without asking; ClearJournalsEventHandler is the confirming path.
    ''' </summary>
    Private Sub btnAbandon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ClearJournals()
    End Sub

    ''' <summary>
    ''' Closes the parent form only if the save succeeded, so a failed save leaves the lines for
    ''' correction.
    ''' </summary>
    Private Sub btnSaveAndClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If SaveJournals() Then
            Me.ParentForm.Close()
        End If

    End Sub

    Private Sub grdJournals_AfterCellListCloseUp(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdJournals.AfterCellListCloseUp

    End Sub

    Private Sub grdJournals_BeforeCellDeactivate(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles grdJournals.BeforeCellDeactivate

    End Sub

    ''' <summary>
    ''' Remembers the key of the newly active column in m_sCurCol.
    ''' </summary>
    Private Sub grdJournals_AfterCellActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdJournals.AfterCellActivate
        Dim grd As Infragistics.Win.UltraWinGrid.UltraGrid = CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid)
        m_sCurCol = grd.ActiveCell.Column.Key
    End Sub

    ''' <summary>
    ''' Runs a save without clearing or closing, whatever the result.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveJournals()
    End Sub

    ''' <summary>
    ''' Checks a cell edit before it is committed; cancelling keeps the old value and stops
    ''' grdJournals_AfterCellUpdate for that edit.
    ''' </summary>
    Private Sub grdJournals_BeforeCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeCellUpdateEventArgs) Handles grdJournals.BeforeCellUpdate
        ' A DBNull new value is always rejected, so a cell cannot be emptied to null.
        If Not e.NewValue Is System.DBNull.Value Then
            Dim sNewValue As String = e.NewValue
            Dim LI As cCustomLedgerItem
            LI = m_TempJournals.Item(e.Cell.Row.Index)

            Select Case e.Cell.Column.Key.ToUpper
                Case KEY_DEBIT
                    ' Non-numeric text in Debits or Credits zeroes that side on the item and
                    ' cancels the edit.
                    If IsNumeric(sNewValue.Trim) = False Then
                        LI.Debits = 0
                        e.Cancel = True
                    End If
                Case KEY_CREDIT
                    If IsNumeric(sNewValue.Trim) = False Then
                        LI.Credits = 0
                        e.Cancel = True
                    End If
                Case KEY_BASEVATAMOUNT
                    If IsNumeric(sNewValue.Trim) = False Then
                        LI.BaseVATAmount = 0
                        e.Cancel = True
                    Else
                        ' VAT sign must follow the line's side: a debit line rejects negative VAT
                        ' and any other line rejects positive VAT. A line with Debits 0 counts as
                        ' credit, so entering VAT 5 there gets the credit message.
                        If LI.Debits Then
                            If CDbl(e.Cell.Text) < 0 Then
                                e.Cancel = True
                                MessageBox.Show("Cannot have negative VAT on a Debit Journal.", "Journal Entries", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            End If
                        Else
                            If CDbl(e.Cell.Text) > 0 Then
                                e.Cancel = True
                                MessageBox.Show("Cannot have positive VAT on a Credit Journal.", "Journal Entries", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            End If
                        End If
                    End If
                ' A blank nominal code is refused, so a row keeps its previous account.
                Case KEY_NOMCODE
                    If sNewValue.Trim = "" Then
                        e.Cancel = True
                    End If
            End Select
        Else
            e.Cancel = True
        End If

    End Sub

#Region "Set As Active Window"
    ''' <summary>
    ''' On activation of this control's parent form, the first call builds the journal entry toolbar
    ''' and keeps its tool collections; later calls rebuild the toolbar from those kept collections.
    ''' Activations of other forms are ignored.
    ''' </summary>
    Private Sub SetAsActiveWindow(ByVal ActiveForm As System.Windows.Forms.Form)
        Dim oCommonLedgerFuncs As CommonLedgerFuncs = New CommonLedgerFuncs(m_AppIFin, Me.ParentForm)
        If ActiveForm Is Me.ParentForm Then
            If Not bLocalToolbarCreated Then
                oCommonLedgerFuncs.LoadJournalEntryToolbar(Me.Toolbar, Me.ToolbarManager)
                Me.gToolsToInsertColl = CommonLedgerFuncs.gToolsToInsertColl
                Me.gNewPopupButtonsColl = CommonLedgerFuncs.gNewPopupButtonsColl
                bLocalToolbarCreated = True
            Else
                oCommonLedgerFuncs.CreateSpecificToolbar(Me.gToolsToInsertColl, Nothing, Me.gNewPopupButtonsColl, Me.Toolbar, Me.ToolbarManager)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removal matches handlers by target and method, so the new delegates here detach the ones
    ''' added in New. Without this the shared events would keep calling a disposed control.
    ''' </summary>
    Private Sub JournalEntries_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNomAccountSelectedEvent, New BRAROZO.SME.Financials.Win.Events.Events.OnNomAccountSelectedEventEventHandler(AddressOf NomAccountSelectedHandler)
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnVATCodeSelectedEvent, New BRAROZO.SME.Financials.Win.Events.Events.OnVATCodeSelectedEventEventHandler(AddressOf VATCodeSelectedHandler)
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnJournalSaveAndCloseEvent, New BRAROZO.SME.Financials.Win.Events.Events.OnJournalSaveAndCloseEventEventHandler(AddressOf JournalsSaveAndCloseHandler)
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnJournalSaveAndNewEvent, New BRAROZO.SME.Financials.Win.Events.Events.OnJournalSaveAndNewEventEventHandler(AddressOf JournalsSaveAndNewHandler)
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnJournalsClearEvent, New BRAROZO.SME.Financials.Win.Events.Events.OnJournalsClearEventEventHandler(AddressOf ClearJournalsEventHandler)
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, New BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEventEventHandler(AddressOf SetAsActiveWindow)
        ' Only the nominal dropdown is disposed here.
        If Not NomCodeDropDown1 Is Nothing Then NomCodeDropDown1.Dispose()
    End Sub
#End Region

    ''' <summary>
    ''' Any keystroke change in a cell marks the journal as changed, before the edit is committed.
    ''' </summary>
    Private Sub grdJournals_CellChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdJournals.CellChange
        m_bChangesMade = True
    End Sub

    Private Sub txtRef_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRef.TextChanged
        m_bChangesMade = True
    End Sub

    Private Sub dateEdJournalDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dateEdJournalDate.ValueChanged
        m_bChangesMade = True
    End Sub

#Region "grdJournals - Error Handler"
    ''' <summary>
    ''' Alternates between showing and cancelling grid data errors outside saves, so one bad entry
    ''' gives a single message instead of one per error event.
    ''' </summary>
    Private bErrorReported As Boolean
    ''' <summary>
    ''' Sets the error text for invalid N/C and VAT/C entries on the first error and cancels the
    ''' next one, then starts over. During a handler-driven save, VAT code errors are cancelled
    ''' silently. Every error sets DataError.
    ''' </summary>
    Private Sub grdJournals_Error(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ErrorEventArgs) Handles grdJournals.Error
        If Not m_bJournalSave Then
            If bErrorReported = False Then
                If e.DataErrorInfo.Cell.Column.Key = KEY_NOMCODE Then
                    e.ErrorText = "Invalid Nominal Code. Please Re-enter."
                ElseIf e.DataErrorInfo.Cell.Column.Key = KEY_VATCODE Then
                    e.ErrorText = "Invalid VAT Code. Please Re-enter."
                End If
                bErrorReported = True
            Else
                e.Cancel = True
                bErrorReported = False
            End If
        Else
            ' m_bJournalSave is set only after the save handlers' ExitEditMode, so this branch
            ' covers errors raised during SaveJournals and not the commit of the pending edit.
            If e.DataErrorInfo.Cell.Column.Key = KEY_VATCODE Then e.Cancel = True
        End If
        ' Read by the two save handlers to skip the save when committing the pending edit raised
        ' an error.
        DataError = True
    End Sub
    Private DataError As Boolean
    ''' <summary>
    ''' Set by grdJournals_BeforeCellActivate and cleared by the next NomAccountSelectedHandler
    ''' call.
    ''' </summary>
    Private m_DisableNomCodeSelectedEvent As Boolean
    ''' <summary>
    ''' Handles the shared save-and-close request: commits the cell being edited, and if that raised
    ''' no grid error, saves and closes the parent form on success. Both flags are reset afterwards
    ''' whatever the outcome.
    ''' </summary>
    Protected Sub JournalsSaveAndCloseHandler()
        bErrorReported = False
        DataError = False
        ' Leaving edit mode commits the pending cell, which runs BeforeCellUpdate and
        ' AfterCellUpdate and may raise grdJournals_Error, setting DataError.
        grdJournals.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)
        If Not DataError Then
            m_bJournalSave = True
            If SaveJournals() Then
                Me.ParentForm.Close()
            End If
        End If
        DataError = False
        m_bJournalSave = False

    End Sub
    ''' <summary>
    ''' Same sequence as save-and-close, but a successful save clears the grid for a new journal
    ''' instead of closing.
    ''' </summary>
    Protected Sub JournalsSaveAndNewHandler()
        bErrorReported = False
        DataError = False
        grdJournals.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)
        If Not DataError Then
            m_bJournalSave = True
            If SaveJournals() Then
                ClearJournals()
            End If
        End If
        DataError = False
        m_bJournalSave = False
    End Sub
    ''' <summary>
    ''' Clears the lines only after the user confirms with Yes.
    ''' </summary>
    Private Sub ClearJournalsEventHandler()
        Dim MsgBRes As MsgBoxResult
        MsgBRes = MsgBox("Are you sure you wish to clear the current journals?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Clear Journals")
        If MsgBRes = MsgBoxResult.Yes Then ClearJournals()
    End Sub
#End Region

    ''' <summary>
    ''' Filters typed characters per column: N/C, VAT/C, Debits and Credits each use a validator
    ''' from m_Funcs, and a True result swallows the character. Other columns accept any key.
    ''' </summary>
    Private Sub grdJournals_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles grdJournals.KeyPress
        Try
            ' The sender is used late-bound; an exception here is written to the console and the
            ' key passes through unfiltered.
            If Not sender.ActiveCell Is Nothing Then
                Select Case UCase(sender.ActiveCell.Column.Key)
                    Case KEY_NOMCODE
                        e.Handled = m_Funcs.ValidateNominalCodeInputChar(e.KeyChar)
                    Case KEY_VATCODE
                        e.Handled = m_Funcs.ValidateVATCodeInputChar(e.KeyChar)
                    Case KEY_DEBIT
                        e.Handled = m_Funcs.ValidateNumericInputChar(e.KeyChar, False)
                    Case KEY_CREDIT
                        e.Handled = m_Funcs.ValidateNumericInputChar(e.KeyChar, False)
                End Select
            End If
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Blocks editing any other cell of a row until its N/C is filled. Clicking Debits on a new row
    ''' with no code cancels the edit, shows a message and moves to the first cell of the row.
    ''' </summary>
    Private Sub grdJournals_BeforeEnterEditMode(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles grdJournals.BeforeEnterEditMode
        If isNomChecked Then
            Exit Sub
        Else
            If sender.ActiveCell.Column.Key <> KEY_NOMCODE Then
                If Not (sender.Rows(sender.DisplayLayout.ActiveRow.Index).Cells(KEY_NOMCODE).Value = "") Then
                    Exit Sub
                Else
                    e.Cancel = True
                    MsgBox("You must enter a nominal code.", , "Nominal Transactions")
                    sender.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.FirstCellInRow)
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' The first time the grid gains focus after being left, it moves to the first cell of the
    ''' first row and starts editing there; m_bGridGotFocus stops this from repeating until
    ''' grdJournals_Leave clears it.
    ''' </summary>
    Private Sub grdJournals_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdJournals.GotFocus
        If Not m_bGridGotFocus Then
            grdJournals.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.FirstCellInRow)
            grdJournals.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.FirstRowInBand)
            grdJournals.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
            m_bGridGotFocus = True
        End If
    End Sub
    Private m_bGridGotFocus As Boolean

    Private Sub grdJournals_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdJournals.Leave
        m_bGridGotFocus = False
    End Sub

    Private Sub JournalEntries_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter

    End Sub

    ''' <summary>
    ''' Makes sure the reference box is enabled whenever it is entered.
    ''' </summary>
    Private Sub txtRef_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRef.Enter
        ' Begin Mod - Raised for Bug id:5056 14/04/2008
        Me.txtRef.Enabled = True
        ' End Mod - Raised for Bug id:5056 14/04/2008
    End Sub

    ''' <summary>
    ''' The base OnLoad raises Load, so JournalEntries_Load configures the grid before the shared
    ''' grid style is applied over it.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        Colors.SetGridStyle(Me.grdJournals)
    End Sub

End Class
