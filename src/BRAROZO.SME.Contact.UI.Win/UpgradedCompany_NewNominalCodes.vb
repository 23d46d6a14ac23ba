' Lets the user confirm new fixed-asset nominal accounts and partnership rates before an upgrade
' can go on. Setting AppEngine builds a two-table DataSet: parent rows are fixed-asset nominal
' rates, and child rows are fixed-asset accounts linked to them by nominal set, each child with a
' suggested new code. The same step binds the partnership profit-share rates to a second grid. The
' InitializeRow handlers fill in descriptions only while m_FormLoading is true. OK runs
' SaveAccounts, which checks both grids, saves the rates and new accounts, and then repoints old
' rates through UpdateDeletedNomRates; the form cannot be closed until that save succeeds.
Imports BRAROZO.SME.Codes
Imports Infragistics.Win.UltraWinGrid
Imports System.Data.OleDb

Public Class UpgradedCompany_NewNominalCodes
    Inherits System.Windows.Forms.Form

#Region " Grid Labels and Constants "

    Private Const KEY_NAME As String = "Name"
    Private Const KEY_NOMCODE As String = "Nominal Code"
    ''' <summary>
    ''' Holds the same key as KEY_PART_RATE, so SaveAccounts reads the partnership rate through
    ''' KEY_ASSET_RATE.
    ''' </summary>
    Private Const KEY_ASSET_RATE As String = "NomRate"
    Private Const KEY_DESC As String = "Description"
    Private Const KEY_ID As String = "Nominal ID"
    Private Const KEY_NOMSET As String = "Nominal Set"

    ''' <summary>
    ''' Keys of the partnership grid, whose columns come from the bound cNominalRateList rather than
    ''' from the DataSet.
    ''' </summary>
    Private Const KEY_PART_ID As String = "NominalID"
    Private Const KEY_PART_RATE As String = "NomRate"
    Private Const KEY_PART_DESC As String = "RateDescription"

#End Region

#Region " Member Variables "
    Private m_AppEngine As BRAROZO.SME.Financials.BusinessLogic.appEngine
    Private m_ConnectionString As String
    Private m_TransactionDataSet As DataSet
    ''' <summary>
    ''' Set only after a successful save; it gates both cmdOK_Click and OnClosing.
    ''' </summary>
    Private m_AccountsSaved As Boolean
    ''' <summary>
    ''' The group letter is used both to query the fixed-asset rates and accounts and to stamp new
    ''' accounts.
    ''' </summary>
    Private m_Group As String
    ''' <summary>
    ''' Only new accounts get this subgroup; the queries use the FixedAssets subgroup instead.
    ''' </summary>
    Private m_SubGroup As String
    Private m_funcs As New BRAROZO.SME.Functions.Functions
    ''' <summary>
    ''' True while grids are bound and the form loads, so the InitializeRow handlers fill
    ''' descriptions then but leave later user edits alone.
    ''' </summary>
    Private m_FormLoading As Boolean

#End Region

#Region " Properties "

    ''' <summary>
    ''' Setting a non-Nothing engine loads all grid data; it must happen before the form loads,
    ''' because the Load handler reads m_AppEngine.NominalFormat.
    ''' </summary>
    Public Property AppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine
        Get
            Return Me.m_AppEngine
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
            Me.m_AppEngine = Value
            If Not Me.m_AppEngine Is Nothing Then
                Me.m_ConnectionString = Me.m_AppEngine.ConnectionBroker
                ' Raised before binding so that the InitializeRow events fired by binding and
                ' Refresh fill in the child and partnership descriptions.
                Me.m_FormLoading = True

                Me.m_Group = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.FixedAssets)
                Me.m_SubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.FixedAssetPartnerships)

                Me.createDataSetFixedAssets()
                ' Clearing the source before reassigning it makes the grid drop any earlier
                ' binding.
                Me.grdFixedAssets.DataSource = Nothing
                Me.grdFixedAssets.DataSource = Me.m_TransactionDataSet
                ' Raises InitializeRow again for the loaded rows while m_FormLoading is still
                ' true.
                Me.grdFixedAssets.Rows.Refresh(RefreshRow.FireInitializeRow)

                ' Partnership rates come from the Partnership group and PartnerProfitShare
                ' subgroup. The list object is bound directly, so SaveAccounts can index it by
                ' grid row.
                Dim Rates As New cNominalRateList
                Rates.Populate(Me.m_ConnectionString, BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.Partnership) _
                        , BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.PartnerProfitShare))
                Me.grdPartnerships.DataSource = Rates

                ' Column setup looks columns up by key, so it has to follow binding: band 1 exists
                ' only because of the DataSet relation.
                Me.setupGridColumnsFixedAssets()
                Me.setupGridColumnsPartners()

                Me.setupGridStyles()

                Me.m_FormLoading = False
            End If
        End Set
    End Property


