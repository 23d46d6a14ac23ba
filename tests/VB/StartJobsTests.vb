Imports System.Reflection
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Licensing.UI.Win

''' <summary>
''' 009 FinApp started on the last company: the licence file missing, and Bank > List Bank Accounts closed
''' and opened again.
''' </summary>
Partial Public Class FinAppTests

    Private Shared Function LastCompany(ByVal dir As String, ByVal name As String) As String
        Dim file As String = dir.TrimEnd("/"c) & "\Books.mdb"
        Dim company As New cCompany
        company.Name = name
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        appEngine.ImportCharts(GLOBALS.DBProvider & file & ";")
        Return file
    End Function

    Private Shared Sub SelectLastCompany(ByVal file As String)
        Dim c As New ConfigReaderWriter
        c.WriteXMLData("UserPreferences", "SelectPreviousCompany", ConfigReaderWriter.ConfigFileType.User, "Y")
        c.WriteXMLData("LastCompanySelected", "LastSelection", ConfigReaderWriter.ConfigFileType.User, file)
    End Sub

    Private Shared Sub Click(ByVal main As Form, ByVal tool As String)
        Dim menuItem As Object = main.GetType().GetField(tool, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main)
        menuItem.GetType().GetMethod("PerformClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(menuItem, Nothing)
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub WithTheLastCompanyAndNoLicenceFileTheStartOffersToLocateIt()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(dir)
        Dim file As String = LastCompany(dir, "No Licence Ltd")
        Using New FreshSettings(dir)
            SelectLastCompany(file)
            IO.File.Delete(dir & "bktemp.dat")
            Dim offered As Boolean = False
            Dim answer As New Windows.Forms.Timer With {.Interval = 200}
            AddHandler answer.Tick, Sub()
                                        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                            If TypeOf f Is LocateCentralDBDialog AndAlso f.Visible Then
                                                offered = True
                                                f.DialogResult = DialogResult.Abort
                                            ElseIf f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                                                f.DialogResult = DialogResult.No
                                            End If
                                        Next
                                    End Sub
            answer.Start()
            Try
                Using main As New BRAROZO.SME.Financials.Win.FinApp.FinApp
                    main.Show()
                    Application.DoEvents()
                End Using
            Finally
                answer.Stop()
            End Try
            Assert.True(offered)
        End Using
    End Sub

    <Fact>
    Public Sub AClosedListOfBankAccountsOpensAgainFromTheBankMenu()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(dir)
        Dim file As String = LastCompany(dir, "Bank List Ltd")
        Using New FreshSettings(dir)
            SelectLastCompany(file)
            Dim answer As Windows.Forms.Timer = AnswerNo()
            Try
                Using main As New BRAROZO.SME.Financials.Win.FinApp.FinApp
                    main.Show()
                    Application.DoEvents()
                    Click(main, "_BankMenuListBankAccounts")
                    Click(main, "_BankMenuNewBank")
                    ' The list is closed while the new bank's window is the active one.
                    main.MdiChildren.Single(Function(f) f.Text = "List Bank Accounts").Close()
                    Application.DoEvents()
                    Click(main, "_BankMenuListBankAccounts")
                    Assert.Single(main.MdiChildren.Where(Function(f) f.Text = "List Bank Accounts"))
                End Using
            Finally
                answer.Stop()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ViewDepreciationRatesStoresARateChangedAndSaved()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(dir)
        Dim file As String = LastCompany(dir, "Rates Ltd")
        Using New FreshSettings(dir)
            SelectLastCompany(file)
            Dim answer As Windows.Forms.Timer = AnswerNo()
            Try
                Using main As New BRAROZO.SME.Financials.Win.FinApp.FinApp
                    main.Show()
                    Application.DoEvents()
                    Click(main, "_NominalMenuViewFixedAsset")
                    Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = CType(main.MdiChildren.Single(Function(f) f.Text = "Fixed Asset Depreciation Rates").Controls.Find("grdNominalRates", True)(0), Infragistics.Win.UltraWinGrid.UltraGrid)
                    ' Plant and machinery depreciation (0021), the second row, from the chart's 20 to 30.
                    grid.Rows(1).Cells("NomRate").Value = 30
                    ToolbarKeysTests.ToolItem(main, "Save").PerformClick()
                    Application.DoEvents()
                End Using
            Finally
                answer.Stop()
            End Try
        End Using
        Dim stored As New BRAROZO.SME.Codes.cNominalRateList
        stored.Populate(GLOBALS.DBProvider & file & ";", "D", "G")
        Assert.Equal(30.0, CDbl(stored.Cast(Of BRAROZO.SME.Codes.cNominalRate)().Single(Function(r) r.AnalysisCode = "0021").NomRate))
    End Sub

End Class
