Imports BRAROZO.SME.Financials.Win.Base
Imports BRAROZO.SME.Financials.BusinessLogic
Imports System.Exception
Imports BRAROZO.SME.Financials.CustomExceptions
Imports BRAROZO.SME
Imports BRAROZO.SME.Financials.Win
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.Win.Tools

''' <summary>
''' User control that picks a customer or supplier by code, shows its name beside the combo, and
''' raises ContactSelected or ClearContact for the host form.
''' </summary>
Public Class ContactAccounts
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Shared notification object. SelectAccount fires through it as well as through this control's
    ''' own ContactSelected event.
    ''' </summary>
    Public WithEvents m_Events As BRAROZO.SME.Financials.Win.Events.Events

    Public Event ClearContact()
    Public Event ContactSelected()

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        m_Events = New BRAROZO.SME.Financials.Win.Events.Events
    End Sub

    Private m_ContactType As enumContactType

    Private m_sContactCode As String '  Code of the customer/Supplier chosen by the user

    Private m_nContactID As Integer
    Private m_ConnectionString As String = ""
    Private m_bItemSelected As Boolean
    Private m_bInvalidCode As Boolean

    Private m_AppEngine As appEngine ' Stores contact_master in the BusinessLogic module

    Private isClearButtonClicked As Boolean = False

    ' True if control is being used from receipts and payments form.
    Private m_bIsCalledFromReceiptsAndPayments As Boolean = False

    Public Enum enumContactType
        Customers
        Suppliers
    End Enum

    Public Property IsCalledFromReceiptsAndPayments() As Boolean
        Get
            Return m_bIsCalledFromReceiptsAndPayments
        End Get
        Set(ByVal Value As Boolean)
            m_bIsCalledFromReceiptsAndPayments = Value
        End Set
    End Property
    Public Property AppEngine() As appEngine
        Get
            Return m_AppEngine
        End Get
        Set(ByVal Value As appEngine)
            m_AppEngine = Value
            ' ContactType must be set before AppEngine, because the list is chosen here only once.
            ' Left unset, it defaults to Customers.
            If ContactType = enumContactType.Customers Then
                UltraCombo1.DataSource = AppEngine.CustomerMasterList
            Else
                UltraCombo1.DataSource = AppEngine.SupplierMasterList
            End If

        End Set
    End Property

    Public Property ConnectionString() As String
        Get
            Return m_ConnectionString
        End Get
        Set(ByVal Value As String)
            m_ConnectionString = Value
            If m_ConnectionString = "" Then Exit Property

        End Set
    End Property

    Public Property InvalidCode() As Boolean
        Get
            Return m_bInvalidCode
        End Get
        Set(ByVal Value As Boolean)
            m_bInvalidCode = Value
        End Set
    End Property

    Public Property ContactType() As enumContactType
        Get
            Return m_ContactType
        End Get
        Set(ByVal Value As enumContactType)
            m_ContactType = Value
        End Set
    End Property

    Private Sub ContactAccounts_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub


    ''' <summary>
    ''' Setting ContactCode to "" also clears the combo text. ContactID is left as it is.
    ''' </summary>
    Public Sub Clear()


        UltraCombo1.Text = ""
        lblName.Text = ""
        ContactCode = ""

        ' In receipts and payments mode, this makes the next Validating empty the combo, so
        ' validation takes the clear branch.
        If IsCalledFromReceiptsAndPayments = True Then
            isClearButtonClicked = True
        End If

    End Sub


    Private Sub UltraCombo1_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles UltraCombo1.InitializeLayout

        Dim i As Integer
        Dim sColumnName As String

        With DirectCast(sender, Infragistics.Win.UltraWinGrid.UltraCombo)

            .DisplayMember = "CODE"
            .ValueMember = "CODE"
            With .DisplayLayout.Bands(0)
                ' Only CODE and NAME stay visible; the comparison ignores case. The list must have
                ' both columns, or the width lines below fail.
                For i = 0 To .Columns.Count - 1
                    sColumnName = .Layout.Bands(0).Columns(i).Key.ToUpper
                    If sColumnName = "CODE" OrElse sColumnName = "NAME" Then
                        .Columns(i).Hidden = False
                    Else
                        .Columns(i).Hidden = True
                    End If
                Next

                .Columns("CODE").Width = 100
                .Columns("NAME").Width = 300

                .Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText

                .Override.CellAppearance.BorderColor = SystemColors.Window
                .Override.RowAppearance.BorderColor = SystemColors.Window
                .Override.CellSpacing = 0

                'Set the sort order
                .SortedColumns.Add("CODE", False)

                .ColHeadersVisible = False
            End With

            .DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDown
            UltraCombo1.DropDownWidth = -1

        End With

    End Sub

    Public Property ContactCode() As String
        Get
            Return m_sContactCode
        End Get
        Set(ByVal Value As String)
            m_sContactCode = Value
            UltraCombo1.Text = Value

        End Set
    End Property

    Public Property ContactID() As Integer
        Get
            Return m_nContactID
        End Get
        Set(ByVal value As Integer)
            m_nContactID = value
        End Set
    End Property
    Private Sub UltraCombo1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraCombo1.Click


    End Sub

    Private Sub UltraCombo1_AfterCloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraCombo1.AfterCloseUp

        ' Tells Validated that this selection has already been handled, so SelectAccount and its
        ' events run once, not twice.
        m_bItemSelected = True

        SelectAccount(sender)
        SetDisplayMember("CODE")
    End Sub


    Private Sub SelectAccount(ByVal sender As Object)

        Dim uc As Infragistics.Win.UltraWinGrid.UltraCombo = DirectCast(sender, Infragistics.Win.UltraWinGrid.UltraCombo)

        ' If no row is selected, nothing changes and no event is raised.
        If uc.SelectedRow Is Nothing Then Exit Sub

        'Set display and value members - these can throw exceptions if not set before 
        'setting the ContactCode and ContactID properties.
        SetDisplayMember("CODE")

        If ContactType = enumContactType.Customers Then

            ' The row's ListIndex is read straight from the bound list. The cast needs DataSource
            ' to be a cCustomerList, so changing ContactType after AppEngine was set makes this
            ' cast fail.
            ContactCode = CType(CType(UltraCombo1.DataSource, cCustomerList).Item(uc.SelectedRow.ListIndex), cContact).Code
            ContactID = CType(CType(UltraCombo1.DataSource, cCustomerList).Item(uc.SelectedRow.ListIndex), cContact).ContactID
            lblName.Text = CType(CType(UltraCombo1.DataSource, cCustomerList).Item(uc.SelectedRow.ListIndex), cContact).Name

        Else

            ContactCode = CType(CType(UltraCombo1.DataSource, cSupplierList).Item(uc.SelectedRow.ListIndex), cContact).Code
            ContactID = CType(CType(UltraCombo1.DataSource, cSupplierList).Item(uc.SelectedRow.ListIndex), cContact).ContactID
            lblName.Text = CType(CType(UltraCombo1.DataSource, cSupplierList).Item(uc.SelectedRow.ListIndex), cContact).Name

        End If

        'Performing explicit levels of errors catching for populating sub controls
        'and also exposing the AccountCode and AccountID properties for subscriber
        'event handlers at the base form.  i.e. the control will blindly raise the
        'contact_account_selected event and the subscriber will do the processing of the 
        'code to id changes, thus separating the processing & presentation code. 
        m_Events.FireContactAccountSelectedEvent(Me)
        ' The shared Events notification fires first, then the control's own event. Both fire
        ' after Code, ID and name are set.
        RaiseEvent ContactSelected()

    End Sub


    Private Sub UltraCombo1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraCombo1.Validated

        ' Skips one selection right after a drop-down close-up, then resets the flag for the next
        ' edit.
        If m_bItemSelected = False Then
            SelectAccount(sender)
        Else
            m_bItemSelected = False
        End If

    End Sub

    Private Sub UltraCombo1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraCombo1.Leave

        SetDisplayMember("CODE")
    End Sub

    Private Sub UltraCombo1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles UltraCombo1.Validating


        ' Runs before the length test, so a pending clear always goes to the clear branch,
        ' whatever text is in the box.
        If isClearButtonClicked Then
            UltraCombo1.Text = String.Empty
        End If

        ' Text that is only spaces counts as empty and clears the contact.
        If UltraCombo1.Text.Trim().Length > 0 Then

            If ContactType = enumContactType.Customers Then

                Dim cCustomers As New cCustomerList

                'If the user has selected from a drop down box it always comes back in the format
                'value  - description, therefore the following code is to ensure that the text in the
                'box is parsed before the customers are populated.This is because Populate uses a LIKE 'SelectedRow.ListIndex.Code'
                'query for matching based on first few characters of what is typed in.
                SetDisplayMember("CODE")
                ' Populate runs only when a row is selected. Typed text that matches no row leaves
                ' the list empty and is reported as invalid.
                If Not UltraCombo1.SelectedRow Is Nothing Then
                    Dim sCustomerCode As String

                    sCustomerCode = UltraCombo1.SelectedRow.Cells("CODE").Text.Trim()
                    cCustomers.Populate(m_ConnectionString, sCustomerCode)
                End If

                'If no rows are returned then this is not a valid customer code
                If cCustomers.Count = 0 Then

                    InvalidCode = True
                    MessageBox.Show("This is not a valid Customer Code", "Invalid Customer Code", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ' e.Cancel is never set. The box is emptied and focus is called back instead
                    ' of blocking the move.
                    UltraCombo1.ResetText()
                    UltraCombo1.Focus()

                Else
                    InvalidCode = False
                End If

            Else

                Dim cSuppliers As New cSupplierList

                'If the user has selected from a drop down box it always comes back in the format
                'value  - description, therefore the following code is to ensure that the text in the
                'box is parsed before the customers are populated.This is because Populate uses a LIKE 'SelectedRow.ListIndex.Code'
                'query for matching based on first few characters of what is typed in.
                SetDisplayMember("CODE")
                If Not UltraCombo1.SelectedRow Is Nothing Then

                    Dim sSupplierCode As String
                    sSupplierCode = UltraCombo1.SelectedRow.Cells("CODE").Text.Trim()
                    cSuppliers.Populate(m_ConnectionString, sSupplierCode)

                End If

                'If no rows are returned then this is not a valid supplier code
                If cSuppliers.Count = 0 Then

                    ' The supplier branch raises ClearContact before the text is reset, so the
                    ' host drops the earlier supplier.
                    InvalidCode = True
                    MessageBox.Show("This is not a valid Supplier Code", "Invalid Supplier Code", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    RaiseEvent ClearContact()
                    UltraCombo1.ResetText()
                    UltraCombo1.Focus()
                Else
                    InvalidCode = False
                End If

            End If
        Else
            ' If text is clear
            Clear()
            RaiseEvent ClearContact()
        End If
        ' Always reset, so a clear affects only the one validation that follows it.
        isClearButtonClicked = False
    End Sub


    'Sets the display member for the Contact (Customer/Supplier) combo to the specified column value.
    'Client code using this control needs to call this method to set the display member before
    'populating ContactCode or ContactID properties
    Private Sub SetDisplayMember(ByVal columnKey As String)

        If columnKey = "CODE" Then
            UltraCombo1.DisplayMember = "CODE"
            UltraCombo1.DisplayLayout.Bands(0).Columns("CODE").SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
            UltraCombo1.DisplayLayout.Bands(0).Columns("NAME").SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.None
        Else
            UltraCombo1.DisplayMember = "NAME"
            UltraCombo1.DisplayLayout.Bands(0).Columns("NAME").SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
            UltraCombo1.DisplayLayout.Bands(0).Columns("CODE").SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.None
        End If
    End Sub


    ''' <summary>
    ''' Columns are sized to the rows currently visible, just before the list opens. The display
    ''' then goes back to the code.
    ''' </summary>
    Private Sub UltraCombo1_BeforeDropDown(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles UltraCombo1.BeforeDropDown
        'Set adjust the column widths to fit the grid
        UltraCombo1.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns("CODE").PerformAutoResize(Infragistics.Win.UltraWinGrid.PerformAutoSizeType.VisibleRows)
        UltraCombo1.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns("NAME").PerformAutoResize(Infragistics.Win.UltraWinGrid.PerformAutoSizeType.VisibleRows)
        'Set the Display Member to the Contact Code
        SetDisplayMember("CODE")
    End Sub

    Private Sub UltraCombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UltraCombo1.KeyDown
        ' F8 switches the display between code and name. Leave, drop-down and close-up all switch
        ' it back to CODE, so name display lasts only while typing in the box.
        If e.KeyCode = Keys.F8 Then
            If UltraCombo1.DisplayMember = "CODE" Then
                Call SetDisplayMember("NAME")
            Else
                Call SetDisplayMember("CODE")
            End If
        End If
    End Sub

End Class