#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

#Region " Create DataSet "

    ''' <summary>
    ''' Hides row selectors on both grids and, on the partnership grid, the column headers.
    ''' </summary>
    Private Sub setupGridStyles()

        With Me.grdFixedAssets
            .DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
        End With

        With Me.grdPartnerships
            .DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
            .DisplayLayout.Bands(0).ColHeadersVisible = False
        End With

    End Sub

    ''' <summary>
    ''' Parent rows show only the asset name. Child rows show the code and description in that
    ''' order. The ID, rate and nominal set columns stay hidden but keep their values for
    ''' SaveAccounts. Adding rows is turned off, so the user can only edit.
    ''' </summary>
    Private Sub setupGridColumnsFixedAssets()

        With Me.grdFixedAssets.DisplayLayout
            .AutoFitColumns = True
            .Override.AllowAddNew = AllowAddNew.No
            With .Bands(0)
                .Columns(KEY_ID).Hidden = True
                .Columns(KEY_ASSET_RATE).Hidden = True
                .Columns(KEY_NOMSET).Hidden = True
                .Columns(KEY_NAME).Width = 300
                .Columns(KEY_NAME).Header.VisiblePosition = 0
                .ColHeadersVisible() = False
            End With
            With .Bands(1)
                .Columns(KEY_NOMSET).Hidden = True
                .Columns(KEY_NOMCODE).Width = 50
                .Columns(KEY_NOMCODE).Header.VisiblePosition = 0
                .Columns(KEY_DESC).Width = 250
                .Columns(KEY_DESC).Header.VisiblePosition = 1
            End With
        End With

    End Sub

    ''' <summary>
    ''' The parent table holds one row per rate and the child table one row per account. The
    ''' relation joins them on the nominal set column.
    ''' </summary>
    Private Sub createDataSetFixedAssets()
        Dim mTransTable As DataTable
        Dim mDrillDownTable As DataTable
        Dim mColIDAssets As DataColumn
        Dim mColNomSetAssets As DataColumn
        Dim mColAssetRate As DataColumn
        Dim mColNameAssets As DataColumn
        Dim mColSetDrill As DataColumn
        Dim mColCodeDrill As DataColumn
        Dim mColDescDrill As DataColumn
        Dim aRelation As DataRelation

        mTransTable = New DataTable("tableSetName")
        mDrillDownTable = New DataTable("tableDrill Down")

        mColIDAssets = New DataColumn(KEY_ID, GetType(Integer))
        mColNomSetAssets = New DataColumn(KEY_NOMSET, GetType(Integer))
        mColAssetRate = New DataColumn(KEY_ASSET_RATE, GetType(Single))
        mColNameAssets = New DataColumn(KEY_NAME, GetType(String))

        mColSetDrill = New DataColumn(KEY_NOMSET, GetType(Integer))
        mColCodeDrill = New DataColumn(KEY_NOMCODE, GetType(String))
        mColDescDrill = New DataColumn(KEY_DESC, GetType(String))

        mTransTable.Columns.Add(mColIDAssets)
        mTransTable.Columns.Add(mColNomSetAssets)
        mTransTable.Columns.Add(mColNameAssets)
        mTransTable.Columns.Add(mColAssetRate)

        mDrillDownTable.Columns.Add(mColSetDrill)
        mDrillDownTable.Columns.Add(mColCodeDrill)
        mDrillDownTable.Columns.Add(mColDescDrill)

        m_TransactionDataSet = New DataSet("mTransactionsDataSet")

        m_TransactionDataSet.Tables.Add(mTransTable)
        m_TransactionDataSet.Tables.Add(mDrillDownTable)

        ' By default the relation adds a unique constraint on the parent nominal set and a foreign
        ' key on the child. Parent rows must therefore be added first, and each child's nominal
        ' set must match a parent row.
        aRelation = New DataRelation("BatchRefLink", mColNomSetAssets, mColSetDrill)
        m_TransactionDataSet.Relations.Add(aRelation)

        Me.populateTablesFixedAssets(mTransTable, mDrillDownTable)

    End Sub

    ''' <summary>
    ''' Fills the parent table from the fixed-asset rates, then the child table from the fixed-asset
    ''' accounts. The child description is left empty here; grdFixedAssets_InitializeRow fills it
    ''' in.
    ''' </summary>
    Private Sub populateTablesFixedAssets(ByVal tableNomSet As DataTable, ByVal tableDrillDown As DataTable)
        Dim fixedAsset As cNominalAccount
        Dim NominalRates As cNominalRateList
        Dim rate As cNominalRate
        Dim accountList As cNominalList
        Dim row As DataRow
        Dim nomSetId As Integer
        Dim subs As String
        Dim desc As String
        NominalRates = New cNominalRateList
        accountList = New cNominalList
        rate = New cNominalRate(Me.m_ConnectionString)
        fixedAsset = New cNominalAccount(Me.m_ConnectionString)



        'Get the Fixed Asset nominal set rates from the cNominalRateList object
        subs = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.FixedAssets)
        ' Uses the FixedAssets subgroup, not m_SubGroup, so existing fixed-asset rates are read.
        NominalRates.Populate(Me.m_ConnectionString, Me.m_Group, subs)

        For Each rate In NominalRates
            row = tableNomSet.NewRow
            row.Item(KEY_ID) = rate.AccountID
            row.Item(KEY_NOMSET) = rate.NominalSet
            row(KEY_ASSET_RATE) = rate.NomRate
            desc = rate.Description
            ' For example "Vehicles - Deprec'n" becomes "Vehicles". The child row later appends "
            ' - Charge for Yr" to this name.
            desc = desc.Replace(" - Deprec'n", "")
            row(KEY_NAME) = desc
            tableNomSet.Rows.Add(row)
        Next
        'Get the Fixed Asset accounts of the Fixed Asset subgroup.
        'This will be used in the creating of the dataset in the drill down
        accountList.Populate(Me.m_ConnectionString, Me.m_Group, subs, False)
        For Each fixedAsset In accountList
            ' Called on each account before its NominalSet and AnalysisCode are read.
            fixedAsset.Refresh()
            nomSetId = fixedAsset.NominalSet
            ' Accounts with nominal set 0 belong to no parent rate and get no child row.
            If nomSetId <> 0 Then
                row = tableDrillDown.NewRow
                row(KEY_NOMSET) = nomSetId
                ' The suggested new code is derived from the existing account code, e.g. "0030"
                ' becomes "130" on a Summary chart.
                row(KEY_NOMCODE) = Me.getDefaultNomCode(fixedAsset.AnalysisCode)
                tableDrillDown.Rows.Add(row)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Hides every column but RateDescription, so the user only edits the partner names.
    ''' </summary>
    Private Sub setupGridColumnsPartners()
        With Me.grdPartnerships.DisplayLayout
            .AutoFitColumns = True
            Dim i As Integer
            With .Bands(0)
                For i = 0 To .Columns.Count - 1
                    If .Columns(i).Key = KEY_PART_DESC Then
                        .Columns(KEY_PART_DESC).Width = 300
                        .Columns(KEY_PART_DESC).Header.VisiblePosition = 0
                    Else
                        .Columns(i).Hidden = True
                    End If
                Next
            End With
        End With
    End Sub

