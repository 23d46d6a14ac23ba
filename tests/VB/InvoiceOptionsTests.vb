' Ticks three invoice options on the InvoiceOptions form and saves them. It then reads them back
' through a second appEngine opened on the same company file, so only what was written to the file
' can satisfy the asserts.
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.FinApp

''' <summary>
''' BRAROZO.SME.Financials.Win.FinApp InvoiceOptions (Tools > Options > Company Preferences > Invoices) with BRAROZO.SME.Invoice.UI.Win InvOptions in
''' it: the options ticked and saved are read by the engine of the next start.
''' </summary>
Public Class InvoiceOptionsTests

    <Fact>
    Public Sub InvoiceOptionsSavedAreInForceOnTheNextStart()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        Dim company As New cCompany
        company.Name = "Options Ltd"
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        Dim connect As String = GLOBALS.DBProvider & file & ";"

        Using options As New InvoiceOptions
            options.setAppEngine = New appEngine(connect, True)
            options.Show()
            CType(options.Controls.Find("rbBatches", True)(0), RadioButton).Checked = True
            CType(options.Controls.Find("chkAutoDecrement", True)(0), CheckBox).Checked = True
            CType(options.Controls.Find("chkCheckLevels", True)(0), CheckBox).Checked = True
            ' The save is pressed while the form is shown. The form is disposed at End Using,
            ' before the next engine is made.
            CType(options.Controls.Find("cmdSave", True)(0), Button).PerformClick()
        End Using

        ' A new engine on the same connection stands for the next start. Batches, auto-decrement
        ' and check levels are expected as PrintInvoicesBatch, DecrementStockLevels and
        ' CheckStockLevels.
        Dim nextStart As New appEngine(connect, True)
        Assert.True(nextStart.PrintInvoicesBatch)
        Assert.True(nextStart.DecrementStockLevels)
        Assert.True(nextStart.CheckStockLevels)
    End Sub

End Class
