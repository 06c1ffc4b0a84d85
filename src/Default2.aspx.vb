Imports System.Net
Public Class WebForm1
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim sURL, sResult As String
        Dim wc As System.Net.WebClient
        sURL = "http://whatismyipaddress.com/"
        wc = New WebClient()
        ' Blocks the page load until the remote site answers; a network failure throws here and is
        ' not caught.
        sResult = wc.DownloadString(sURL)
        ' HtmlEncode shows the fetched markup as literal text in the form rather than rendering
        ' it.
        form1.InnerHtml = Server.HtmlEncode(sResult)
    End Sub

End Class
