Imports System.Reflection
Imports System.Windows.Forms
Imports BRAROZO.SME.Licensing
Imports BRAROZO.SME.Licensing.UI.Win

''' <summary>
''' BRAROZO.SME.Licensing.UI.Win LicenceEntry: the licence entry screen on the evaluation licence that BRAROZO.SME.Licensing writes into a new bk.dat
''' (License.UpdateCentralDatabase, then GetLicence). License reads Common.XML from
''' &lt;CommonAppData&gt;/&lt;Application.CompanyName&gt;/, which Mono fixes at /usr/share: the test writes it there
''' and puts back what was there before.
''' </summary>
Public Class LicensingUIWinTests

    <Fact>
    Public Sub LicenceEntryShowsTheLicenceAndRefusesAWrongAuthorisationCode()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(dir)
        File.Create(dir & "bk.dat").Close()
        Dim licence As New License
        Dim config As String = licence.ConfigFilePath.Replace("\"c, "/"c)
        Dim saved As String = If(File.Exists(config), File.ReadAllText(config), Nothing)
        Dim hadFolder As Boolean = Directory.Exists(Path.GetDirectoryName(config))
        Directory.CreateDirectory(Path.GetDirectoryName(config))
        File.WriteAllText(config, "<configuration><CommonFilesLocation>" & dir & "</CommonFilesLocation></configuration>")
        Try
            licence.UpdateCentralDatabase()
            licence.GetLicence(1)
            Using host As New Form
                Dim entry As New LicenceEntry
                entry.Licence = licence
                host.Controls.Add(entry)
                host.Show()
                Assert.Equal("BRAROZO Evaluation", entry.Controls("OrganisationName").Text)
                Assert.Equal(licence.KeyCode, entry.Controls("KeyCode").Text)

                Dim code As Control = entry.Controls("AuthorisationCode")
                Dim update As Control = entry.Controls("btUpdateLicence")
                Dim codeErrors As ErrorProvider = CType(entry.GetType().GetProperty("AuthorisationCodeErrorProvider", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(entry), ErrorProvider)

                ' The code the program stored for this licence is accepted; a wrong one is refused on leaving the field.
                code.Focus()
                code.Text = licence.AuthorisationCode
                entry.Controls("OrganisationName").Focus()
                Assert.True(update.Enabled)

                code.Focus()
                code.Text = "12345678"
                entry.Controls("OrganisationName").Focus()
                Assert.False(update.Enabled)
                Assert.Equal("Authorisation code is invalid check details", codeErrors.GetError(code))
            End Using
        Finally
            If saved Is Nothing Then File.Delete(config) Else File.WriteAllText(config, saved)
            If Not hadFolder Then Directory.Delete(Path.GetDirectoryName(config))
        End Try
    End Sub

End Class
