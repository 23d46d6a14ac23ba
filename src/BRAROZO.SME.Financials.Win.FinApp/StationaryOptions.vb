' Form that edits the invoice and statement stationery settings held by an appEngine instance. The
' caller assigns the engine through setAppEngine, which copies its settings into option buttons,
' check boxes and numeric margin boxes. Save copies the control values back, persists them with
' SaveSessionSettings and closes the form. The paper-type option handlers keep each address check
' box in step: choosing pre-printed clears and disables it, and choosing plain paper re-enables
' and clears it.
Imports BRAROZO.SME.Financials.BusinessLogic

Public Class StationaryOptions

    Inherits System.Windows.Forms.Form    

    ''' <summary>
    ''' Shared by the property setter and the Save handler. It stays Nothing until setAppEngine is
    ''' assigned, so Save needs the property set first.
    ''' </summary>
    Private appBookkeeping As appEngine    

    Public Property setAppEngine() As appEngine
        Get
            Return appBookkeeping
        End Get
        Set(ByVal value As appEngine)
            appBookkeeping = value
            ' Assigning Nothing only stores it and leaves the controls at their designer values.
            If Not appBookkeeping Is Nothing Then
                ' Checking an option button raises its CheckedChanged handler here, which clears
                ' the matching address check box. The address boxes are assigned at the end, so
                ' the stored engine value stands over what the handlers cleared.
                If appBookkeeping.PrePrintedInvoices = True Then
                    optInvPrePrinted.Checked = True
                Else
                    optInvPlainPaper.Checked = True
                End If
                chkInvLogo.Checked = appBookkeeping.CompanyLogoInv
                If appBookkeeping.PrePrintedStatements = True Then
                    optPrePrinted.Checked = True
                Else
                    optPlainPaper.Checked = True
                End If
                ' NumericUpDown.Value throws ArgumentOutOfRangeException when the stored margin
                ' lies outside the control's Minimum and Maximum.
                numInvLeftMargin.Value = CDec(appBookkeeping.InvoiceMarginLeft)
                numInvTopMargin.Value = CDec(appBookkeeping.InvoiceMarginTop)
                numStatementLeftMargin.Value = CDec(appBookkeeping.StatementMarginLeft)
                numStatementTopMargin.Value = CDec(appBookkeeping.StatementMarginTop)

                chkLogo.Checked = appBookkeeping.CompanyLogoStatements
                chkInvAddress.Checked = appBookkeeping.AddressPositionInvoice
                chkAddress.Checked = appBookkeeping.AddressPositionStatements


            End If
        End Set

    End Property


    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
       
        If optInvPrePrinted.Checked = True Then
            appBookkeeping.PrePrintedInvoices = True
        Else
            appBookkeeping.PrePrintedInvoices = False
        End If


        appBookkeeping.CompanyLogoInv = chkInvLogo.Checked


        If optPrePrinted.Checked = True Then
            appBookkeeping.PrePrintedStatements = True
        Else
            appBookkeeping.PrePrintedStatements = False
        End If


        appBookkeeping.CompanyLogoStatements = chkLogo.Checked
        ' Margins go back to the engine as Double, reversing the Decimal conversion done when
        ' loading.
        appBookkeeping.InvoiceMarginLeft = CDbl(numInvLeftMargin.Value)
        appBookkeeping.InvoiceMarginTop = CDbl(numInvTopMargin.Value)

        appBookkeeping.StatementMarginLeft = CDbl(numStatementLeftMargin.Value)
        appBookkeeping.StatementMarginTop = CDbl(numStatementTopMargin.Value)

        appBookkeeping.AddressPositionInvoice = chkInvAddress.Checked
        appBookkeeping.AddressPositionStatements = chkAddress.Checked


        ' A failed save only shows a message. The in-memory engine values are already changed, and
        ' the form closes either way.
        Try
            appBookkeeping.SaveSessionSettings()
        Catch ex As Exception
            MessageBox.Show("The Stationary Options were not saved.", "Save Stationary Options", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub StationaryOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpProvider1.HelpNamespace = Application.StartupPath & "\" & "bkhelp.chm"

        ' Only the form's direct child controls are covered, and every one of them gets the same
        ' help topic.
        For Each objControl As Control In Controls
            'help for the user on the controls on this page     
            HelpProvider1.SetHelpKeyword(objControl, "tools_options_defaults_stationery.htm")
            HelpProvider1.SetHelpNavigator(objControl, HelpNavigator.Topic)
        Next

    End Sub

    Private Sub numLeftMargin_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numInvLeftMargin.ValueChanged

    End Sub

    Private Sub optInvPrePrinted_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optInvPrePrinted.CheckedChanged
        numInvLeftMargin.Enabled = True
        numInvTopMargin.Enabled = True

        ' sender is an Object, so .Checked is resolved by late binding at run time. The address
        ' box is disabled only when this option becomes checked, not when it is unchecked.
        If sender.Checked Then
            chkInvAddress.Checked = False
            chkInvAddress.Enabled = False
        End If

    End Sub

    Private Sub optPrePrinted_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPrePrinted.CheckedChanged
        numStatementLeftMargin.Enabled = True
        numStatementTopMargin.Enabled = True

        If sender.Checked Then
            chkAddress.Checked = False
            chkAddress.Enabled = False
        End If

    End Sub

    Private Sub optInvPlainPaper_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optInvPlainPaper.CheckedChanged
        ' The address box is cleared even when it is re-enabled, so plain paper always starts with
        ' it unchecked until the user or the setter checks it.
        chkInvAddress.Enabled = True
        chkInvAddress.Checked = False
    End Sub

    Private Sub optPlainPaper_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPlainPaper.CheckedChanged
        chkAddress.Enabled = True
        chkAddress.Checked = False
    End Sub

End Class
