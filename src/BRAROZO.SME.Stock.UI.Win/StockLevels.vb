''' <summary>
''' Provides a user control for the user to view information on the stock levels.
''' </summary>
Public Class StockLevels

    ''' <summary>
    ''' Shared, so every StockLevels instance raises its change notifications through this one
    ''' Events object. WithEvents lets this class handle that object's events.
    ''' </summary>
    Public Shared WithEvents m_Events As New Financials.Win.Events.Events

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " Member Variables "
    ' local variable(s) to hold property value(s)
    Private mStockLevelBObject As Object
    ''' <summary>
    ''' Holds the quantity decimal places. The setter pushes this value to the five quantity boxes,
    ''' and QtyFormat reads it whenever LoadStockLevels formats values.
    ''' </summary>
    Private dpQty As Integer
    ''' <summary>
    ''' Set on a key press in the matching box and cleared by LoadStockLevels. The matching Validate
    ''' function also clears it once its check passes or the user declines to edit. While it is
    ''' False, that check is skipped and returns True.
    ''' </summary>
    Private minLevelValidate As Boolean
    Private maxLevelValidate As Boolean
    Private reorderLevelValidate As Boolean
#End Region ' Member Variables

#Region " Properties "
    ''' <summary>
    ''' Sets the stock level business object.
    ''' </summary>
    ''' <value>the stock level business object</value>
    Public Property setStockLevelBO() As Object
        Get
            Return mStockLevelBObject
        End Get
        Set(ByVal value As Object)
            mStockLevelBObject = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the decimal place for all text boxes which hold quantities.
    ''' </summary>
    ''' <value>value of the decimal place for quantities</value>
    Public Property setDPQuantity() As Integer
        Get
            Return dpQty
        End Get
        Set(ByVal value As Integer)
            dpQty = value
            'set decimal place to quantities
            Me.txtLeadTime.DecimalPlaces = dpQty
            Me.txtReorderLevel.DecimalPlaces = dpQty
            Me.txtMinLevel.DecimalPlaces = dpQty
            Me.txtMaxLevel.DecimalPlaces = dpQty
            Me.txtCurrentLevel.DecimalPlaces = dpQty
        End Set
    End Property
#End Region ' Properties

#Region "Event Handlers"

    Private Sub txtLeadTime_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLeadTime.TextChanged
        ' The guard means no change events are raised until a business object has been assigned
        ' through setStockLevelBO.
        If mStockLevelBObject IsNot Nothing Then
            m_Events.FireStockLeadTimeChangeEvent()
            m_Events.FireChangeMadeEvent()
        End If
    End Sub

    Private Sub txtReorderLevel_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtReorderLevel.TextChanged
        If mStockLevelBObject IsNot Nothing Then
            m_Events.FireStockReorderLevelChangeEvent()
            m_Events.FireChangeMadeEvent()
        End If
    End Sub

    Private Sub txtMinLevel_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinLevel.TextChanged
        If mStockLevelBObject IsNot Nothing Then
            m_Events.FireStockMinLevelChangeEvent()
            m_Events.FireChangeMadeEvent()
        End If
    End Sub

    Private Sub txtMinLevel_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMinLevel.KeyPress
        ' A key press marks the minimum as user-edited, so the reorder-versus-minimum check runs
        ' on Leave and in validateLevels.
        minLevelValidate = True
    End Sub

    Private Sub txtMinLevel_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinLevel.Leave
        ValidateMinLevel()
    End Sub

    Private Sub txtMaxLevel_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxLevel.TextChanged
        If mStockLevelBObject IsNot Nothing Then
            m_Events.FireStockMaxLevelChangeEvent()
            m_Events.FireChangeMadeEvent()
        End If
    End Sub

    Private Sub txtMaxLevel_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxLevel.Leave
        ValidateMaxLevel()
    End Sub

    Private Sub txtMaxLevel_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMaxLevel.KeyPress
        ' A key press marks the maximum as user-edited, so the reorder-versus-maximum check runs
        ' on Leave and in validateLevels.
        maxLevelValidate = True
    End Sub

#End Region ' Event Handlers


