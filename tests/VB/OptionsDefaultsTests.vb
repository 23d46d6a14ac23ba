Imports System.Windows.Forms
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.FinApp
Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' Tools > Options > Company Defaults, the window the modal options dialog opens beside it: a supplier
''' nominal code not in the chart is refused in a box, after which the defaults window keeps the keyboard
''' when it is activated; the right code and the credit limit typed then are stored by Save, which closes it.
''' </summary>
Partial Public Class FinAppTests

    <Fact>
    Public Sub CompanyDefaultsOpenedFromOptionsTakeTheRightCodeAfterARefusedOne()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(dir)
        Using New FreshSettings(dir)
            Dim engine As appEngine = LicensedEngine(dir, "Defaults Ltd")
            Dim seen As New List(Of String)
            Dim answer As Timer = AnswerOK(seen)
            Dim keptActive As Boolean = False
            Dim closed As Boolean = False
            Using options As New dlgOptions
                options.Licence = engine.Licence
                options.setAppEngine = engine
                ' The user's steps, once the options dialog runs modal.
                Dim steps As New Timer With {.Interval = 500}
                AddHandler steps.Tick,
                    Sub()
                        steps.Stop()
                        ' Company Preferences > Defaults, then the Supplier tab.
                        Dim button As Button = Named(Of Button)(options, "cmdDefaults")
                        ShowTabOf(button)
                        button.PerformClick()
                        Pump(Function() Application.OpenForms.OfType(Of CompanyDefaults)().Any())
                        Dim defaults As CompanyDefaults = Application.OpenForms.OfType(Of CompanyDefaults)().Single()
                        Dim code As UltraCombo = Named(Of UltraCombo)(Named(Of Control)(defaults, "SuppNomCodeCombo"), "cmbNomCodes")
                        Dim limit As Control = Named(Of Control)(defaults, "txtSuppCreditLimit")
                        ShowTabOf(code)
                        ' Options keeps the activation as it opens the window beside it: a click on it activates it.
                        defaults.Activate()
                        Pump(Function() Form.ActiveForm Is defaults)
                        code.Focus()
                        code.Text = "9999"
                        limit.Focus()
                        ' The box closed, the defaults window is activated again, as a click on it does.
                        defaults.Activate()
                        Pump(Function() False)
                        keptActive = Form.ActiveForm Is defaults
                        code.Focus()
                        code.Text = "5100"
                        limit.Focus()
                        limit.Text = "2500"
                        Named(Of Button)(defaults, "cmdSave").PerformClick()
                        closed = Not defaults.Visible
                        options.Close()
                    End Sub
                steps.Start()
                options.ShowDialog()
            End Using
            answer.Stop()
            Assert.Contains(seen, Function(text) text.Contains("This is not a valid Nominal Code"))
            Assert.True(keptActive)
            Assert.True(closed)
            Assert.Equal("5100", Scalar(engine, "SELECT [Value] FROM tblDefaults WHERE Type = 2 AND SubType = 2"))
            Assert.Equal(2500.0, CDbl(Scalar(engine, "SELECT [Value] FROM tblDefaults WHERE Type = 2 AND SubType = 10")))
        End Using
    End Sub

    <Fact>
    Public Sub OptionsApplyKeepsTheUpgradeAndLoggingTicksForTheNextStart()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(dir)
        Using New FreshSettings(dir)
            Dim engine As appEngine = LicensedEngine(dir, "Options Ltd")
            For Each tick As Boolean In {True, False}
                Using options As New dlgOptions
                    options.Licence = engine.Licence
                    options.setAppEngine = engine
                    options.Show()
                    Dim upgrade As Infragistics.Win.UltraWinEditors.UltraCheckEditor = Named(Of Infragistics.Win.UltraWinEditors.UltraCheckEditor)(options, "ucbUpgradeCentralDat")
                    Dim logging As Infragistics.Win.UltraWinEditors.UltraCheckEditor = Named(Of Infragistics.Win.UltraWinEditors.UltraCheckEditor)(options, "ucbLoggingEnabled")
                    ' Opened the second time, the dialog shows the ticks Apply stored the first time.
                    If Not tick Then Assert.True(upgrade.Checked AndAlso logging.Checked)
                    upgrade.Checked = True
                    logging.Checked = True
                    ' A log of its own: the shared logger may hold the default one.
                    Named(Of TextBox)(options, "txbLogFileName").Text = Path.GetFileName(dir.TrimEnd("/"c)) & ".log"
                    If tick Then Named(Of Button)(options, "btnApply").PerformClick()
                    Named(Of Button)(options, "btnCancel").PerformClick()
                End Using
            Next
            ' The start runs the central upgrade.
            Assert.True(CBool(GetType(BRAROZO.SME.Financials.Win.FinApp.FinApp).GetProperty("UpgradeDatabase", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)))
            If BRAROZO.Torlator.Diagnostics.Logging.LoggingTraceToFileStarted Then BRAROZO.Torlator.Diagnostics.Logging.ShutdownLoggingTraceToFile()
        End Using
    End Sub

    ' A company on fresh settings, with the licence the program makes in its central file.
    Private Shared Function LicensedEngine(ByVal dir As String, ByVal name As String) As appEngine
        IO.File.Create(dir & "bk.dat").Close()
        Call New BRAROZO.SME.Licensing.License().UpdateCentralDatabase()
        Dim engine As appEngine = NewEngine(name)
        engine.Licence = New BRAROZO.SME.Licensing.License
        engine.Licence.GetLicence(1)
        Return engine
    End Function

    ' The tab of the control is selected, as a click on it does.
    Private Shared Sub ShowTabOf(ByVal control As Control)
        Dim page As Control = control
        While Not TypeOf page Is Infragistics.Win.UltraWinTabControl.UltraTabPageControl
            page = page.Parent
        End While
        For Each tab As Infragistics.Win.UltraWinTabControl.UltraTab In CType(page.Parent, Infragistics.Win.UltraWinTabControl.UltraTabControl).Tabs
            If tab.TabPage Is page Then tab.Selected = True
        Next
        Pump(Function() control.Visible)
    End Sub

    ' Events are handled for a second, or until the condition holds.
    Private Shared Sub Pump(ByVal done As Func(Of Boolean))
        Dim until As Date = Date.Now.AddSeconds(1)
        While Date.Now < until AndAlso Not done()
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

End Class
