' A combo control lists the stock bins held by the financial engine and checks what the user types
' against them. Assigning the engine stores its connection string and fills cmbBin from a
' cBinList. Only the description column is shown, and it serves as both the value and the display
' text. Each text change raises the shared bin-selected event. On leaving the control, non-empty
' text is looked up through the engine, so the engine must be assigned before the user can leave
' the combo.
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Public Class BinCombo
    ''' <summary>
    ''' Shared, so every instance of this control raises its events through the same object.
    ''' </summary>
    Public Shared WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events

    Friend Const KEY_BINLIST_DESC As String = "DESCRIPTION"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private connectionString As String
    Private appBookkeeping As BRAROZO.SME.Financials.BusinessLogic.appEngine
    '---Assign the Financial application object
    Public Property setAppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine
        Get
            Return appBookkeeping
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
            appBookkeeping = Value

            ' Assigning Nothing keeps the previous connection string and the list already loaded.
            If Not appBookkeeping Is Nothing Then
                connectionString = appBookkeeping.ConnectionBroker
                ConfigureBinCombo()
            End If
        End Set
    End Property

    Private Sub ConfigureBinCombo()
        Dim BinMap As New cBinList

        If Not connectionString Is Nothing Then
            BinMap.Populate(connectionString)
            cmbBin.DataSource = BinMap

            cmbBin.DropDownWidth = -1

            Dim col_index As Integer
            With cmbBin.DisplayLayout
                ' Column keys are upper-cased before matching, so a "Description" key is kept
                ' visible and limited to 50 characters, and every other column is hidden.
                For col_index = 0 To .Bands(0).Columns.Count - 1
                    Select Case UCase(.Bands(0).Columns(col_index).Key)

                        Case KEY_BINLIST_DESC
                            .Bands(0).Columns(col_index).FieldLen = 50

                        Case Else
                            .Bands(0).Columns(col_index).Hidden = True
                    End Select
                Next
            End With

            ' With no columns bound, setting the members and reading the description column by key
            ' would have nothing to refer to, so this block is skipped.
            If cmbBin.DisplayLayout.Bands(0).Columns.Count > 0 Then
                Dim curLayout As UltraGridLayout

                ' Text then holds a bin description, and that is the string the Leave handler
                ' looks up.
                cmbBin.ValueMember = KEY_BINLIST_DESC
                cmbBin.DisplayMember = KEY_BINLIST_DESC

                curLayout = cmbBin.DisplayLayout

                'Assign its correct position
                curLayout.Bands(0).Columns(KEY_BINLIST_DESC).Header.VisiblePosition = 0

                With curLayout.Override
                    .CellSpacing = 0
                    .CellPadding = 0
                    .BorderStyleCell = UIElementBorderStyle.None
                    .BorderStyleRow = UIElementBorderStyle.None
                End With
            End If

        End If

    End Sub

    Private Sub cmbBin_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBin.TextChanged
        ' Runs on every keystroke, and also when the Leave handler resets the text.
        m_Events.FireStockBinSelectedEvent()
    End Sub

    Private Sub cmbBin_InitializeLayout(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles cmbBin.InitializeLayout

        cmbBin.DisplayLayout.Override.CellAppearance.BorderColor = Color.FromKnownColor(KnownColor.ControlLight)
        cmbBin.DisplayLayout.Override.RowAppearance.BorderColor = Color.FromKnownColor(KnownColor.ControlLight)
        cmbBin.DisplayLayout.Appearance.BackColor = Color.FromKnownColor(KnownColor.Window)

    End Sub

    Private Sub cmbBin_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBin.Leave
        If cmbBin.Text.Trim.Length > 0 Then
            ' The new cBin is replaced by GetBin's result at once, so only a Nothing return marks
            ' the name as invalid.
            Dim MyBin As New cBin(connectionString)
            MyBin = appBookkeeping.GetBin(cmbBin.Text.Trim)
            If MyBin Is Nothing Then
                MessageBox.Show("This is not a valid Bin Name", "Invalid Bin Name", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                cmbBin.ResetText()
            End If
        End If
    End Sub

    Private Sub cmbBin_BeforeDropDown(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmbBin.BeforeDropDown
        ' Resizes the description column to its widest visible row just before the list opens.
        cmbBin.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns(KEY_BINLIST_DESC).PerformAutoResize(PerformAutoSizeType.VisibleRows)
    End Sub

End Class
