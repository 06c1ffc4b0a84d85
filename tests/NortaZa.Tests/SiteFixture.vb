Imports System.IO
Imports System.Net.Http

' Starts the site with ./start.sh on its own port, the stand-in serving ads from a folder the tests own,
' and stops the whole process tree at the end.
Public Class SiteFixture
    Implements IDisposable

    Public ReadOnly Ads As String = Directory.CreateTempSubdirectory("nortaza-ads").FullName
    Public ReadOnly Client As New HttpClient With {.BaseAddress = New Uri("http://127.0.0.1:18080/")}
    Private ReadOnly site As Process

    Public Sub New()
        Dim info As New ProcessStartInfo(Path.Combine(AppContext.BaseDirectory, "../../../../../start.sh"))
        info.Environment("PORT") = "18080"
        info.Environment("ADS") = Ads
        site = Process.Start(info)
        For i As Integer = 1 To 180
            Try
                If Client.GetAsync("Default2.aspx").Result.IsSuccessStatusCode Then Return
            Catch ex As AggregateException
            End Try
            Threading.Thread.Sleep(1000)
        Next
        Dispose()
        Throw New TimeoutException("the site did not answer on port 18080")
    End Sub

    Public Function GetPage(page As String) As String
        Dim response As HttpResponseMessage = Client.GetAsync(page).Result
        Assert.Equal(200, CInt(response.StatusCode))
        Return response.Content.ReadAsStringAsync().Result
    End Function

    ' Leaves only the given ads in the stand-in's folder, as 1.xml, 2.xml, ...
    Public Sub WriteAds(ParamArray adXml As String())
        For Each sFile As String In Directory.GetFiles(Ads)
            File.Delete(sFile)
        Next
        For i As Integer = 0 To adXml.Length - 1
            File.WriteAllText(Path.Combine(Ads, (i + 1) & ".xml"), adXml(i))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        site.Kill(True)
        site.WaitForExit()
        Directory.Delete(Ads, True)
    End Sub
End Class
