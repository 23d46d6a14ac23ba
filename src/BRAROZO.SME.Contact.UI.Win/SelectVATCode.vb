' A dialog for choosing a VAT code. It shows the chosen code's description when the shared Events
' object reports a selection, and on OK raises the cash-account event with the selected cVATCode.
' The handler added in the constructor is removed on dispose.
Option Strict Off
Option Explicit On

Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Codes.UI.Win
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.Win.Events


Public Class SelectVATCode

    Private m_oForms As finWindowsManager
    Private WithEvents m_Events As New Events

    Private m_oFuncs As New BRAROZO.SME.Functions.Functions


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        AddHandler m_Events.OnVATCodeSelectedEvent, AddressOf VATCodeModified

    End Sub

    Protected Sub VATCodeModified()
        ' The label only updates when this form is the active one.
        If System.Windows.Forms.Form.ActiveForm.Name = Me.Name Then
            lblVATDesc.Text = VatCombo1.VATDescription
        End If
    End Sub


    Private Sub SelectVATCode_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        RemoveHandler m_Events.OnVATCodeSelectedEvent, AddressOf VATCodeModified

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'validate the vat code present in the VAT combo

        If VatCombo1.cmbVAT.SelectedRow Is Nothing Then
            MessageBox.Show("Please select a valid VAT code to continue.", "Select VAT Code", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' Retry instead of OK lets the caller tell that no code was chosen.
            Me.DialogResult = System.Windows.Forms.DialogResult.Retry
        Else
            ' The selected row's index picks the matching item in the combo's cVatCodeList data
            ' source.
            m_Events.FireVATCodeSelectedCashAccEvent(CType(CType(VatCombo1.cmbVAT.DataSource, cVatCodeList)(VatCombo1.cmbVAT.SelectedRow.Index), cVATCode))
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

    End Sub

End Class
