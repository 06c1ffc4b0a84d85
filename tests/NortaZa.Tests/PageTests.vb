Public Class PageTests
    Implements IClassFixture(Of SiteFixture)

    Private ReadOnly site As SiteFixture

    Public Sub New(site As SiteFixture)
        Me.site = site
    End Sub

    <Fact>
    Public Sub IpPageShowsTheCallersAddressInsideTheForm()
        Assert.Matches("(?s)<form [^>]*>.*127\.0\.0\.1.*</form>", site.GetPage("Default2.aspx"))
    End Sub
End Class
