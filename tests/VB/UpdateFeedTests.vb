Imports System.Xml

''' <summary>
''' BRAROZO.SME.Financials.Win.FinApp's shipped settings and update feed (its Settings folder, which start.sh copies and serves on this machine): the
''' update check at start reads the feed at the address the settings give, which publishes this build's version,
''' so the check finds it up to date (AutoUpdateTests covers the check itself).
''' </summary>
Public Class UpdateFeedTests

    <Fact>
    Public Sub TheShippedFeedPublishesThisBuildsVersionAtAnAddressOnThisMachine()
        Dim settings As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../src/BRAROZO.SME.Financials.Win.FinApp/Settings/")
        Dim doc As New XmlDocument
        doc.Load(settings & "FinancialsSettings.xml")
        Dim address As New Uri(doc.SelectSingleNode("/FinancialsSettings/UserPreferences/AutoUpdateRSSUrl").InnerText)
        Assert.True(address.IsLoopback)
        Dim feed As New XmlDocument
        feed.Load(settings & address.AbsolutePath.TrimStart("/"c))
        Assert.Equal(GetType(BRAROZO.SME.Financials.Win.FinApp.FinApp).Assembly.GetName().Version, New Version(feed.GetElementsByTagName("version")(0).InnerText))
    End Sub

End Class
