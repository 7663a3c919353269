' Stand-in for the outside URL services that Form1 calls (www.calsavio.com, api.t.sina.com.cn,
' t.cn, beidou.baidu.com, dwz.cn and s8.hk), which can't be reached from here. It is an HTTP
' proxy on this machine: run it as "UrlServices PORT [VERSION]" and point http_proxy at
' http://127.0.0.1:PORT. It hands out a new short code for each long URL, keeps them in memory,
' redirects each short URL to its long one, announces VERSION (2.0 by default) and answers 404
' to anything else.
Imports System.Collections.Generic
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Web

Module UrlServices

    Dim Ver As String = "2.0"
    Dim Count As Integer
    ' Short URL -> the URL it redirects to.
    Dim Links As New Dictionary(Of String, String)

    Sub Main(ByVal Args() As String)
        If Args.Length > 1 Then Ver = Args(1)
        Dim Listener As New HttpListener
        Listener.Prefixes.Add("http://*:" & Args(0) & "/")
        Listener.Start()
        Do
            Dim Ctx As HttpListenerContext = Listener.GetContext()
            Try
                Answer(Ctx.Request, Ctx.Response)
            Catch ex As Exception
                Ctx.Response.StatusCode = 500
            End Try
            Ctx.Response.Close()
        Loop
    End Sub

    ' Stores Target under a new short URL made of Prefix and a new code, and returns the code.
    Function Store(ByVal Prefix As String, ByVal Target As String) As String
        Count += 1
        Links(Prefix & Count) = Target
        Return Count.ToString()
    End Function

    Sub Answer(ByVal Req As HttpListenerRequest, ByVal Resp As HttpListenerResponse)
        ' Form1.UrlEncode encodes the query in GB2312.
        Dim Q = HttpUtility.ParseQueryString(Req.Url.Query, Encoding.GetEncoding("GB2312"))
        Dim Body As String = Nothing
        ' Mono puts the listener's port into Req.Url, so the short URL is made without it.
        Dim ShortUrl As String = "http://" & Req.Url.Host & Req.Url.PathAndQuery
        Select Case Req.Url.Host & Req.Url.AbsolutePath
            Case "www.calsavio.com/surl/api.php"
                If Q("action") = "GetVer" Then Body = Ver
                If Q("action") = "add" AndAlso Q("url") IsNot Nothing Then Body = Store("http://www.calsavio.com/surl/to.php?id=", Q("url"))
            Case "api.t.sina.com.cn/short_url/shorten.json"
                If Q("url_long") IsNot Nothing Then Body = "[{""url_short"":""http://t.cn/" & Store("http://t.cn/", Q("url_long")) & """}]"
            Case "beidou.baidu.com/tool/createTinyUrl.action"
                Dim Form = HttpUtility.ParseQueryString(New StreamReader(Req.InputStream, Encoding.UTF8).ReadToEnd(), Encoding.UTF8)
                If Form("url") IsNot Nothing Then Body = "{""tinyUrl"":""http:\/\/dwz.cn\/" & Store("http://dwz.cn/", Form("url")) & """}"
            Case "s8.hk/api/s"
                If Q("u") IsNot Nothing Then Body = "http://s8.hk/" & Store("http://s8.hk/", Q("u"))
        End Select
        If Body Is Nothing AndAlso Links.ContainsKey(ShortUrl) Then
            Resp.Redirect(Links(ShortUrl))
        ElseIf Body Is Nothing Then
            Resp.StatusCode = 404
        Else
            Dim Data As Byte() = Encoding.UTF8.GetBytes(Body)
            Resp.ContentType = "text/plain; charset=utf-8"
            Resp.OutputStream.Write(Data, 0, Data.Length)
        End If
    End Sub

End Module
