
''' <summary>
''' A user control that wraps an UltraCombo so the user can pick a nominal code from one mixed list
''' of bank accounts and nominal accounts. Setting ConnectionString loads bank accounts, filtered by
''' ContactID when it is non-zero, and then nominal accounts into one ArrayList bound to the combo;
''' InitializeRow fills each row's Code and Name cells according to the row object's runtime type. A
''' selection can be made on close-up, on validation or on Tab, and each path goes through
''' SelectAccount, which stores the code and ID, shows the description in the label and raises the
''' shared selected event. A flag set on close-up stops the next Validated or Tab from selecting a
''' second time, and ContactID must be set before ConnectionString for the filter to apply.
''' </summary>
Public Class BankAccountDropDown

    Private m_sConnectString As String
    Private m_cBankAccList As cBankAccountList
    Private m_sNominalCode As String
    Private m_nNominalID As Integer

    ''' <summary>
    ''' Set by AfterCloseUp and reset by the next Validated or Tab, so one pick from the list runs
    ''' SelectAccount only once.
    ''' </summary>
    Private m_bItemSelected As Boolean
    ''' <summary>
    ''' True after a row is selected and false after typed text matched no row; KeyDown reads it to
    ''' throw away invalid text on Tab.
    ''' </summary>
    Private m_bAccFound As Boolean
    ''' <summary>
    ''' Holds cBankAccount and cNominalAccount objects side by side, so a row's ListIndex indexes
    ''' straight into this list whatever its type.
    ''' </summary>
    Private m_Array As New ArrayList

    Private Const KEY_NomCode As String = "NOMINALCODE"
    Private Const KEY_Name As String = "NAME"

    Private m_nContactID As Integer


    ''' <summary>
    ''' Shared, so a selection in any instance fires on the same Events object and every listener
    ''' hears all of them.
    ''' </summary>
    Public Shared WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events


    Public Property ContactID() As Integer
        Get
            Return m_nContactID
        End Get
        Set(ByVal Value As Integer)
            m_nContactID = Value
        End Set
    End Property

    Public Property ConnectionString() As String
        Get
            Return m_sConnectString
        End Get
        Set(ByVal Value As String)
            m_sConnectString = Value

            ' An empty string keeps whatever list was bound before; ContactID is read here, so
            ' changing it later has no effect until this property is set again.
            If m_sConnectString <> "" Then
                If m_nContactID <> 0 Then
                    m_cBankAccList = New cBankAccountList
                    m_cBankAccList.Populate(Value, m_nContactID)
                Else
                    m_cBankAccList = New cBankAccountList
                    m_cBankAccList.Populate(Value)
                End If

                Dim nominalList As New BRAROZO.SME.Codes.cNominalList
                Dim i As Integer = 0

                ' Cleared first so setting the property twice does not duplicate entries; with 2
                ' bank accounts and 5 nominal accounts, indices 0-1 are bank accounts and 2-6 are
                ' nominal accounts.
                m_Array.Clear()
                While i < m_cBankAccList.Count
                    m_Array.Add(m_cBankAccList.Item(i))
                    i += 1
                End While

                nominalList.Populate(m_sConnectString, "F", "E", False)
                i = 0
                While i < nominalList.Count
                    m_Array.Add(nominalList.Item(i))
                    i += 1
                End While

                ' Binding the list makes the grid lay out its columns and initialise each row,
                ' which calls the two handlers below.
                UltraCombo1.DataSource = m_Array

            End If
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Control Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' The setter also writes the combo text, so SelectAccount's assignment updates what the user
    ''' sees.
    ''' </summary>
    Public Property NominalCode() As String
        Get
            Return m_sNominalCode
        End Get
        Set(ByVal Value As String)
            m_sNominalCode = Value
            UltraCombo1.Text = Value
        End Set
    End Property

    Public Property NominalID() As Integer
        Get
            Return m_nNominalID
        End Get
        Set(ByVal Value As Integer)
            m_nNominalID = Value
        End Set
    End Property

    ''' <summary>
    ''' Blanks only the visible text and label; NominalCode and NominalID keep their last values.
    ''' </summary>
    Public Sub Clear()
        UltraCombo1.Text = ""
        lblName.Text = ""
    End Sub

    Private Sub UltraCombo1_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles UltraCombo1.InitializeLayout
        ' Both display and value use the code column; a DropDownWidth of -1 lets the drop-down
        ' size itself to its columns.
        UltraCombo1.DisplayMember = KEY_NomCode
        UltraCombo1.ValueMember = KEY_NomCode
        UltraCombo1.DropDownWidth = -1

        'SetupColumns and materialise the ones we want 
        Dim index As Integer
        Dim sKey As String
        With UltraCombo1.DisplayLayout.Bands(0)

            ' Every bound property becomes a column; all except the code and name keys are hidden,
            ' compared in upper case.
            For index = 0 To .Columns.Count - 1
                sKey = .Columns(index).Key.ToUpper
                If sKey = KEY_NomCode OrElse sKey = KEY_Name Then
                    .Columns(index).Hidden = False
                Else
                    .Columns(index).Hidden = True
                End If
            Next

            ' These unbound columns carry the keys the rest of the control looks up, and
            ' InitializeRow fills them.
            .Columns.Add(KEY_NomCode, "Code")
            .Columns.Add(KEY_Name, "Name")

            .Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            .Override.CellAppearance.BorderColor = SystemColors.Window
            .Override.RowAppearance.BorderColor = SystemColors.Window
            .Override.CellSpacing = 0

            ' False means ascending, so rows are listed by code.
            .SortedColumns.Add(KEY_NomCode, False)
            .ColHeadersVisible = False

        End With

    End Sub

    ''' <summary>
    ''' Compares runtime types against throwaway instances; a bank account shows its linked nominal
    ''' account's code and description, and a row of any other type keeps empty cells.
    ''' </summary>
    Private Sub UltraCombo1_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles UltraCombo1.InitializeRow

        Dim cmb As Infragistics.Win.UltraWinGrid.UltraCombo = CType(sender, Infragistics.Win.UltraWinGrid.UltraCombo)
        Dim bankAcc As New cBankAccount(m_sConnectString)
        Dim nomAcc As New BRAROZO.SME.Codes.cNominalAccount(m_sConnectString)
        Dim propValue As String

        If e.Row.ListObject.GetType Is bankAcc.GetType Then

            propValue = CType(CType(cmb.DataSource, ArrayList).Item(e.Row.ListIndex), cBankAccount).NominalAccount.AnalysisCode
            e.Row.Cells.Item(KEY_NomCode).Value = propValue

            propValue = CType(CType(cmb.DataSource, ArrayList).Item(e.Row.ListIndex), cBankAccount).NominalAccount.Description
            e.Row.Cells.Item(KEY_Name).Value = propValue
        End If

        If e.Row.ListObject.GetType Is nomAcc.GetType Then

            propValue = CType(CType(cmb.DataSource, ArrayList).Item(e.Row.ListIndex), BRAROZO.SME.Codes.cNominalAccount).AnalysisCode
            e.Row.Cells.Item(KEY_NomCode).Value = propValue

            propValue = CType(CType(cmb.DataSource, ArrayList).Item(e.Row.ListIndex), BRAROZO.SME.Codes.cNominalAccount).Description
            e.Row.Cells.Item(KEY_Name).Value = propValue
        End If
    End Sub

    ''' <summary>
    ''' With a selected row, copies its values out; with no row but non-blank text, warns and marks
    ''' the account not found; blank text with no row changes nothing.
    ''' </summary>
    Private Sub SelectAccount(ByVal sender As Object)

        Dim cmb As Infragistics.Win.UltraWinGrid.UltraCombo = CType(sender, Infragistics.Win.UltraWinGrid.UltraCombo)

        If Not cmb.SelectedRow Is Nothing Then

            ' Code display is restored before NominalCode is written, so the combo shows the code
            ' rather than the name.
            SetDisplayMember(KEY_NomCode)

            Dim bankAcct As New cBankAccount(m_sConnectString)
            Dim nomAcc As New BRAROZO.SME.Codes.cNominalAccount(m_sConnectString)
            Dim selectedObject As Object = cmb.SelectedRow.ListObject

            If selectedObject.GetType Is bankAcct.GetType Then
                Me.NominalCode = CType(CType(UltraCombo1.DataSource, ArrayList).Item(cmb.SelectedRow.ListIndex), cBankAccount).NominalAccount.AnalysisCode
                Me.NominalID = CType(CType(UltraCombo1.DataSource, ArrayList).Item(cmb.SelectedRow.ListIndex), cBankAccount).NominalAccount.AccountID
                lblName.Text = CType(CType(UltraCombo1.DataSource, ArrayList).Item(cmb.SelectedRow.ListIndex), cBankAccount).NominalAccount.Description
            End If

            If selectedObject.GetType Is nomAcc.GetType Then
                Me.NominalCode = CType(CType(UltraCombo1.DataSource, ArrayList).Item(cmb.SelectedRow.ListIndex), BRAROZO.SME.Codes.cNominalAccount).AnalysisCode
                Me.NominalID = CType(CType(UltraCombo1.DataSource, ArrayList).Item(cmb.SelectedRow.ListIndex), BRAROZO.SME.Codes.cNominalAccount).AccountID
                lblName.Text = CType(CType(UltraCombo1.DataSource, ArrayList).Item(cmb.SelectedRow.ListIndex), BRAROZO.SME.Codes.cNominalAccount).Description
            End If


            ' Fires for bank accounts and nominal accounts alike.
            m_bAccFound = True
            BankAccountDropDown.m_Events.FireBankAccountSelectedEvent()

        Else

            If cmb.Text.Trim.Length > 0 Then
                'find the text as well so set bAccFound to false
                m_bAccFound = False

                MessageBox.Show("This is not a valid Bank Account.", "Invalid Code", MessageBoxButtons.OK, MessageBoxIcon.Warning)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Skips selection when a close-up has already done it, consuming the flag.
    ''' </summary>
    Private Sub UltraCombo1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraCombo1.Validated
        If m_bItemSelected = False Then
            SelectAccount(sender)
        Else
            'Reset and dont do anything...
            m_bItemSelected = False
        End If
    End Sub

    ''' <summary>
    ''' The flag is raised before selecting so the Validated or Tab that follows does not repeat the
    ''' selection and its event.
    ''' </summary>
    Private Sub UltraCombo1_AfterCloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraCombo1.AfterCloseUp
        m_bItemSelected = True
        SelectAccount(sender)
        SetDisplayMember(KEY_NomCode)
    End Sub

    Private Sub UltraCombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UltraCombo1.KeyDown
        If e.KeyValue = Keys.Tab Then
            If m_bItemSelected = False Then
                SelectAccount(sender)
            Else
                'Reset and dont do anything
                m_bItemSelected = False
            End If
            ' Text left unmatched after Tab marks the key handled and is wiped from the combo.
            If m_bAccFound = False AndAlso UltraCombo1.Text.Trim.Length > 0 Then
                e.Handled = True
                UltraCombo1.ResetText()
            End If
        ElseIf e.KeyValue = Keys.F8 Then
            If Me.UltraCombo1.DisplayMember = KEY_NomCode Then
                SetDisplayMember(KEY_Name)
            Else
                SetDisplayMember(KEY_NomCode)
            End If
        End If
    End Sub

    Private Sub UltraCombo1_BeforeDropDown(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles UltraCombo1.BeforeDropDown
        ' Sizes both columns to the rows in view, then goes back to code display so the list
        ' always opens on codes.
        UltraCombo1.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns(KEY_NomCode).PerformAutoResize(Infragistics.Win.UltraWinGrid.PerformAutoSizeType.VisibleRows)
        UltraCombo1.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns(KEY_Name).PerformAutoResize(Infragistics.Win.UltraWinGrid.PerformAutoSizeType.VisibleRows)
        SetDisplayMember(KEY_NomCode)
    End Sub

    ''' <summary>
    ''' Any key other than the code key selects name display; the chosen column gets the ascending
    ''' indicator and the other one is cleared.
    ''' </summary>
    Private Sub SetDisplayMember(ByVal columnKey As String)
        If columnKey = KEY_NomCode Then
            Me.UltraCombo1.DisplayMember = KEY_NomCode
            UltraCombo1.DisplayLayout.Bands(0).Columns(KEY_NomCode).SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
            UltraCombo1.DisplayLayout.Bands(0).Columns(KEY_Name).SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.None
        Else
            Me.UltraCombo1.DisplayMember = KEY_Name
            UltraCombo1.DisplayLayout.Bands(0).Columns(KEY_Name).SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
            UltraCombo1.DisplayLayout.Bands(0).Columns(KEY_NomCode).SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.None
        End If
    End Sub

End Class
