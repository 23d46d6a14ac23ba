Imports System.Reflection
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Licensing.UI.Win

''' <summary>
''' BRAROZO.SME.Financials.Win.FinApp FinApp started on the last company: the licence file missing, Bank > List Bank Accounts closed
''' and opened again, and the company file deleted while open; and a first start's company made by the wizard.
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

    ''' <summary>
    ''' Cancel (Abort) on the locate dialog ends the run: the main window runs in Application.Run on its own thread, as
    ''' Main runs it. The central upgrade and update ticks are off, as Options writes them, so that the licence read asks.
    ''' </summary>
    <Fact>
    Public Sub WithTheLastCompanyAndNoLicenceFileTheStartOffersToLocateItAndCancelEndsTheRun()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(dir)
        Dim file As String = LastCompany(dir, "No Licence Ltd")
        Using New FreshSettings(dir)
            SelectLastCompany(file)
            Call New ConfigReaderWriter().WriteXMLData("UserPreferences", "UpgradeCentralDB", ConfigReaderWriter.ConfigFileType.User, "N")
            Call New ConfigReaderWriter().WriteXMLData("UserPreferences", "AutoUpdate", ConfigReaderWriter.ConfigFileType.User, "N")
            IO.File.Delete(dir & "bktemp.dat")
            Dim offered As Boolean = False
            Dim run As New System.Threading.Thread(Sub()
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
                                                       Using main As New BRAROZO.SME.Financials.Win.FinApp.FinApp
                                                           Application.Run(main)
                                                       End Using
                                                       answer.Stop()
                                                   End Sub)
            run.SetApartmentState(System.Threading.ApartmentState.STA)
            run.IsBackground = True
            run.Start()
            Assert.True(run.Join(60000), "Application.Run did not return after Cancel on the locate dialog")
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

    ''' <summary>
    ''' Restore After Disaster closes the open company down before it copies the backup in (Restore.RestoreFile raises
    ''' RefreshApplication); with the company file deleted, both "cannot be found" questions are answered No, and the
    ''' main window lets the deleted company go.
    ''' </summary>
    <Fact>
    Public Sub ACompanyFileDeletedWhileOpenIsLetGoWhenARestoreClosesItDown()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(dir)
        Dim file As String = LastCompany(dir, "Deleted File Ltd")
        Using New FreshSettings(dir)
            SelectLastCompany(file)
            Dim answer As Windows.Forms.Timer = AnswerNo()
            Try
                Using main As New BRAROZO.SME.Financials.Win.FinApp.FinApp
                    main.Show()
                    Application.DoEvents()
                    IO.File.Delete(dir & "Books.mdb")
                    Call New BRAROZO.SME.Financials.Win.Events.Events().FireRefreshApplication(True)
                    Assert.Null(main.GetType().GetField("_appFinancials", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main))
                End Using
            Finally
                answer.Stop()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The first start offers to make a company and the new-company wizard makes it (Next, Next, a file in the test's
    ''' folder, Finish); as it loads, the Company Details overview the start showed with no company is closed, so that
    ''' only the loaded company's is left for Options > OK and the explorer bar to bring back. The wizard offers the
    ''' nominal charts of Charts.mdb, made as start.sh makes it.
    ''' </summary>
    <Fact>
    Public Sub TheNewCompanyWizardAtTheFirstStartLeavesOnlyTheLoadedCompanysDetails()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(dir)
        Using New FreshSettings(dir)
            Dim charts As String = Path.GetDirectoryName(New ConfigReaderWriter().GetXMLFilename(ConfigReaderWriter.ConfigFileType.Application).Replace("\"c, "/"c)) & "/Charts.mdb"
            Dim hadCharts As Boolean = IO.File.Exists(charts)
            Dim settings As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../src/BRAROZO.SME.Financials.Win.FinApp/Settings/")
            If Not hadCharts Then dataLayer.CreateNewDatabase(charts, "", settings & "Charts.xsd", settings & "Charts.xml", settings & "Charts_qry.xml")
            Dim answer As New Windows.Forms.Timer With {.Interval = 200}
            AddHandler answer.Tick, Sub()
                                        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                            If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                                                ' Yes to making a company and to the wizard's summary, No to the rest.
                                                f.DialogResult = If(f.Text = "No companies found" OrElse f.Text = "Company Creation", DialogResult.Yes, DialogResult.No)
                                            End If
                                        Next
                                    End Sub
            answer.Start()
            Try
                Using main As New BRAROZO.SME.Financials.Win.FinApp.FinApp
                    main.Show()
                    Application.DoEvents()
                    Dim wizard As Form = main.MdiChildren.Single(Function(f) f.Controls.Find("btnNextFinish", True).Length > 0)
                    Dim nextFinish As Button = CType(wizard.Controls.Find("btnNextFinish", True)(0), Button)
                    nextFinish.PerformClick()
                    nextFinish.PerformClick()
                    wizard.Controls.Find("txtPathFilename", True)(0).Text = dir.TrimEnd("/"c) & "\New.ACC"
                    nextFinish.PerformClick()
                    Application.DoEvents()
                    Assert.Single(main.MdiChildren.OfType(Of BRAROZO.SME.Financials.Win.WinManager.Overview)().Where(Function(o) TypeOf o.UserControlForForm Is BRAROZO.SME.Contact.UI.Win.AllCompanyDetails))
                End Using
            Finally
                answer.Stop()
                If Not hadCharts Then IO.File.Delete(charts)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ViewDepreciationRatesStoresARateChangedAndSaved()
        OnLastCompany("Rates Ltd",
            Sub(main, connect)
                Click(main, "_NominalMenuViewFixedAsset")
                Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = CType(main.MdiChildren.Single(Function(f) f.Text = "Fixed Asset Depreciation Rates").Controls.Find("grdNominalRates", True)(0), Infragistics.Win.UltraWinGrid.UltraGrid)
                ' Plant and machinery depreciation (0021), from the chart's 20 to 30 (found by its code: opening a file
                ' with no stored version upgrades it, which adds rate rows for the chart's headings).
                grid.Rows.Cast(Of Infragistics.Win.UltraWinGrid.UltraGridRow)().Single(Function(r) CStr(r.Cells("AnalysisCode").Value) = "0021").Cells("NomRate").Value = 30
                ToolbarKeysTests.ToolItem(main, "Save").PerformClick()
                Application.DoEvents()
                Dim stored As New BRAROZO.SME.Codes.cNominalRateList
                stored.Populate(connect, "D", "G")
                Assert.Equal(30.0, CDbl(stored.Cast(Of BRAROZO.SME.Codes.cNominalRate)().Single(Function(r) r.AnalysisCode = "0021").NomRate))
            End Sub)
    End Sub

End Class
