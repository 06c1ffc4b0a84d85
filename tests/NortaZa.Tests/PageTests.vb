Public Class PageTests
    Implements IClassFixture(Of SiteFixture)

    Private ReadOnly site As SiteFixture

    Public Sub New(site As SiteFixture)
        Me.site = site
    End Sub

    <Fact>
    Public Sub IpPageShowsTheCallersAddressInsideTheFormAsText()
        Dim page As String = site.GetPage("Default2.aspx")
        Assert.Matches("(?s)<form [^>]*>.*127\.0\.0\.1.*</form>", page)
        Assert.Contains("&lt;p&gt;Your IP address is 127.0.0.1&lt;/p&gt;", page)
    End Sub

    <Fact>
    Public Sub SpecialsPageListsEachAdWithAirportNamesDateAndStars()
        site.WriteAds(
            "<AD><PASSENGERS><ADULT><PRICE>899</PRICE><TAX>259</TAX></ADULT></PASSENGERS>" &
            "<PACKAGE><GATEWAY>yul</GATEWAY><DESTINATION_NAME>Cancun</DESTINATION_NAME><HOTEL_NAME>Hotel Sol</HOTEL_NAME>" &
            "<DATE_DEP>20270314</DATE_DEP><STAR>3</STAR></PACKAGE></AD>",
            "<AD><PASSENGERS><ADULT><PRICE>399</PRICE><TAX>189</TAX></ADULT></PASSENGERS>" &
            "<PACKAGE><HOTEL_NAME>Flight only</HOTEL_NAME><STAR></STAR></PACKAGE><ITINERARIES>" &
            "<ITINERARY><AIRPORT_DEP>YYZ</AIRPORT_DEP><DATE_DEP>20270402</DATE_DEP><AIRPORT_ARR>XYZ</AIRPORT_ARR></ITINERARY>" &
            "<ITINERARY><AIRPORT_DEP>XYZ</AIRPORT_DEP><DATE_DEP>20270409</DATE_DEP><AIRPORT_ARR>YYZ</AIRPORT_ARR></ITINERARY>" &
            "</ITINERARIES></AD>")
        ' The id after this prefix is the ad's file number, so 1.xml gives id=1.
        Dim link As String = "<a href=""http://vco.sax.softvoyage.com/cgi-bin/resultsadv.cgi?code_ag=AGENCY_CODE&amp;alias=AGENCY_ALIAS&amp;id="
        Dim rows As String() = Text.RegularExpressions.Regex.Matches(site.GetPage("Default.aspx"), "<li>(.*?)</li>").Select(Function(m) m.Groups(1).Value).ToArray()
        ' Expected rows: gateway yul shows as Montreal, 20270314 as Mar 14, and STAR 3 as three
        ' star images. The second ad has no gateway, so its itinerary's YYZ shows as Toronto, XYZ
        ' stays as written, and its empty STAR shows no images.
        Assert.Equal({link & "1"">Montreal to Cancun</a> Mar 14 899 259 Hotel Sol " & String.Concat(Enumerable.Repeat("<img src=bright_yellow_star.png width=15 border=0 />", 3)),
                      link & "2"">Toronto to XYZ</a> Apr 2 399 189 Flight only"}, rows)
    End Sub

    <Fact>
    Public Sub SpecialsPageListsNothingWithoutSpecialsOrWithABrokenAd()
        site.WriteAds()
        Assert.DoesNotContain("<li>", site.GetPage("Default.aspx"))
        ' The truncated XML must yield no rows, while GetPage still requires status 200.
        site.WriteAds("<AD><PACKAGE>")
        Assert.DoesNotContain("<li>", site.GetPage("Default.aspx"))
    End Sub
End Class