#End Region

#Region " Grid InitializeRow Event Handlers "

    ''' <summary>
    ''' A child row's description becomes its parent's name plus " - Charge for Yr", e.g. "Vehicles
    ''' - Charge for Yr". Rows without a parent are left as they are.
    ''' </summary>
    Private Sub grdFixedAssets_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdFixedAssets.InitializeRow

        If Me.m_FormLoading Then
            If e.Row.HasParent Then
                e.Row.Cells(KEY_DESC).Value = e.Row.ParentRow.Cells(KEY_NAME).Value & " - Charge for Yr"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the rate's Description, without " - Share of Profits", into the editable
    ''' RateDescription, e.g. "Partner 1 - Share of Profits" becomes "Partner 1".
    ''' </summary>
    Private Sub grdPartnerships_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdPartnerships.InitializeRow
        If Me.m_FormLoading Then
            Dim desc As String
            desc = CType(e.Row.Cells(KEY_DESC).Value, String)
            desc = desc.Replace(" - Share of Profits", "")
            e.Row.Cells(KEY_PART_DESC).Value = desc

        End If
    End Sub

#End Region

#Region " Private Functions "

    ''' <summary>
    ''' Adds 100 to the numeric part on a Summary chart and 1 otherwise. Any "/" suffix is kept, but
    ''' leading zeros are lost. Examples: "0030" gives "130" or "31"; "0030/01" gives "130/01" or
    ''' "31/01". A non-numeric part makes Int32.Parse throw.
    ''' </summary>
    Private Function getDefaultNomCode(ByVal nomCode As String) As String
        Dim outCode As String
        Dim strCode As String
        Dim lngCode As Long

        ' InStr is 1-based and returns 0 when there is no slash.
        If InStr(nomCode, "/") = 0 Then
            If Me.m_AppEngine.ChartType = ChartType.Summary Then
                'if Financial, add 100
                lngCode = Int32.Parse(nomCode) + 100
                Return lngCode.ToString
            Else
                'If trading, add to final 1 digits
                lngCode = Int32.Parse(nomCode) + 1
                Return lngCode.ToString
            End If
        Else
            ' Keeps the characters before the slash, e.g. "0030" from "0030/01".
            strCode = nomCode.Substring(0, InStr(nomCode, "/") - 1)
            If Me.m_AppEngine.ChartType = ChartType.Summary Then
                'if Financial, add 100
                lngCode = Int32.Parse(strCode) + 100
                outCode = lngCode.ToString & nomCode.Substring(strCode.Length)
                Return outCode
            Else
                'If trading, add to final 1 digits
                lngCode = Int32.Parse(strCode) + 1
                outCode = lngCode.ToString & nomCode.Substring(strCode.Length)
                Return outCode
            End If
        End If
    End Function

    ''' <summary>
    ''' Collects everything first and saves only at the end. A blank name or code, or a duplicate
    ''' code, shows a message and returns False with nothing saved. A null cell sets anyNulls, which
    ''' skips the partnership pass and the save; the function then ends without a Return, so it
    ''' yields False.
    ''' </summary>
    Private Function SaveAccounts() As Boolean
        Dim rates As New ArrayList
        Dim accounts As New ArrayList
        Dim row As UltraGridRow
        Dim newAccountRow As UltraGridRow
        Dim rate As cNominalRate
        Dim acc As cNominalAccount
        Dim anyNulls As Boolean
        Dim index As Integer

        ' Each parent row gives one rate update. Its first child row, if there is one, gives one
        ' new account.
        For Each row In Me.grdFixedAssets.Rows
            rate = New cNominalRate(Me.m_ConnectionString)
            'Check the Nominal Account ID - should never be empty for the existing rates
            If row.Cells(KEY_ID).Value Is Nothing Then
                'Do nothing - don't break the import!!
                anyNulls = True
            Else
                ' Taken from the hidden ID column that was filled from rate.AccountID.
                rate.AccountID = CInt(row.Cells(KEY_ID).Value)
                'Rate Description - if here is value, use it - check if empty, use nominal code description
                If row.Cells(KEY_NAME).Value Is Nothing Then
                    anyNulls = True
                Else
                    'Check if empty
                    If row.Cells(KEY_NAME).Text.Trim.Length > 0 Then
                        'Update desciption
                        rate.RateDescription = CStr(row.Cells(KEY_NAME).Value)
                        'Check the NomRate value
                        If row.Cells(KEY_ASSET_RATE).Value Is Nothing Then
                            anyNulls = True
                        Else
                            'set the rate
                            rate.NomRate = CType(row.Cells(KEY_ASSET_RATE).Value, Single)
                        End If
                    Else
                        MessageBox.Show("Each Fixed Asset requires a name.", "Fixed Assets", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End If
                End If
            End If
            ' NewCode False marks an update to an existing rate. The rate is queued even when
            ' nulls were found, but then nothing gets saved.
            rate.NewCode = False
            rates.Add(rate)
            'Now deal with the fixed asset accounts!
            newAccountRow = row.GetChild(ChildRow.First)
            If Not newAccountRow Is Nothing Then
                acc = New cNominalAccount(Me.m_ConnectionString)
                'check the new nominal code first
                If newAccountRow.Cells(KEY_NOMCODE).Value Is Nothing Then
                    anyNulls = True
                Else
                    If newAccountRow.Cells(KEY_NOMCODE).Text.Trim.Length > 0 Then
                        acc.AnalysisCode = CType(newAccountRow.Cells(KEY_NOMCODE).Value, String)
                        If newAccountRow.Cells(KEY_DESC).Value Is Nothing Then
                            anyNulls = True
                        Else
                            If newAccountRow.Cells(KEY_DESC).Text.Trim.Length > 0 Then
                                acc.Description = newAccountRow.Cells(KEY_DESC).Text.Trim
                                ' Copies the parent's nominal set, so the new account joins the
                                ' same set as its rate.
                                If newAccountRow.Cells(KEY_NOMSET).Text.Trim.Length > 0 Then
                                    acc.NominalSet = CInt(newAccountRow.Cells(KEY_NOMSET).Value)
                                End If
                            Else
                                MessageBox.Show("Each Nominal Account requires a code.", "Fixed Assets", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Return False
                            End If
                        End If
                    Else
                        MessageBox.Show("Each Nominal Account requires a code.", "Fixed Assets", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End If
                End If
                'Check if already in table
                Dim tempAcc As New cNominalAccount(Me.m_ConnectionString)
                ' Rejects the code when the engine returns an existing account whose ID differs
                ' from the new object's.
                tempAcc = Me.m_AppEngine.GetNominalAccount(acc.AnalysisCode)
                If Not tempAcc Is Nothing Then
                    If tempAcc.AccountID <> acc.AccountID Then
                        MessageBox.Show("The Nominal Code '" & acc.AnalysisCode & "' is a duplicate." & vbCrLf _
                            & "Please enter a different code.", "Duplicate Nominal Code", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End If
                End If
                ' Also rejects a code repeated among the accounts already queued in this pass.
                For Each prevAcc As cNominalAccount In accounts
                    If prevAcc.AnalysisCode = acc.AnalysisCode Then
                        MessageBox.Show("The Nominal Code '" & acc.AnalysisCode & "' is a duplicate." & vbCrLf _
                            & "Please enter a different code.", "Duplicate Nominal Code", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End If
                Next
                ' Marked as a new code, with the group and subgroup letters stamped on it and a
                ' fixed VAT code.
                acc.NewCode = True
                acc.Group = Me.m_Group
                acc.SubGroup = Me.m_SubGroup
                acc.VATCode = VATCodes.TOF
                accounts.Add(acc)
            End If
        Next

        ' Runs even when the partnership grid is hidden, because its rows are still bound.
        If Not anyNulls Then
            'Now deal with the partnership rates!
            For Each row In Me.grdPartnerships.Rows
                rate = New cNominalRate(Me.m_ConnectionString)
                ' Takes the bound rate object at the row's index, so the edits apply to that
                ' existing rate and not to the object created just above.
                rate = CType(CType(Me.grdPartnerships.DataSource, cNominalRateList).Item(row.Index), cNominalRate)
                'Rate Description - if here is value, use it - check if empty, use nominal code description
                If row.Cells(KEY_PART_DESC).Value Is Nothing Then
                    anyNulls = True
                Else
                    'Check if empty
                    If row.Cells(KEY_PART_DESC).Text.Trim.Length > 0 Then
                        'Update desciption
                        rate.RateDescription = CStr(row.Cells(KEY_PART_DESC).Value)
                        'Check the NomRate value
                        If row.Cells(KEY_ASSET_RATE).Value Is Nothing Then
                            ' A null rate stops the save just as a null rate does in the
                            ' fixed-asset pass.
                            anyNulls = True
                        Else
                            'set the rate
                            rate.NomRate = CType(row.Cells(KEY_ASSET_RATE).Value, Single)
                        End If
                    Else
                        MessageBox.Show("Each Partnership requires a name.", "Partnership Accounts", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End If
                End If
                rate.NewCode = False
                rates.Add(rate)
            Next
        End If

        ' Rates are saved first, then the new accounts, each in grid order.
        If Not anyNulls Then
            'Save the rates
            For index = 0 To rates.Count - 1
                rate = CType(rates(index), cNominalRate)
                rate.Save()
            Next
            'Save the accounts
            For index = 0 To accounts.Count - 1
                acc = CType(accounts(index), cNominalAccount)
                acc.Save()
            Next

            'Set flag value
            Me.m_AccountsSaved = True
            ' Reached only after every rate and account has been saved.
            Return True
        Else
            'do nothing! If the flag value is not set, the upgrade cannot proceed....
        End If
    End Function

#End Region

#Region " Onload and Onclosing Events "

    ''' <summary>
    ''' Applies the shared grid style after the base load.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(Me.grdFixedAssets)
        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(Me.grdPartnerships)
    End Sub

    ''' <summary>
    ''' Cancels every close attempt until SaveAccounts has succeeded, so the user cannot leave the
    ''' upgrade halfway.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If Not Me.m_AccountsSaved Then
            MessageBox.Show("It is not possible to cancel the upgrade at this point." & vbCrLf _
                & "Please confirm the nominal account details to continue.", "Cancel Upgrade", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            e.Cancel = True
        End If

    End Sub

    ''' <summary>
    ''' A successful save runs only once. UpdateDeletedNomRates runs after the new accounts exist,
    ''' because its query finds them by code.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If Not Me.m_AccountsSaved Then
            If Me.SaveAccounts Then
                Me.UpdateDeletedNomRates()
                Me.Dispose()
            End If

        End If
    End Sub

    ''' <summary>
    ''' The partnership grid and its label are hidden for FixedDigit nominal format, and the form
    ''' shrinks by 168 pixels (584 to 416). The OK button moves up by the same 168 (520 to 352).
    ''' </summary>
    Private Sub UpgradedCompany_NewNominalCodes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.m_FormLoading = True

        ' Needs AppEngine to be set already; otherwise m_AppEngine is Nothing here.
        If Me.m_AppEngine.NominalFormat = SME.NominalFormat.FixedDigit Then
            Me.Label4.Visible = False
            Me.grdPartnerships.Visible = False
            Me.Height = 416
            Me.cmdOK.Location = New System.Drawing.Point(486, 352)
        Else
            Me.Label4.Visible = True
            Me.grdPartnerships.Visible = True
            Me.Height = 584
            Me.cmdOK.Location = New System.Drawing.Point(486, 520)
        End If

        'expand all rows
        Me.grdFixedAssets.Rows.ExpandAll(True)


        ' Expanding inside the loading flag lets InitializeRow, raised for the child rows, fill
        ' their descriptions.
        Me.m_FormLoading = False
    End Sub


    ''' <summary>
    ''' In one statement, repoints each rate whose account has InUse = 0 to the account with the
    ''' same AnalysisCode1 and InUse = -1, treating -1 as true and 0 as false.
    ''' </summary>
    Private Sub UpdateDeletedNomRates()
        'Check if any nominal rates still reference the old nominal ids
        'tblNominalList.InUse field
        'Update if necessary
        'SQL to fix in one go....
        Dim rec As OleDbDataReader
        Dim sb As New System.Text.StringBuilder

        sb.Append("UPDATE refNomRates oldRates ")
        sb.Append("INNER JOIN (tblNominalList oldList INNER JOIN tblNominalList newList ")
        sb.Append("ON oldList.AnalysisCode1 = newList.AnalysisCode1) ")
        sb.Append("ON oldRates.NominalID = oldList.NominalID ")
        sb.Append("SET oldRates.NominalID = newList.NominalID ")
        sb.Append("WHERE oldList.InUse = 0 ")
        sb.Append("AND newList.InUse = -1")

        Try
            ' A failure is only written to debug output, so the upgrade goes on even if rates are
            ' not repointed.
            rec = Core.DataAccess.dataLayer.ExecuteOLEReader(Me.AppEngine.ConnectionBroker, sb.ToString, CommandType.Text)

        Catch exc As Exception
            'Just ignore the error!
            Debug.WriteLine(exc.Message)
        Finally
            ' The reader is closed and the connection released only when a reader came back.
            If Not rec Is Nothing Then
                If Not rec.IsClosed Then rec.Close()
                Core.DataAccess.dataLayer.CloseDatabaseConnection(Me.AppEngine.ConnectionBroker)
            End If
        End Try


    End Sub
#End Region

End Class
