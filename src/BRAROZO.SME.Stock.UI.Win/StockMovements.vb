Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME
Imports BRAROZO.SME.Stock
Imports BRAROZO.SME.Codes

''' <summary>
''' Grid for entering stock receipts (formType IN) or dispatches (any other value). Rows are checked
''' by DoNotSave and posted by SaveData in response to the shared toolbar events.
''' </summary>
Public Class StockMovements

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' These events are shared across all instances. Every AddHandler here must be matched in
        ' StockMovements_Disposed, or the shared delegates keep a disposed control alive and
        ' calling back.
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockItemSelectedEvent, AddressOf StockItemSelectedHandler
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockBinSelectedEvent, AddressOf StockBinSelectedHandler
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockItemChangeEvent, AddressOf StockItemRefresh
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockCodeTablesChangeEvent, AddressOf UpdateCodes
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf FormActivate
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockSaveAndCloseEvent, AddressOf SaveAndClose
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockSaveAndNewEvent, AddressOf SaveAndNew
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockAbandonChangesEvent, AddressOf Cancel
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCloseSavedFormEvent, AddressOf CloseSavedForm
    End Sub

    Private connectionString As String
    Private appBookkeeping As BRAROZO.SME.Financials.BusinessLogic.appEngine
    Private formType As String
    Private hideMessage As Boolean
    Private localToolbarCreated As Boolean
    Private ToolsToInsert As New Collection
    Private NewPopupButtonsToInsert As New Collection
    Public errorSaving As Boolean
    Public ChangesMade As Boolean

    Private m_oForms As Financials.Win.WinManager.finWindowsManager
    Private m_oFuncs As New Functions.Functions

    Private defaultDate As Date
    Private m_CancelForm As Boolean
    Private m_CloseForm As Boolean
    Public Shared WithEvents m_Events As New Financials.Win.Events.Events
    Public Property setAppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine
        Get
            Return appBookkeeping
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
            ' Load reads appBookkeeping.RunDate, so this must be set before the control loads. A
            ' Nothing value throws here, because ConnectionBroker is read straight away.
            appBookkeeping = Value
            connectionString = appBookkeeping.ConnectionBroker
            ' defaultDate starts at the run date and then follows the last date keyed into the
            ' grid.
            defaultDate = appBookkeeping.RunDate
        End Set
    End Property

    Public Property setFormType() As String
        Get
            Return formType
        End Get
        Set(ByVal Value As String)
            formType = Value
        End Set
    End Property

    Public Property WindowsManager() As Financials.Win.WinManager.finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As Financials.Win.WinManager.finWindowsManager)
            m_oForms = Value
        End Set

    End Property

    Private Sub StockMovements_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Let's set the Help here - DYNAMICALLY.

        'Set reference to BRAROZO help file.
        HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"

        Dim oControl As Windows.Forms.Control

        ' Any formType other than IN, in any letter case, is treated as goods out. Only top-level
        ' controls get a keyword, so chkAdjStock inside Panel1 gets none.
        If UCase(formType) = "IN" Then
            ' Let's set the Help here - DYNAMICALLY.

            For Each oControl In Me.Controls
                HelpProvider1.SetHelpKeyword(oControl, "receive_goods.htm")
                HelpProvider1.SetHelpNavigator(oControl, Windows.Forms.HelpNavigator.Topic)
            Next
        Else
            ' Let's set the Help here - DYNAMICALLY.

            For Each oControl In Me.Controls
                HelpProvider1.SetHelpKeyword(oControl, "dispatch_goods.htm")
                HelpProvider1.SetHelpNavigator(oControl, Windows.Forms.HelpNavigator.Topic)
            Next
        End If

        If UCase(formType) = "IN" Then
            ' The turnover adjustment only feeds ShipGoods, so it has no use for goods in.
            chkAdjStock.Visible = False
        End If


        Dim dtTest As New DataTable("TableTest")

        'Create new date column for tblTest.
        Dim dtDate As New DataColumn("Date", GetType(System.DateTime))
        dtDate.DefaultValue = appBookkeeping.RunDate                    'Default to today's date.
        dtTest.Columns.Add(dtDate)

        Dim ref As New DataColumn("Reference", GetType(System.String))
        ref.MaxLength = 50
        dtTest.Columns.Add(ref)

        Dim colCode As New DataColumn("Code", GetType(System.String))
        colCode.MaxLength = 30
        dtTest.Columns.Add(colCode)

        ' Stock ID and Bin ID hold the business objects themselves, while Code and Bin hold the
        ' text the user sees. The save path reads the objects. Column names are used as keys
        ' throughout, so renaming one breaks those lookups.
        Dim colStockID As New DataColumn("Stock ID", GetType(cStock))
        dtTest.Columns.Add(colStockID)

        Dim descr As New DataColumn("Description", GetType(System.String))
        descr.MaxLength = 50
        dtTest.Columns.Add(descr)

        Dim unit As New DataColumn("Unit", GetType(System.String))
        unit.MaxLength = 12
        dtTest.Columns.Add(unit)

        ' Number of decimal places allowed in Quantity, copied from the stock item.
        ' grdStockMoves_KeyPress enforces it.
        Dim dp As New DataColumn("DP", GetType(System.Int32))
        dtTest.Columns.Add(dp)

        Dim quantity As New DataColumn("Quantity", GetType(System.Double))
        quantity.DefaultValue = 0
        dtTest.Columns.Add(quantity)

        Dim colBin As New DataColumn("Bin", GetType(System.String))
        colBin.MaxLength = 50
        dtTest.Columns.Add(colBin)

        Dim colBinID As New DataColumn("Bin ID", GetType(cBin))
        dtTest.Columns.Add(colBinID)

        ' Setting the DataSource raises InitializeLayout, which therefore runs before
        ' setupGridColumns.
        grdStockMoves.DataSource = dtTest
        grdStockMoves.DisplayLayout.Bands(0).AddNew()

        StockListDropDown1.setAppEngine = appBookkeeping

        setupGridStyles()
        setupGridColumns()

        grdStockMoves.Select()

        grdStockMoves.Focus()

        ' Set Focus to the first cell

        grdStockMoves.ActiveCell = grdStockMoves.ActiveRow.Cells("Date")
        grdStockMoves.ActiveRow.Cells("Date").Value = defaultDate
        ' This seems to force entry into edit mode (or thereabouts)
        grdStockMoves.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
        grdStockMoves.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)
        ' The prefilled first row is not counted as unsaved work.
        ChangesMade = False

    End Sub

    ''' <summary>
    ''' The filter event is switched off before the grid is disposed, so it is not raised during
    ''' disposal.
    ''' </summary>
    Private Sub StockMovements_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Stop responding to data changes
        grdStockMoves.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.AfterDataFilterChanged, False)
        grdStockMoves.Dispose()
        ' Remeber to tidy up all the own coding!

        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockItemSelectedEvent, AddressOf StockItemSelectedHandler
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockBinSelectedEvent, AddressOf StockBinSelectedHandler
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockItemChangeEvent, AddressOf StockItemRefresh
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockCodeTablesChangeEvent, AddressOf UpdateCodes
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf FormActivate
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockSaveAndCloseEvent, AddressOf SaveAndClose
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockSaveAndNewEvent, AddressOf SaveAndNew
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockAbandonChangesEvent, AddressOf Cancel
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnCloseSavedFormEvent, AddressOf CloseSavedForm


    End Sub

    Private Sub ResetForm()
        Dim rowCtr As Integer

        hideMessage = True
        ' Count is read once, and each delete shifts the next row into slot 0, so deleting Rows(0)
        ' that many times empties the grid. hideMessage suppresses the confirmation prompt in
        ' BeforeRowsDeleted.
        For rowCtr = 0 To grdStockMoves.Rows.Count - 1
            grdStockMoves.Rows(0).Delete()
        Next rowCtr

        hideMessage = False

        grdStockMoves.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.ReloadData)
        ' The grid always ends with one empty row ready for input.
        grdStockMoves.DisplayLayout.Bands(0).AddNew()
        grdStockMoves.ActiveRow = grdStockMoves.GetRow(0)

        grdStockMoves.ActiveCell = grdStockMoves.ActiveRow.Cells("Date")

        ChangesMade = False
    End Sub

    Private Sub setupGridStyles()
        If (grdStockMoves.DisplayLayout.Appearances.Count > 0) Then     'If any Appearances set already
            grdStockMoves.DisplayLayout.Appearances.Clear()             'Wipe them
        End If

        ' BeginUpdate and EndUpdate batch the appearance changes into one repaint.
        grdStockMoves.BeginUpdate()

        grdStockMoves.DisplayLayout.Override.CellAppearance.BorderColor = SystemColors.ControlLight
        grdStockMoves.DisplayLayout.Override.RowAppearance.BorderColor = SystemColors.ControlLight

        grdStockMoves.DisplayLayout.Appearance.BackColor = SystemColors.Window

        grdStockMoves.EndUpdate()

    End Sub

    Private Sub setupGridColumns()

        Dim s As cStockList = New cStockList()
        Dim ub As Infragistics.Win.UltraWinGrid.UltraGridBand = grdStockMoves.DisplayLayout.Bands(0)

        ub.Columns("Code").Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList
        ' DropDownList limits Code to entries in the stock drop-down. Anything else raises the
        ' grid error handled in grdStockMoves_Error.
        ub.Columns("Code").ValueList = StockListDropDown1.cmbStock
        ub.Columns("Code").NullText = ""

        ub.Columns("Bin").Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList
        ub.Columns("Bin").ValueList = BinDropDown1.cmbBin

        ub.Columns("Stock ID").Hidden = True
        ub.Columns("Bin ID").Hidden = True
        ' These columns carry the objects and decimal places the code needs but the user never
        ' edits.
        ub.Columns("DP").Hidden = True

        ub.Columns("Unit").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        ub.Columns("Description").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit

        ub = Nothing
    End Sub

    Private Sub grdStockMoves_AfterRowActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdStockMoves.AfterRowActivate
        ' A row with no code has no stock object, so the bin list is left as it was.
        If Len(grdStockMoves.ActiveRow.Cells("Code").Text) > 0 Then
            populateBinList(CType(grdStockMoves.ActiveRow.Cells("Stock ID").Value, cStock))
        End If
    End Sub

    ''' <summary>
    ''' stock must not be Nothing, since its StockID is read directly. Only bins holding a stock
    ''' level for this item are offered. With exactly one, it is filled in on the active row; with
    ''' none, the list is empty.
    ''' </summary>
    Private Sub populateBinList(ByVal stock As cStock)
        Dim binList As cBinList = New cBinList()
        Dim bin As cBin
        Dim stockLevelList As cStockLevelList = New cStockLevelList()
        Dim stockLevel As cStockLevel = New cStockLevel()

        bin = New cBin()
        stockLevelList.PopulateByItem(connectionString, stock.StockID)
        For Each stockLevel In stockLevelList
            bin = stockLevel.Bin
            bin.Refresh()
            binList.Add(bin)
        Next

        If binList.Count = 1 Then
            stockLevel = stockLevelList(0)
            grdStockMoves.ActiveRow.Cells("Bin").Value = stockLevel.Bin.Description
            grdStockMoves.ActiveRow.Cells("Bin ID").Value = stockLevel.Bin
        End If

        BinDropDown1.setAppEngine = appBookkeeping
        BinDropDown1.setBinList = binList

    End Sub

    Private Sub grdStockMoves_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles grdStockMoves.KeyPress
        ' Let's do some validation checking
        ' Are we attempting to save a value into DP?
        If Not grdStockMoves.ActiveCell Is Nothing Then

            If UCase(grdStockMoves.ActiveCell.Column.Header.Caption) = "QUANTITY" Then
                ' The result of ValidateNumericInputChar decides whether the key is swallowed. The
                ' decimal-place limit is tested only for keys it lets through.
                e.Handled = m_oFuncs.ValidateNumericInputChar(e.KeyChar, False)
                ' Check to see if we have reached DP yet.
                ' No need to validate at all if this doesn't hold.

                If e.Handled = False Then
                    ' Counts the digits after the point. For text 12.34, InStr gives 3 and Len
                    ' gives 5, so there are 2 digits; with DP 2 any further character other than
                    ' a control key such as backspace is refused.
                    Dim iDP As Integer = InStr(grdStockMoves.ActiveCell.Text, ".")
                    If iDP > 0 AndAlso Not IsDBNull(grdStockMoves.ActiveRow.Cells("DP").Value) AndAlso Not Char.IsControl(e.KeyChar) Then
                        If Len(grdStockMoves.ActiveCell.Text) - iDP = grdStockMoves.ActiveRow.Cells("DP").Value Then
                            e.Handled = True
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub grdStockMoves_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdStockMoves.KeyDown
        ' This is very primitive at the moment. Obviously what we want to do
        ' is just add a new row below the current on when TAB or RETURN is
        ' pressed. In addition, it would be nice to only do this if we have
        ' reached the end of a row.

        If Not grdStockMoves.ActiveCell Is Nothing Then

            ' Tab or Enter on the Bin cell of the last row appends a row prefilled with the last
            ' entered date, so entry runs on row by row.
            If e.KeyValue = Windows.Forms.Keys.Tab Or _
                e.KeyValue = Windows.Forms.Keys.Enter Then
                ' Do we need to add a row?
                If grdStockMoves.ActiveCell.Row.HasNextSibling = False And _
                    UCase(grdStockMoves.ActiveCell.Column.Key) = "BIN" Then
                    ' Yes.
                    e.Handled = True
                    grdStockMoves.DisplayLayout.Bands(0).AddNew()
                    grdStockMoves.ActiveRow = grdStockMoves.GetRow(1)
                    grdStockMoves.ActiveCell = grdStockMoves.ActiveRow.Cells("Date")
                    grdStockMoves.ActiveRow.Cells("Date").Value = defaultDate
                    grdStockMoves.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
                    grdStockMoves.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)


                End If
                ' OK. Retrieve out current selection
                If grdStockMoves.ActiveCell.Column.Key = "Code" Then
                    StockListDropDown1.SetDisplayMember("CODE")
                    If Not StockListDropDown1.cmbStock.SelectedRow Is Nothing Then
                        grdStockMoves.ActiveCell.Value = StockListDropDown1.cmbStock.SelectedRow.Cells("CODE").Value
                    End If

                End If
            ElseIf e.KeyCode = Windows.Forms.Keys.F8 Then
                ' F8 flips the stock list between showing codes and descriptions.
                If grdStockMoves.ActiveCell.Column.Key = "Code" Then
                    If StockListDropDown1.cmbStock.DisplayMember = "CODE" Then
                        StockListDropDown1.SetDisplayMember("DESCRIPTION")

                    Else
                        StockListDropDown1.SetDisplayMember("CODE")
                    End If
                End If
            End If
        End If

        ' Any key press, navigation included, marks the form as changed.
        ChangesMade = True
    End Sub

    Private Sub clearGrid()
        Dim rowCtr As Integer
        Dim row As Infragistics.Win.UltraWinGrid.UltraGridRow

        ' Bit lame (good!!) this. The reason for the Select thing is that
        ' the row is not repainted if you delete it (it still looks as
        ' though there is something in it) - if you Select the row, the 
        ' repaint is triggered. There was a problem with this in that 
        ' it prompted the user to confirm DeleteRows, becuase there was
        ' nothing selected - Working on the basis that with it's primitive
        ' little brain it interpreted the first line as an empty selection
        ' set. By having the loop select, then delete, then dismiss this
        ' feels a bit more realistic. The added DisplayPromptMsg = False
        ' dismisses the confirmation message that it was popping up

        For rowCtr = 0 To grdStockMoves.Rows.Count - 1
            row = grdStockMoves.Rows(rowCtr)
            row.Selected = True

        Next rowCtr

        hideMessage = True
        grdStockMoves.DeleteSelectedRows()
        hideMessage = False

        ' Like ResetForm, this leaves one empty row. defaultDate is kept, so the next row takes
        ' the last keyed date.
        grdStockMoves.DisplayLayout.Bands(0).AddNew()


    End Sub

    Private Sub grdStockMoves_BeforeRowsDeleted(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventArgs) Handles grdStockMoves.BeforeRowsDeleted
        If hideMessage Then
            e.DisplayPromptMsg = False

        End If

    End Sub

    Private Sub grdStockMoves_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdStockMoves.InitializeLayout
        Dim Layout As Infragistics.Win.UltraWinGrid.UltraGridLayout = grdStockMoves.DisplayLayout
        Layout.AutoFitColumns = True

        Layout.Bands(0).Columns("Quantity").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right

        Layout = Nothing
    End Sub


    Private Sub grdStockMoves_Error(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ErrorEventArgs) Handles grdStockMoves.Error

        ' Do some validation checks
        If e.ErrorText = "Unable to update the data value: Value in the editor is not valid." Then

            ' The branch above matches the grid's message text exactly, so it depends on that
            ' wording. After Cancel the error is swallowed without a message, so the reset is not
            ' interrupted.
            If Not m_CancelForm Then
                Select Case grdStockMoves.ActiveCell.Column.Key
                    Case "Bin"

                        If grdStockMoves.ActiveCell.Text.Trim.Length > 0 Then
                            MessageBox.Show("The bin: '" & grdStockMoves.ActiveCell.Text & "' is not valid for this Stock Item.", "Invalid Bin Name", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else
                            MessageBox.Show("A bin must be entered for each Stock Item.", "Bin Name Required", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If

                        ' The bin goes back to its value from before editing. Cancelling the error
                        ' keeps the grid's own message from showing as well.
                        grdStockMoves.ActiveCell.Value = grdStockMoves.ActiveCell.OriginalValue
                        e.Cancel = True
                    Case "Code"

                        If grdStockMoves.ActiveCell.Text.Trim.Length > 0 Then
                            MessageBox.Show("The Stock Code: '" & grdStockMoves.ActiveCell.Text & "' is not valid.", "Invalid Stock Code", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else
                            MessageBox.Show("A Stock Code has not been entered.", "Invalid Stock Code", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If


                        ' The code is cleared and the cell text selected so the user can retype
                        ' it.
                        grdStockMoves.ActiveCell.Value = Nothing
                        grdStockMoves.ActiveCell.SelStart = 0
                        grdStockMoves.ActiveCell.SelLength = grdStockMoves.ActiveCell.Text.Length
                        e.Cancel = True

                    Case "Date"
                        'When invalid date entered, message is cancelled and Date block cleared by original value.
                        MessageBox.Show("An invalid date has been entered.", "Invalid Date", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        grdStockMoves.ActiveCell.Value = grdStockMoves.ActiveCell.OriginalValue
                        e.Cancel = True
                    Case Else
                        ' We just let the standard error be displayed.
                End Select
            Else    ' This is when we are cancelling the form
                e.Cancel = True
            End If
        Else

            ' Any other grid error on the Date column is treated as a missing date, and the
            ' previous value is restored.
            If grdStockMoves.ActiveCell.Column.Key = "Date" Then
                MessageBox.Show("No Date has been entered", "Invalid Date", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                grdStockMoves.ActiveCell.Value = grdStockMoves.ActiveCell.OriginalValue
                e.Cancel = True
            End If

            'When invalid date entered, message is cancelled and Date block cleared by original value.

        End If


    End Sub

    Private Sub grdStockMoves_AfterCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdStockMoves.AfterCellUpdate
        ' This might be a bit OTT, but we need to keep track of the last date
        ' that was entered and use it as the default. If we pick it up *after*
        ' the cell is updated, then we have the only source of the date value
        ' that was keyed. If we pick it up elsewhere (from an earlier row, or
        ' from the grdSM.ActiveCell.Value ,then we run the risk of having an 
        ' incorrect date (from an earlier row) come in instead.
        If e.Cell.Column.Key.ToUpper = "DATE" Then
            defaultDate = CDate(e.Cell.Value)

        End If
    End Sub

    Protected Sub StockItemSelectedHandler()
        Dim stock As New cStock

        ' We need to write some code in here to check if we are
        ' active.
        If Not Me.ParentForm Is Nothing Then
            ' m_oForms is built lazily from the form that contains this control's parent form.
            If m_oForms Is Nothing Then
                m_oForms = New Financials.Win.WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            End If
            ' The events are shared, so every open StockMovements receives them. This test limits
            ' the work to the instance whose form is active.
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                ' The item comes from the drop-down's current selection, not from the row. This
                ' fills the hidden Stock ID and DP columns that saving and the key checks rely on.
                stock = CType(StockListDropDown1.setStockBO, cStock)

                grdStockMoves.ActiveRow.Cells("Stock ID").Value = stock
                FillRowFromStock(stock)
                ChangesMade = True
            End If
        End If
    End Sub

    ' Fills the active row's description, unit, decimal places and bins from the stock item.
    Private Sub FillRowFromStock(ByVal stock As cStock)
        grdStockMoves.ActiveRow.Cells("Description").Value = stock.Description

        ' Unit we have direct access to. DP we don't
        Dim unit As Codes.cStockUnit = appBookkeeping.GetStockUnit(stock.UnitCode.Code)
        ' check if unit is nothing

        If Not unit Is Nothing Then
            grdStockMoves.ActiveRow.Cells("Unit").Value = unit.Unit
        Else
            ' A stock item without a known unit shows a blank unit rather than failing.
            grdStockMoves.ActiveRow.Cells("Unit").Value = ""
        End If

        grdStockMoves.ActiveRow.Cells("DP").Value = stock.DPQuantity

        populateBinList(stock)
    End Sub

    Protected Sub StockBinSelectedHandler()
        Dim bin As New cBin

        ' We need to write some code in here to check if we are
        ' active.
        If Not Me.ParentForm Is Nothing Then
            If m_oForms Is Nothing Then
                m_oForms = New Financials.Win.WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            End If
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                bin = CType(BinDropDown1.setBinBO, cBin)
                ' Only the hidden Bin ID is set here. The Bin text comes from the cell's own value
                ' list.
                grdStockMoves.ActiveRow.Cells("Bin ID").Value = bin
            End If
        End If
    End Sub

    Protected Sub StockItemRefresh()
        ' This is called when an event has been chucked to say that something
        ' has been changed in cStock (ie Potentially the SalePrice, which we
        ' will do something with in a minute.
        ' This doesn't need a SetActiveForm check I guess, but I have included
        ' it anyway.

        ' What are we looking for here? Basically an event that tells me to 
        ' refresh the cStock object. The object simply comes from the stockid
        ' column, so it should be child's play to adjust it in situ

        ' Just refresh the cStock object. It will sort out
        ' the SalePrice

        Dim stock As New cStock


        If Not Me.ParentForm Is Nothing Then
            If m_oForms Is Nothing Then
                m_oForms = New Financials.Win.WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            End If
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                ' Refreshing updates the row's stock object. The row's description, unit, decimal
                ' places and bins are then taken from that same object.
                If grdStockMoves.ActiveRow.Cells("Stock ID").Value IsNot DBNull.Value Then
                    stock = CType(grdStockMoves.ActiveRow.Cells("Stock ID").Value, cStock)
                    stock.Refresh()
                    FillRowFromStock(stock)
                End If
            End If
        End If

    End Sub

    Protected Sub UpdateCodes()
        If Not Me.ParentForm Is Nothing Then
            If m_oForms Is Nothing Then
                m_oForms = New Financials.Win.WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            End If
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                If grdStockMoves.ActiveRow.Cells("Stock ID").Value IsNot DBNull.Value Then
                    populateBinList(CType(grdStockMoves.ActiveRow.Cells("Stock ID").Value, cStock))
                End If
            End If
        End If

    End Sub

    Protected Sub FormActivate(ByVal ActiveForm As System.Windows.Forms.Form)
        Dim stockFuncs As New CommonStockFuncs(appBookkeeping)

        If Not Me.ParentForm Is Nothing Then
            If ActiveForm Is Me.ParentForm Then
                ' Not gated by checkIfActive; it compares the activated form with its own parent
                ' instead. The first activation loads the toolbar for the form type and caches its
                ' tool collections, and later ones rebuild it from that cache.
                If localToolbarCreated = True Then
                    stockFuncs.CreateSpecificToolbar(ToolsToInsert, Nothing, NewPopupButtonsToInsert, CommonStockFuncs.stockToolbar, CommonStockFuncs.stockToolbarManager)
                Else
                    ' formType must be set by now, as ToUpper is called on it directly.
                    If formType.ToUpper = "IN" Then
                        stockFuncs.LoadStockToolbar(CommonStockFuncs.stockToolbar, CommonStockFuncs.stockToolbarManager, CommonStockFuncs.FormType.StockReceived)
                        ToolsToInsert = stockFuncs.collToolsToInsert
                        NewPopupButtonsToInsert = stockFuncs.collPopupButtonsToInsert
                        localToolbarCreated = True
                    Else
                        stockFuncs.LoadStockToolbar(CommonStockFuncs.stockToolbar, CommonStockFuncs.stockToolbarManager, CommonStockFuncs.FormType.StockDispatched)
                        ToolsToInsert = stockFuncs.collToolsToInsert
                        NewPopupButtonsToInsert = stockFuncs.collPopupButtonsToInsert
                        localToolbarCreated = True
                    End If
                End If
            End If
        End If

        stockFuncs = Nothing

    End Sub

    Protected Sub SaveAndClose()
        If Not Me.ParentForm Is Nothing Then
            If m_oForms Is Nothing Then
                m_oForms = New Financials.Win.WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            End If
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                ' With no changes or no rows the form closes without validating. Closing itself is
                ' deferred: CloseSavedForm closes the parent form when OnCloseSavedFormEvent
                ' arrives and m_CloseForm is set.
                If ChangesMade = True And grdStockMoves.Rows.Count > 0 Then
                    If Not DoNotSave() Then

                        Call SaveData(False)
                        m_CloseForm = Not errorSaving

                    End If
                Else
                    m_CloseForm = True
                End If
            End If
        End If
    End Sub

    Protected Sub CloseSavedForm()
        If Not Me.ParentForm Is Nothing Then
            If m_oForms Is Nothing Then
                m_oForms = New Financials.Win.WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            End If
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                If m_CloseForm Then
                    Me.ParentForm.Close()
                End If
            End If
        End If
    End Sub

    Protected Sub SaveAndNew()
        If Not Me.ParentForm Is Nothing Then
            If m_oForms Is Nothing Then
                m_oForms = New Financials.Win.WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            End If
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                If (DoNotSave() = False) Then
                    Call SaveData(False)

                    If errorSaving = False Then
                        ResetForm()

                    End If
                End If

                If grdStockMoves.Rows.Count > 0 And ChangesMade = False Then
                    ResetForm()

                End If
            End If
        End If
    End Sub

    Protected Sub Cancel()
        If Not Me.ParentForm Is Nothing Then
            If m_oForms Is Nothing Then
                m_oForms = New Financials.Win.WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            End If
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then

                ChangesMade = False

                ' Closing the form would force Saves etc.,
                ' so reset the form instead

                m_CancelForm = True
                ' m_CancelForm silences the validation messages in grdStockMoves_Error while the
                ' rows are removed.
                ResetForm()
                m_CancelForm = False

            End If
        End If
    End Sub

    ' Let's see if we can abstract this from the main form.
    Public Function SaveData(ByVal bTestExists As Boolean) As BRAROZO.SME.SaveReturnEnum
        ' With bTestExists False the filled rows are posted. With True nothing is posted, and only
        ' pending changes are reported.
        If bTestExists = False Then

            Dim stock As New cStock
            Dim bin As New cBin
            ' The rows posted so far, counted from the top, for the Catch below.
            Dim postedRows As Integer

            ' Have to reset this to false

            errorSaving = False
            If Not Me.ParentForm Is Nothing Then
                If m_oForms Is Nothing Then
                    m_oForms = New Financials.Win.WinManager.finWindowsManager(Me.ParentForm.ParentForm)
                End If
                ' Force a complete data sync.
                grdStockMoves.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.DataAreaFirstRow)

                ' Every row in this save shares one movement number. StockCount is raised in
                ' memory here, before the active check and before posting. It reaches storage only
                ' through Counters.Save after the rows have posted.
                Dim movenum As Integer
                movenum = appBookkeeping.LookupCodes.Counters.StockCount
                appBookkeeping.LookupCodes.Counters.StockCount += 1

                If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                    ' Next we have a whole grid of updating things.
                    ' Work out if it is a Goods In/Goods Out situation
                    ' OK, we can access the Row prop of the UltraGridCell to return the UltraGridRow
                    ' then we can do what we please

                    Try
                        If UCase(formType) = "IN" Then
                            ' Row 0 is posted without the Stock ID test the later rows get. After
                            ' DoNotSave it is always filled, because a blank row is only tolerated
                            ' as the last of several.
                            grdStockMoves.ActiveRow = grdStockMoves.GetRow(0)

                            ' Load a recieve goods transaction

                            stock = CType(grdStockMoves.ActiveRow.Cells("Stock ID").Value, cStock)
                            ' Both objects are refreshed before each posting so the engine works
                            ' on current values.
                            stock.Refresh()
                            bin = CType(grdStockMoves.ActiveRow.Cells("Bin ID").Value, cBin)
                            bin.Refresh()

                            With grdStockMoves
                                appBookkeeping.ReceiveGoods(stock, bin, CType(.ActiveRow.Cells("Quantity").Value, Double), CDate(.ActiveRow.Cells("Date").Text), .ActiveRow.Cells("Reference").Text, "IN", appBookkeeping.CurrentStockPeriodID, movenum)
                                postedRows = .ActiveRow.Index + 1
                                ' Now append all the rest of the transactions in. They should all be in'

                                While .ActiveRow.HasNextSibling
                                    ' Cycle throught the rows.

                                    .ActiveRow = .ActiveRow.GetSibling(Infragistics.Win.UltraWinGrid.SiblingRow.NextVisible)

                                    ' Rows with no Stock ID, such as the trailing blank row, are
                                    ' skipped.
                                    If .ActiveRow.Cells("Stock ID").Text.Length > 0 Then

                                        stock = CType(grdStockMoves.ActiveRow.Cells("Stock ID").Value, cStock)
                                        stock.Refresh()
                                        bin = CType(grdStockMoves.ActiveRow.Cells("Bin ID").Value, cBin)
                                        bin.Refresh()

                                        appBookkeeping.ReceiveGoods(CType(.ActiveRow.Cells("Stock ID").Value, cStock), CType(.ActiveRow.Cells("Bin ID").Value, cBin), CType(.ActiveRow.Cells("Quantity").Value, Double), CDate(.ActiveRow.Cells("Date").Text), .ActiveRow.Cells("Reference").Text, "IN", appBookkeeping.CurrentStockPeriodID, movenum)
                                        postedRows = .ActiveRow.Index + 1
                                    End If

                                    ' Goods in raises the change event once for each row after the
                                    ' first. Goods out raises it once after all rows, together
                                    ' with the turnover event.
                                    m_Events.FireStockItemChangeEvent()

                                End While

                                ' As after goods out, the open stock item and bin screens take in
                                ' the new levels, so that saving them does not write the old ones.
                                m_Events.FireStockTurnoverChangeEvent()

                                ' PurchCount, like SalesCount below, rises by one per save, not
                                ' per row.
                                appBookkeeping.LookupCodes.Counters.PurchCount += 1
                                appBookkeeping.LookupCodes.Counters.Save()

                            End With
                        Else
                            grdStockMoves.ActiveRow = grdStockMoves.GetRow(0)

                            ' Load a dispatch goods transaction
                            With grdStockMoves
                                stock = CType(grdStockMoves.ActiveRow.Cells("Stock ID").Value, cStock)
                                stock.Refresh()
                                bin = CType(grdStockMoves.ActiveRow.Cells("Bin ID").Value, cBin)
                                bin.Refresh()

                                ' The sale value is the refreshed SalePrice times the row
                                ' quantity, e.g. 2.50 x 4 = 10.0. chkAdjStock is passed on only
                                ' for dispatches.
                                appBookkeeping.ShipGoods(stock, bin, CType(.ActiveRow.Cells("Quantity").Value, Double), CDate(.ActiveRow.Cells("Date").Text), .ActiveRow.Cells("Reference").Text, "OUT", appBookkeeping.CurrentStockPeriodID, chkAdjStock.Checked, CType(stock.SalePrice * .ActiveRow.Cells("Quantity").Value, Double), movenum)
                                postedRows = .ActiveRow.Index + 1
                                ' Now append all the rest of the transactions in. They should all be in'
                                While .ActiveRow.HasNextSibling
                                    ' Cycle throught the rows.

                                    .ActiveRow = .ActiveRow.GetSibling(Infragistics.Win.UltraWinGrid.SiblingRow.NextVisible)

                                    If .ActiveRow.Cells("Stock ID").Text.Length > 0 Then

                                        stock = CType(grdStockMoves.ActiveRow.Cells("Stock ID").Value, cStock)
                                        stock.Refresh()
                                        bin = CType(grdStockMoves.ActiveRow.Cells("Bin ID").Value, cBin)
                                        bin.Refresh()
                                        appBookkeeping.ShipGoods(CType(.ActiveRow.Cells("Stock ID").Value, cStock), CType(.ActiveRow.Cells("Bin ID").Value, cBin), CType(.ActiveRow.Cells("Quantity").Value, Double), CDate(.ActiveRow.Cells("Date").Text), .ActiveRow.Cells("Reference").Text, "OUT", appBookkeeping.CurrentStockPeriodID, chkAdjStock.Checked, CType(stock.SalePrice * .ActiveRow.Cells("Quantity").Value, Double), movenum)
                                        postedRows = .ActiveRow.Index + 1
                                    End If

                                End While

                                m_Events.FireStockItemChangeEvent()
                                m_Events.FireStockTurnoverChangeEvent()

                                appBookkeeping.LookupCodes.Counters.SalesCount += 1
                                appBookkeeping.LookupCodes.Counters.Save()

                            End With
                        End If
                        ' The grid is cleared only after every row has posted. A throw skips this,
                        ' and the Catch takes out the rows already posted and leaves the rest for
                        ' correction.
                        clearGrid()

                        appBookkeeping.LookupCodes.Counters.Save()
                        ChangesMade = False

                    Catch ex As System.Exception
                        ' The rows posted before the throw leave the grid, so that saving again
                        ' after the correction does not post them a second time.
                        hideMessage = True
                        For rowCtr As Integer = 1 To postedRows
                            grdStockMoves.Rows(0).Delete()
                        Next rowCtr
                        hideMessage = False
                        If grdStockMoves.Rows.Count = 0 Then grdStockMoves.DisplayLayout.Bands(0).AddNew()
                        ' errorSaving stops SaveAndNew's post-save reset, and ChangesMade stays
                        ' True.
                        System.Windows.Forms.MessageBox.Show("The Stock Transactions have not been posted." & vbCrLf & "Message Received: " & ex.Message, "Stock Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        errorSaving = True
                    End Try
                End If
            Else
                ' Without a parent form nothing is posted and the save counts as failed.
                errorSaving = True
            End If
        Else
            ' Nothing for the moment. To keep it simple'
            If ChangesMade = True Then
                ' Without pending changes the function falls through and returns the enum's zero
                ' value.
                Return BRAROZO.SME.SaveReturnEnum.TransactionExists
            End If
        End If
    End Function

    Private Function DoNotSave() As Boolean
        Dim rowCount As Integer
        Dim rowCtr As Integer
        Dim row As Infragistics.Win.UltraWinGrid.UltraGridRow
        Dim problemFound As Boolean


        ' The loop stops at the first failing row, and the return is True when a problem was
        ' found, so callers post only on False. A row that fails the date check still goes through
        ' the stock checks below before the loop ends.
        rowCount = grdStockMoves.Rows.Count
        ' Start at the beginning row

        While (problemFound = False) And (rowCtr <> rowCount)
            row = grdStockMoves.Rows(rowCtr)

            If Not Functions.Functions.ValidatePostingDate(CType(row.Cells("Date").Text, DateTime), "Stock Error") Then
                problemFound = True
                grdStockMoves.ActiveRow = row
                grdStockMoves.ActiveCell = row.Cells("Date")
            End If

            If row.Cells("Stock ID").Text.Trim.Length > 0 Then
                If row.Cells("Quantity").Text.Trim.Length > 0 Then

                    Try
                        ' Only a quantity of exactly zero is rejected, so 0.4 is accepted. A
                        ' value beyond the Int32 range throws into the Catch below. Any other
                        ' non-zero value, negative included, goes on to the bin check.
                        If CInt(row.Cells("Quantity").Text.Trim) <> 0 Or CDbl(row.Cells("Quantity").Text.Trim) <> 0 Then
                            ' A bin passes only if its text is non-blank and appBookkeeping.GetBin
                            ' finds it by that text.
                            If row.Cells("Bin").Text.Trim.Length = 0 Or appBookkeeping.GetBin(row.Cells("Bin").Text.Trim) Is Nothing Then
                                problemFound = True
                                grdStockMoves.ActiveRow = row
                                grdStockMoves.ActiveCell = row.Cells("Bin")
                                MessageBox.Show("A valid Bin has not been entered.", "Stock Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If
                        Else
                            problemFound = True
                            grdStockMoves.ActiveRow = row
                            grdStockMoves.ActiveCell = row.Cells("Quantity")
                            MessageBox.Show("Quantity must be greater than 0.", "Stock Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    Catch
                        problemFound = True
                        grdStockMoves.ActiveRow = row
                        grdStockMoves.ActiveCell = row.Cells("Quantity")
                        MessageBox.Show("Quantity cannot be bigger than 2,147,483,647", "Stock Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                Else
                    problemFound = True
                    grdStockMoves.ActiveRow = row
                    grdStockMoves.ActiveCell = row.Cells("Quantity")
                    MessageBox.Show("Quantity must be greater than 0.", "Stock Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Else
                ' Code not filled in.

                If rowCount > 1 Then
                    ' Check if this is a blank row with no Next Sibling, which is ok

                    If row.HasNextSibling = True Then

                        ' OK, here's the story, there was a next sibling. So,
                        ' whilst it is possible that the checks for the Nexts of
                        ' this row are still going to happen, it is then not possible
                        ' to exclude *this* row, because it CAN'T be an unselected
                        ' (and blank tabbed through, as that will generate a new row) 
                        ' row with no siblings.
                        problemFound = True
                        ' A blank row followed by another row is rejected. A blank last row is
                        ' skipped, since it is the empty row added after Tab or Enter on the last
                        ' Bin cell.
                        grdStockMoves.ActiveRow = row
                        grdStockMoves.ActiveCell = row.Cells("Code")
                        MessageBox.Show("A Valid Stock Code has not been entered.", "Stock Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If

                Else


                    ' With only one row, that row must carry a stock code, so an empty grid never
                    ' posts.
                    problemFound = True
                    grdStockMoves.ActiveRow = row
                    grdStockMoves.ActiveCell = row.Cells("Code")
                    MessageBox.Show("A Valid Stock Code has not been entered.", "Stock Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If


            End If

            rowCtr = rowCtr + 1
        End While

        Return problemFound
    End Function

    ''' <summary>
    ''' MyBase.OnLoad raises Load, so StockMovements_Load and setupGridStyles have already run by
    ''' this point. The shared style applied afterwards wins wherever the two overlap.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(grdStockMoves)
    End Sub
End Class
