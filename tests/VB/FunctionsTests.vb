' Exercises ConfigReaderWriter and Functions from the outside. Each settings test points
' XDG_DATA_HOME at a new temporary folder, creates the user settings file, writes and reads its
' tags, and restores the variable in Finally. The remaining tests call the date and validation
' helpers with fixed inputs and check their answers.
Imports BRAROZO.SME
Imports BRAROZO.SME.Functions

''' <summary>
''' BRAROZO.SME.Functions Functions: the settings files the program keeps (ConfigReaderWriter) and the field rules
''' the contact and bank screens call.
''' </summary>
Public Class FunctionsTests

    <Fact>
    Public Sub UserSettingsFileIsCreatedWrittenAndReadBack()
        ' The per-user folder follows XDG_DATA_HOME under Mono; point it at a temporary folder.
        Dim oldHome As String = Environment.GetEnvironmentVariable("XDG_DATA_HOME")
        ' A random folder name gives each run an empty per-user folder, so no file from an earlier
        ' run is read back.
        Dim home As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", home)
        Try
            Dim config As New ConfigReaderWriter
            ' As FinApp does at start, and as the company screens do on opening a company.
            Dim file As String = config.GetXMLFilename(ConfigReaderWriter.ConfigFileType.FinancialsMainUserPrefsFile)
            config.CreateFinancialsXML(file, True, "")
            ' The file path must lie under the redirected folder, which shows the redirect took
            ' effect before anything is written.
            Assert.StartsWith(home, file)

            Assert.True(config.WriteXMLData("LastCompanySelected", "LastSelection", ConfigReaderWriter.ConfigFileType.User, "C:\Books\ACME.acc"))
            ' The value is written through the User file type and read through
            ' FinancialsUserPreferences, so both types must resolve to the same file.
            Assert.Equal("C:\Books\ACME.acc", config.ReadXMLData("LastCompanySelected", "LastSelection", ConfigReaderWriter.ConfigFileType.FinancialsUserPreferences))
            ' SelectPreviousCompany is never written here; it must already read as true in the
            ' newly created file.
            Assert.True(config.ConvertToBoolean(config.ReadXMLData("UserPreferences", "SelectPreviousCompany", ConfigReaderWriter.ConfigFileType.User)))
        Finally
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", oldHome)
        End Try
    End Sub

    <Fact>
    Public Sub WritingATagTheSettingsFileLacksReturnsFalse()
        Dim oldHome As String = Environment.GetEnvironmentVariable("XDG_DATA_HOME")
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()))
        Try
            Dim config As New ConfigReaderWriter
            Dim file As String = config.GetXMLFilename(ConfigReaderWriter.ConfigFileType.User)
            config.CreateFinancialsXML(file, False, "")
            ' Replacing the contents leaves LastCompanySelected without a LastSelection child and
            ' makes UserPreferences an empty element.
            IO.File.WriteAllText(file, "<FinancialsPrefs><UserPreferences/><LastCompanySelected><Other/></LastCompanySelected></FinancialsPrefs>")
            Assert.False(config.WriteXMLData("LastCompanySelected", "LastSelection", ConfigReaderWriter.ConfigFileType.User, "x"))
            ' An empty parent element: the write must end.
            Dim write As Threading.Tasks.Task(Of Boolean) = Threading.Tasks.Task.Run(Function() config.WriteXMLData("UserPreferences", "AutoUpdate", ConfigReaderWriter.ConfigFileType.User, "N"))
            ' The write runs on a task with a ten-second wait, so a write that never returns fails
            ' the test instead of hanging it.
            Assert.True(write.Wait(10000))
            Assert.False(write.Result)
        Finally
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", oldHome)
        End Try
    End Sub

    <Fact>
    Public Sub TheCurrentMonthOfADecemberRunDateEndsOnTheThirtyFirstOfDecember()
        Dim first, last As Date
        ' A mid-December date must give 1 and 31 December 2024, not a day in the following year.
        Call New BRAROZO.SME.Functions.Functions().getStartEndOfCurrentMonth(#12/15/2024#, first, last)
        Assert.Equal(#12/1/2024#, first)
        Assert.Equal(#12/31/2024#, last)
    End Sub

    <Fact>
    Public Sub VatRegistrationMustMatchTheCountryFormatAndLength()
        Dim funcs As New BRAROZO.SME.Functions.Functions
        ' For GB, nine digits pass, while ten digits or digits followed by letters fail; with XX
        ' as the country, digits followed by letters pass.
        Assert.True(funcs.ValidateVATCode("123456789", "GB"))
        Assert.False(funcs.ValidateVATCode("1234567890", "GB"))
        Assert.False(funcs.ValidateVATCode("123456789ABC", "GB"))
        Assert.True(funcs.ValidateVATCode("123456789 MVA", "XX"))
    End Sub

    <Fact>
    Public Sub BankSortCodeMustBeInPairsOfDigits()
        Dim funcs As New BRAROZO.SME.Functions.Functions
        ' Pairs of digits split by hyphens pass; the same six digits run together fail.
        Assert.True(funcs.ValidateExpression("12-34-56", ExpressionToValidate.SortCode))
        Assert.False(funcs.ValidateExpression("123456", ExpressionToValidate.SortCode))
    End Sub

End Class
