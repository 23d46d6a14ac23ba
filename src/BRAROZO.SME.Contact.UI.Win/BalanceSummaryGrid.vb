' Shows a customer's or supplier's aged balances and turnover in an Infragistics grid.
' RefreshValues drives everything: createDataSet builds a five-column table and fills it through
' populateTables, then the table is bound to grdActivity, which setupGridStyles and
' setupGridColumns then format. AppEngine and BusinessObject must be set before RefreshValues,
' because populateTables reads the run date and connection broker from AppEngine. Individual picks
' the mode: one contact's aged figures, or totals summed over every supplier or every customer.
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Reports.UI.Win

Public Class DateFormat

  Public Function DetectDateFormat()
    Dim myDateTimeFormatInfo As System.Globalization.DateTimeFormatInfo = System.Globalization.DateTimeFormatInfo.CurrentInfo

  End Function


End Class

Public Class BalanceSummaryGrid

#Region "Constructors"

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call

  End Sub

#End Region

#Region "Members"

  ''' <summary>
  ''' Supplies RunDate and ConnectionBroker to the aged-contact lookup and to the list Populate
  ''' calls.
  ''' </summary>
  Private m_AppEngine As appEngine
  ''' <summary>
  ''' Held as Object, so calls such as Refresh, TOTM and TOAT are resolved late, at run time.
  ''' </summary>
  Private m_BusinessObject As Object
  ''' <summary>
  ''' Replaced with a new DataSet on each refresh whose business object is a customer or supplier;
  ''' otherwise it keeps the previous one.
  ''' </summary>
  Private m_TransactionDataSet As DataSet
  ''' <summary>
  ''' True shows only the bound contact's figures; False shows totals over the whole supplier or
  ''' customer list.
  ''' </summary>
  Private m_Individual As Boolean

#End Region

#Region "Properties"

  Public Property AppEngine() As appEngine
    Get
      Return m_AppEngine
    End Get
    Set(ByVal Value As appEngine)
      m_AppEngine = Value
    End Set
  End Property

  Public Property BusinessObject() As Object
    Get
      Return m_BusinessObject
    End Get
    Set(ByVal Value As Object)
      m_BusinessObject = Value
    End Set
  End Property

  Public Property Individual() As Boolean
    Get
      Return m_Individual
    End Get
    Set(ByVal Value As Boolean)
      m_Individual = Value
    End Set
  End Property

#End Region

#Region "Methods"

  ''' <summary>
  ''' The early return only skips binding while no DataSet has yet been built; styles run before
  ''' columns are set up.
  ''' </summary>
  Public Sub RefreshValues()
    'Refresh Grid
    createDataSet()
    If m_TransactionDataSet Is Nothing Then Return
    grdActivity.DataSource = m_TransactionDataSet
    setupGridStyles()
    setupGridColumns()
  End Sub

  Private Sub createDataSet()
    Dim balanceColumn As DataColumn
    Dim gapColumn As DataColumn
    Dim periodColumn As DataColumn
    Dim turnoverColumn As DataColumn
    Dim cust As New cCustomer
    Dim supp As New cSupplier
    Dim dtCustSuppCutOff As New DateTime

    Dim tableTransactions As New DataTable("tableTransactions")

    ' Exact type identity is compared, so a class derived from cCustomer or cSupplier fails this
    ' test and the control is hidden.
    If (m_BusinessObject.GetType() Is cust.GetType) Or (m_BusinessObject.GetType() Is supp.GetType) Then
      'Month
      Dim monthColumn As DataColumn
      'Transaction Cols
      monthColumn = New DataColumn("Month", GetType(System.String))
      ' Balance is typed Double, so the formatted strings written into it are converted back to
      ' numbers and the grid's "#0.00" format shows them.
      balanceColumn = New DataColumn("Balance", GetType(System.Double))
      ' Gap holds only empty strings and serves as a spacer between the balance and turnover
      ' halves of each row.
      gapColumn = New DataColumn("Gap", GetType(System.String))
      periodColumn = New DataColumn("Period", GetType(System.String))
      turnoverColumn = New DataColumn("Turnover", GetType(System.String))

      tableTransactions.Columns.Add(monthColumn)
      tableTransactions.Columns.Add(balanceColumn)
      tableTransactions.Columns.Add(gapColumn)
      tableTransactions.Columns.Add(periodColumn)
      tableTransactions.Columns.Add(turnoverColumn)
      'Create the dataset
      m_TransactionDataSet = New DataSet("mTransactionsDataSet")
      m_TransactionDataSet.Tables.Add(tableTransactions)
      'Populate Tables
      populateTables(tableTransactions)
    Else
      ' No table is built here, so m_TransactionDataSet still holds whatever an earlier refresh
      ' left in it.
      Me.Hide()
    End If
  End Sub 'createDatSet

  'Popoulate Table from Database
  Private Sub populateTables(ByVal tableTransactions As DataTable)
    Dim dRow As DataRow

    ' Reloads the business object before its turnover properties are read below.
    BusinessObject.Refresh()


    If m_Individual Then
      ' Aged balances come from AgedContactCollection as of the engine's run date, while turnover
      ' figures come from BusinessObject itself.
      Dim mList As New AgedContactCollection(AppEngine.RunDate, AppEngine.ConnectionBroker)
      ' The cast requires BusinessObject to be convertible to cContact; if no aged entry matches
      ' the ContactID, no rows are added and the grid is empty.
      Dim c As AgedContact = mList.GetContact(CType(BusinessObject, cContact).ContactID)
      If Not c Is Nothing Then

        '1. ThisMonth

        dRow = tableTransactions.NewRow

        dRow("Month") = "This Month"
        dRow("Balance") = FormatNumber(c.ThisMonth, 2)
        dRow("Gap") = ""
        dRow("Period") = "This Period"
        ' Each row pairs one aged-balance bucket with one turnover period, so the label in Period
        ' is independent of the label in Month.
        dRow("Turnover") = FormatNumber(BusinessObject.TOTM, 2).ToString

        tableTransactions.Rows.Add(dRow)

        '2. MonthOne

        dRow = tableTransactions.NewRow

        dRow("Month") = "1 Month"
        dRow("Balance") = FormatNumber(c.MonthOne, 2)
        dRow("Gap") = ""
        dRow("Period") = "This Year"
        dRow("Turnover") = FormatNumber(BusinessObject.TOYTD, 2).ToString

        tableTransactions.Rows.Add(dRow)

        '3. MonthTwo

        dRow = tableTransactions.NewRow

        dRow("Month") = "2 Months"
        dRow("Balance") = FormatNumber(c.MonthTwo, 2)
        dRow("Gap") = ""
        dRow("Period") = "Last Year"
        dRow("Turnover") = FormatNumber(BusinessObject.TOLY, 2).ToString

        tableTransactions.Rows.Add(dRow)

        '4. MonthThreePlus

        dRow = tableTransactions.NewRow

        dRow("Month") = "3+ Months"
        dRow("Balance") = FormatNumber(c.MonthThreePlus, 2)
        dRow("Gap") = ""
        dRow("Period") = ""
        ' The 3+ Months row has no matching turnover period, so Period and Turnover are left
        ' blank.
        dRow("Turnover") = ""

        tableTransactions.Rows.Add(dRow)

        '5. Current

        dRow = tableTransactions.NewRow

        dRow("Month") = "Total Balance"
        dRow("Balance") = FormatNumber(c.Current, 2)
        dRow("Gap") = ""
        dRow("Period") = "All Time"
        dRow("Turnover") = FormatNumber(BusinessObject.TOAT, 2).ToString

        tableTransactions.Rows.Add(dRow)

        '6. OverDue

        dRow = tableTransactions.NewRow

        dRow("Month") = "Overdue Balance"
        ' Overdue is everything older than this month, e.g. MonthOne 100, MonthTwo 50 and
        ' MonthThreePlus 25 give 175; the current month's balance is not included.
        dRow("Balance") = FormatNumber(c.MonthOne + c.MonthTwo + c.MonthThreePlus, 2)
        dRow("Gap") = ""
        dRow("Period") = ""
        dRow("Turnover") = ""

        tableTransactions.Rows.Add(dRow)

        '7. UnAllocated

        dRow = tableTransactions.NewRow

        dRow("Month") = "Unallocated"
        ' Only individual mode adds this seventh row; the totals branch stops after Overdue
        ' Balance, so it shows six rows.
        dRow("Balance") = FormatNumber(c.Unallocated, 2)
        dRow("Gap") = ""
        dRow("Period") = ""
        dRow("Turnover") = ""

        tableTransactions.Rows.Add(dRow)

      End If

    Else
      ' Both list types are created, but only the one matching BusinessObject's type is populated
      ' and summed.
      Dim mList As New cCustomerList()
      Dim mContact As New cCustomer()
      Dim mSupplier As New cSupplier()
      Dim mSupplierList As New cSupplierList
      ' Each accumulator starts at zero, so an empty list yields six rows of 0.00.
      Dim mThisMonth As Double = 0
      Dim mOne As Double = 0
      Dim mTwo As Double = 0
      Dim mMTP As Double = 0
      Dim mCurrent As Double = 0
      Dim mTP As Double = 0
      Dim mYTD As Double = 0
      Dim mLY As Double = 0
      Dim mAT As Double = 0

      If Not BusinessObject Is Nothing Then
        If BusinessObject.GetType() Is mSupplier.GetType() Then
          mSupplierList.Populate(AppEngine.ConnectionBroker)

          ' The loop reuses mSupplier, so the type test above must stay before it.
          For Each mSupplier In mSupplierList
            mThisMonth += mSupplier.BalTM
            mOne += mSupplier.BalM1
            mTwo += mSupplier.BalM2
            mMTP += mSupplier.BalM3
            mCurrent += mSupplier.BalNow

            mTP += mSupplier.ToTM
            mYTD += mSupplier.ToYTD
            mLY += mSupplier.ToLY
            mAT += mSupplier.ToAT
          Next

        Else
          ' Any business object that is not a cSupplier falls through to the customer list;
          ' createDataSet has already limited it to cCustomer or cSupplier.
          mList.Populate(AppEngine.ConnectionBroker)

          ' The customer loop reuses mContact as its iteration variable in the same way the
          ' supplier loop reuses mSupplier.
          For Each mContact In mList
            mThisMonth += mContact.balTM
            mOne += mContact.balM1
            mTwo += mContact.balM2
            mMTP += mContact.balM3
            mCurrent += mContact.balNow

            mTP += mContact.ToTM
            mYTD += mContact.ToYTD
            mLY += mContact.ToLY
            mAT += mContact.ToAT

          Next

        End If

        '1. ThisMonth

        dRow = tableTransactions.NewRow

        dRow("Month") = "This Month"
        dRow("Balance") = FormatNumber(mThisMonth, 2)
        dRow("Gap") = ""
        dRow("Period") = "This Period"
        dRow("Turnover") = FormatNumber(mTP, 2).ToString

        tableTransactions.Rows.Add(dRow)

        '2. MonthOne

        dRow = tableTransactions.NewRow

        dRow("Month") = "1 Month"
        dRow("Balance") = FormatNumber(mOne, 2)
        dRow("Gap") = ""
        dRow("Period") = "This Year"
        dRow("Turnover") = FormatNumber(mYTD, 2).ToString

        tableTransactions.Rows.Add(dRow)

        '3. MonthTwo

        dRow = tableTransactions.NewRow

        dRow("Month") = "2 Months"
        dRow("Balance") = FormatNumber(mTwo, 2)
        dRow("Gap") = ""
        dRow("Period") = "Last Year"
        dRow("Turnover") = FormatNumber(mLY, 2).ToString

        tableTransactions.Rows.Add(dRow)

        '4. MonthThreePlus

        dRow = tableTransactions.NewRow

        dRow("Month") = "3+ Months"
        dRow("Balance") = FormatNumber(mMTP, 2)
        dRow("Gap") = ""
        dRow("Period") = ""
        dRow("Turnover") = ""

        tableTransactions.Rows.Add(dRow)

        '5. Current

        dRow = tableTransactions.NewRow

        dRow("Month") = "Total Balance"
        dRow("Balance") = FormatNumber(mCurrent, 2)
        dRow("Gap") = ""
        dRow("Period") = "All Time"
        dRow("Turnover") = FormatNumber(mAT, 2).ToString

        tableTransactions.Rows.Add(dRow)

        '6. OverDue
        dRow = tableTransactions.NewRow

        dRow("Month") = "Overdue Balance"
        ' Sums the same three older buckets as the individual Overdue row, here over all listed
        ' contacts.
        dRow("Balance") = FormatNumber(mOne + mTwo + mMTP, 2)
        dRow("Gap") = ""
        dRow("Period") = ""
        dRow("Turnover") = ""

        tableTransactions.Rows.Add(dRow)
      End If

    End If

  End Sub

  Private Sub setupGridColumns()
    Dim bandData As Infragistics.Win.UltraWinGrid.UltraGridBand

    ' The bound DataSet has one table, so band 0 is the only band; columns are looked up by the
    ' DataColumn names given in createDataSet, and renaming one there requires the same change
    ' here.
    bandData = grdActivity.DisplayLayout.Bands(0)
    bandData.Layout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False

    bandData.Columns.Item("Month").Width = 75
    ' Month, Gap and Period get blank headers, while Balance and Turnover keep their column names
    ' as captions.
    bandData.Columns.Item("Month").Header.Caption = ""
    bandData.Columns.Item("Month").Header.VisiblePosition = 0

    bandData.Columns.Item("Balance").Width = 75
    ' This numeric format applies to the Double Balance column; Turnover is a string column, so
    ' only its alignment is set.
    bandData.Columns.Item("Balance").Format = "#0.00"
    bandData.Columns.Item("Balance").Header.VisiblePosition = 1
    bandData.Columns.Item("Balance").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right

    bandData.Columns.Item("Gap").Width = 75
    bandData.Columns.Item("Gap").Header.Caption = ""
    bandData.Columns.Item("Gap").Header.VisiblePosition = 2

    bandData.Columns.Item("Period").Width = 75
    bandData.Columns.Item("Period").Header.Caption = ""
    bandData.Columns.Item("Period").Header.VisiblePosition = 3

    bandData.Columns.Item("Turnover").Width = 75
    bandData.Columns.Item("Turnover").Header.VisiblePosition = 4
    bandData.Columns.Item("Turnover").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right

    bandData = Nothing
  End Sub

  Private Sub setupGridStyles()
    ' Removes previously registered appearances before the layout is restyled on each refresh.
    If grdActivity.DisplayLayout.Appearances.Count > 0 Then
      grdActivity.DisplayLayout.Appearances.Clear()
    End If

    ' BeginUpdate and EndUpdate suspend painting while border and background colours change.
    grdActivity.BeginUpdate()

    grdActivity.DisplayLayout.Override.CellAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
    grdActivity.DisplayLayout.Override.RowAppearance.BorderColor = System.Drawing.SystemColors.ControlLight

    grdActivity.DisplayLayout.Appearance.BackColor = System.Drawing.SystemColors.Window
    grdActivity.EndUpdate()
    grdActivity.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
    grdActivity.DisplayLayout.AutoFitColumns = True
    ' A click selects the whole row instead of entering a cell.
    grdActivity.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect

  End Sub

#End Region

#Region " Event Handlers "

  ''' <summary>
  ''' Applies the shared grid style once the control loads; setupGridStyles later adjusts borders,
  ''' background and row selectors on each refresh.
  ''' </summary>
  Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
    MyBase.OnLoad(e)
    'Set Styles
    BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(Me.grdActivity)
  End Sub

#End Region

End Class
