' Creates a new company database in a fresh temporary folder and opens the bank adjustment window
' on an engine connected to it. It then waits for that window to become the active form, sets the
' VAT combo's text to "1", and reads the window's private vatCode field back to check that the
' code was picked up. Reflection is used because both the combo property and the field are
' non-public.
Imports System.Reflection
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Codes.UI.Win
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Contact.UI.Win
Imports BRAROZO.SME.Financials.BusinessLogic

''' <summary>
''' BRAROZO.SME.Contact.UI.Win BankRecAdjustment takes a picked code only while it is the active window (Form.ActiveForm), which
''' Mono sets when a window manager runs in the display, as .ci/run and start.sh start one.
''' </summary>
Public Class BankRecAdjustmentWinTests

    <Fact>
    Public Sub TheActiveAdjustmentTakesTheVatCodePicked()
        ' A random folder name gives each run its own Books.mdb, so no earlier company can be
        ' reopened.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        Dim company As New cCompany
        company.Name = "Adjustment Ltd"
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        ' The connection string is the provider prefix, then the file path, then a closing ";".
        Dim connect As String = GLOBALS.DBProvider & file & ";"
        appEngine.ImportCharts(connect)
        Dim engine As New appEngine(connect, True)
        engine.RunDate = Date.Today

        Using adjustment As New BankRecAdjustment
            adjustment.setAppEngine = engine
            adjustment.Show()
            adjustment.Activate()
            Dim waited As Integer = 0
            ' Polls every 50 ms and pumps messages so the activation can be handled. It gives up
            ' after 100 rounds (5000 ms), and the assertion then shows whether the code was taken.
            While Form.ActiveForm IsNot adjustment AndAlso waited < 5000
                Application.DoEvents()
                Threading.Thread.Sleep(50)
                waited += 50
            End While
            ' GetProperty returns Nothing if the name no longer matches, which would fail here
            ' with a NullReferenceException.
            Dim vat As VATCombo = CType(GetType(BankRecAdjustment).GetProperty("VatCombo1", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(adjustment), VATCombo)
            vat.cmbVAT.Text = "1"
            Dim picked As cVATCode = CType(GetType(BankRecAdjustment).GetField("vatCode", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(adjustment), cVATCode)
            Assert.Equal("1", picked.Code)
        End Using
    End Sub

End Class