#Region "Functions"
    ''' <summary>
    ''' Called to load data into the controlls.
    ''' </summary>
    Public Sub LoadStockLevels()
        'Lead Time
        If mStockLevelBObject IsNot Nothing Then
            ' The business object is typed Object, so these members are late-bound and resolved
            ' only at run time. The format keeps at least two decimals (5 shows as "5.00" and 0.5
            ' as "0.50"), and more when the quantity decimal places are higher.
            Me.txtLeadTime.Text = Format(mStockLevelBObject.LeadTime, QtyFormat())

            'Reorder Level
            Me.txtReorderLevel.Text = Format(mStockLevelBObject.ReorderLevel, QtyFormat())

            'Minimum Level
            Me.txtMinLevel.Text = Format(mStockLevelBObject.MinLevel, QtyFormat())

            'Maximum level
            Me.txtMaxLevel.Text = Format(mStockLevelBObject.MaxLevel, QtyFormat())

            'Current Level
            Me.txtCurrentLevel.Text = Format(mStockLevelBObject.CurrentLevel, QtyFormat())
        End If

        ' Clearing the flags makes freshly loaded values count as unedited. Validation then passes
        ' until the user types into a box again.
        minLevelValidate = False
        maxLevelValidate = False
        reorderLevelValidate = False

    End Sub

    Private Function QtyFormat() As String
        ' Builds "#0." followed by at least two zeros. For example, dpQty 4 gives "#0.0000", so
        ' 12.5 shows as "12.5000".
        Return "#0." & New String("0"c, Math.Max(2, dpQty))
    End Function

    Private Sub txtReorderLevel_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtReorderLevel.Leave
        ValidateReorderLevel()
    End Sub

    Private Sub txtReorderLevel_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtReorderLevel.KeyPress
        ' A key press marks the reorder level as user-edited, so its check against both limits
        ' runs on Leave and in validateLevels.
        reorderLevelValidate = True
    End Sub

    Public Function validateLevels() As Boolean
        ' The checks run in the order minimum, maximum, then reorder, and the first one that
        ' returns False stops the rest. False only means the user answered Yes to edit a value,
        ' and focus has moved to that box.
        If ValidateMinLevel() = False Then
            Return False
        End If

        If ValidateMaxLevel() = False Then
            Return False
        End If

        If ValidateReorderLevel() = False Then
            Return False
        End If

        Return True
    End Function

    Private Function ValidateMinLevel() As Boolean
        If minLevelValidate = True Then
            If (Me.txtReorderLevel.Text.Length > 0 And Me.txtMinLevel.Text.Length > 0) Then
                ' CDbl throws on text that is not numeric. With reorder 5 and minimum 10, the
                ' prompt appears.
                If (CDbl(Me.txtReorderLevel.Text) < CDbl(Me.txtMinLevel.Text)) Then
                    If MessageBox.Show("The reorder level is less than the minimum level." & Chr(13) & Chr(10) & "Do you wish to edit this value?", "Stock Levels", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
                        Me.txtMinLevel.Focus()
                        ' The flag stays True here, so the next Leave or validateLevels checks the
                        ' minimum again.
                        Return False
                    End If
                End If
            End If
            ' Reached when either box is empty, the values are in order, or the user answered No.
            ' Each case accepts the value until the next key press.
            minLevelValidate = False
        End If
        Return True
    End Function

    Private Function ValidateMaxLevel() As Boolean
        If maxLevelValidate = True Then
            If (Me.txtReorderLevel.Text.Length > 0 And Me.txtMaxLevel.Text.Length > 0) Then
                ' With reorder 80 and maximum 50, the prompt appears. On Yes, focus goes to the
                ' maximum box and the flag is left set.
                If (CDbl(Me.txtReorderLevel.Text) > CDbl(Me.txtMaxLevel.Text)) Then
                    If MessageBox.Show("The reorder level is greater than the maximum level." & Chr(13) & Chr(10) & "Do you wish to edit this value?", "Stock Levels", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
                        Me.txtMaxLevel.Focus()
                        Return False
                    End If
                End If
            End If
            maxLevelValidate = False
        End If
        Return True
    End Function

    Private Function ValidateReorderLevel() As Boolean
        If reorderLevelValidate = True Then
            If (Me.txtReorderLevel.Text.Length > 0 And Me.txtMaxLevel.Text.Length > 0 And Me.txtMinLevel.Text.Length > 0) Then
                ' Trim is applied before conversion here, unlike in the minimum and maximum
                ' checks.
                Dim minLevel As Double = CDbl(Me.txtMinLevel.Text.Trim())
                Dim maxLevel As Double = CDbl(Me.txtMaxLevel.Text.Trim())
                Dim reorderLevel As Double = CDbl(Me.txtReorderLevel.Text.Trim())

                'Checks to see if the min or max levels have been set up
                If (minLevel <> 0 And maxLevel <> 0) Then
                    ' The Else makes the two comparisons exclusive, so at most one prompt appears.
                    ' With minimum 10 and maximum 50, a reorder of 80 warns "greater" and a
                    ' reorder of 5 warns "less".
                    If (reorderLevel > maxLevel) Then
                        If MessageBox.Show("The reorder level is greater than the maximum level." & Chr(13) & Chr(10) & "Do you wish to edit this value?", "Stock Levels", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
                            Me.txtReorderLevel.Focus()
                            Return False
                        End If
                    Else
                        If (reorderLevel < minLevel) Then
                            If MessageBox.Show("The reorder level is less than the minimum level." & Chr(13) & Chr(10) & "Do you wish to edit this value?", "Stock Levels", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
                                Me.txtReorderLevel.Focus()
                                Return False
                            End If
                        End If
                    End If
                End If
            End If
            ' Cleared on every path except a Yes answer, including when a box is empty or a limit
            ' is zero.
            reorderLevelValidate = False
        End If
        Return True
    End Function

#End Region

End Class
