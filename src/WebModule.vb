' Sends form-encoded POST requests and pulls text out of the responses. WebReq posts a
' WebReqInfo's PostData to its Url and returns a copy holding the response body and cookie
' container. Passing that copy into the next call keeps the session's cookies. CutData then
' extracts the text between two markers in the returned body.
Imports System.Net
Imports System.Text
Imports System.IO

Module WebModule

    Public Structure WebReqInfo
        Dim Cookies As CookieContainer
        Dim Content As String
        Dim PostData As String
        Dim Url As String
        Dim Encode As Encoding
        Dim CheckCodeUrl As String
        Dim CheckCode As String
        Dim ReUrl As String
        Dim u As String
        Dim t As String
        Dim tb As String
        Dim Index As String
    End Structure

    ''' <summary>
    ''' Only Cookies, PostData and Url are read, and the other fields pass through unchanged; Encode
    ''' is ignored because UTF-8 is fixed.
    ''' </summary>
    Function WebReq(ByVal W As WebReqInfo) As WebReqInfo

        Dim data As Byte()
        Dim enc As Encoding
        Dim httpReq As HttpWebRequest
        Dim reader As StreamReader
        Dim reqstream As Stream
        Dim webResp As HttpWebResponse
        Dim Cookie As New CookieContainer

        Dim ResStr As String

        ' This setting is process-wide, so it also affects every later request made through
        ' ServicePointManager.
        ServicePointManager.Expect100Continue = False

        '设置Cookies
        If W.Cookies IsNot Nothing Then Cookie = W.Cookies

        '设置Post数据
        enc = Encoding.GetEncoding("UTF-8")
        ' PostData must not be Nothing, or GetBytes throws.
        data = enc.GetBytes(W.PostData)

        '请求头设置
        httpReq = CType(WebRequest.Create(W.Url), HttpWebRequest)
        httpReq.Method = "POST"
        httpReq.KeepAlive = True
        httpReq.CookieContainer = Cookie
        httpReq.ContentType = "application/x-www-form-urlencoded"
        httpReq.Referer = "http://beidou.baidu.com/tool/unitPreview.action?userId"
        httpReq.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 6.1; ru; rv:1.9.2.3) Gecko/20100401 Firefox/4.0 (.NET CLR 3.5.30729)"
        ' This is a byte count, not a character count: "a中" gives 4 UTF-8 bytes.
        httpReq.ContentLength = data.Length

        '输入Post数据
        reqstream = httpReq.GetRequestStream()
        reqstream.Write(data, 0, data.Length)
        reqstream.Close()

        '获取响应并读取返回的数据
        webResp = CType(httpReq.GetResponse, HttpWebResponse)
        Cookie.Add(webResp.Cookies)

        reader = New StreamReader(webResp.GetResponseStream, System.Text.Encoding.GetEncoding("UTF-8"))
        ResStr = reader.ReadToEnd
        reader.Close()
        webResp.Close()

        W.Cookies = Cookie
        W.Content = ResStr

        Return W

    End Function

    Public Function CutData(ByVal Content As String, ByVal StartStr As String, ByVal EndStr As String) As String

        ' The limit of 2 splits only at the first match, so "x<b>c</b>y" with "<b>" and "</b>"
        ' gives "c".
        Dim Arr() As String = Split(Content, StartStr, 2)

        If Arr.Length < 2 Then Return ""

        Content = Arr(1)

        Arr = Split(Content, EndStr, 2)

        ' A missing marker returns "", which looks the same as an empty match.
        If Arr.Length < 2 Then Return ""

        Return Arr(0)

    End Function

End Module
