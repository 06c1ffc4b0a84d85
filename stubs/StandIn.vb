' Stand-in for the outside servers the site calls: the what-is-my-IP page (whatismyipaddress.com)
' and the travel-ad server (adv.softvoyage.com). The site reaches it through http_proxy, so the
' requests arrive in proxy form with the real host names. Arguments: port, ads folder.
Imports System.IO
Imports System.Net

Module StandIn
    Sub Main(args As String())
        Dim sAds As String = args(1)
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://*:" & args(0) & "/")
        listener.Start()
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Dim body As Byte() = Nothing
            Select Case ctx.Request.Url.AbsolutePath
                Case "/"
                    body = Text.Encoding.UTF8.GetBytes("<html><body><p>Your IP address is " & ctx.Request.RemoteEndPoint.Address.ToString() & "</p></body></html>")
                    ctx.Response.ContentType = "text/html; charset=utf-8"
                Case "/vco/listadv.phtml"
                    Dim ids As String() = Directory.GetFiles(sAds, "*.xml").Select(Function(f) Path.GetFileNameWithoutExtension(f)).OrderBy(Function(s) s, StringComparer.Ordinal).ToArray()
                    body = Text.Encoding.UTF8.GetBytes(If(ids.Length = 0, "NO SPECIALS", String.Join(",", ids)))
                    ctx.Response.ContentType = "text/plain"
                Case "/vco/getadv.phtml"
                    Dim sFile As String = Path.Combine(sAds, ctx.Request.QueryString("id") & ".xml")
                    If File.Exists(sFile) Then body = File.ReadAllBytes(sFile) : ctx.Response.ContentType = "text/xml"
            End Select
            If body Is Nothing Then
                ctx.Response.StatusCode = 404
                body = {}
            End If
            ctx.Response.OutputStream.Write(body, 0, body.Length)
            ctx.Response.Close()
        Loop
    End Sub
End Module
