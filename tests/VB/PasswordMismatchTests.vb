Imports System.Windows.Forms
Imports BRAROZO.SME
Imports BRAROZO.SME.Ledger.UI.Win

''' <summary>
''' Tools > Options > Passwords: a wrong old password, or a confirmation that does not match the new
''' password, is refused when the user leaves its box, and the box keeps the focus; the refusal does not
''' come back by itself.
''' </summary>
Partial Public Class FinAppTests

    ' Tabs out of the box, answers each message box while the user waits, and returns how many were shown.
    Private Shared Function RefusalsOnLeaving(ByVal form As Form, ByVal box As TextBox) As Integer
        Dim refusals As Integer
        box.Focus()
        Dim answer As New Timer With {.Interval = 200}
        AddHandler answer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms
                                        If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then refusals += 1 : f.DialogResult = DialogResult.OK : Exit For
                                    Next
                                End Sub
        answer.Start()
        form.SelectNextControl(box, True, True, True, True)
        Dim waited As Date = Date.Now.AddSeconds(3)
        While Date.Now < waited
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        answer.Stop()
        Return refusals
    End Function

    <Fact>
    Public Sub AMismatchedConfirmationIsRefusedAndKeepsTheFocus()
        Using form As New Form
            Dim tab As New ChangePassword
            form.Controls.Add(tab)
            form.Controls.Add(New TextBox With {.Top = 300})
            form.Show()
            Change(tab, "abc", "abd")
            Dim confirm As TextBox = Named(Of TextBox)(tab, "txtConfirmPassword")
            Assert.InRange(RefusalsOnLeaving(form, confirm), 1, 2)
            Assert.True(confirm.Focused)
        End Using
    End Sub

    <Fact>
    Public Sub AWrongOldPasswordIsRefusedAndKeepsTheFocus()
        Using form As New Form
            ' With no company open no stored password matches.
            Dim tab As New ChangePassword With {.PasswordType = PasswordType.NominalPassword}
            form.Controls.Add(tab)
            form.Show()
            tab.EnableFields()
            Dim old As TextBox = Named(Of TextBox)(tab, "txtEnterOldPassword")
            old.Text = "wrong"
            Assert.InRange(RefusalsOnLeaving(form, old), 1, 2)
            Assert.True(old.Focused)
        End Using
    End Sub

End Class
