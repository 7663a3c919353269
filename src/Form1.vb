Imports System.Net
Imports System.IO
Imports System.Web
Imports System.Text
Public Class Form1
    Public Ver As String = "2.0"
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            ' RunWorkerAsync throws while the worker is still busy, which is reported as a task
            ' already running.
            CreateUrl.RunWorkerAsync()
        Catch ex As Exception
            Ts.Text = "任务执行中"
        End Try

    End Sub
    ''' <summary>
    ''' Returns the text between the first StartStr and the next EndStr, or "" if either is absent;
    ''' CutData("a[b]c", "[", "]") gives "b".
    ''' </summary>
    Function CutData(ByVal Content As String, ByVal StartStr As String, ByVal EndStr As String) As String
        Dim MyArray() As String
        MyArray = Split(Content, StartStr, 2)
        If MyArray.Length < 2 Then Return ""
        Content = MyArray(1)
        MyArray = Split(Content, EndStr, 2)
        If MyArray.Length < 2 Then Return ""
        Return MyArray(0)
    End Function

    Function UrlEncode(ByVal Str As String) As String
        Return HttpUtility.UrlEncode(Str, Encoding.GetEncoding("GB2312"))
    End Function

    Private Sub TextBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.Click
        TextBox1.SelectAll()
    End Sub

    Private Sub TextBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.Click
        TextBox2.SelectAll()
    End Sub

    Private Sub CreateUrl_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles CreateUrl.DoWork
        Dim Url As String = TextBox1.Text
        TextBox2.Text = ""
        Ts.Text = "正在执行转换，请耐性等待"
        Dim ResultUrl As String = CreatShortUrl(Url)
        TextBox2.Text = ResultUrl
        e.Result = ResultUrl
    End Sub
    Function CreatShortUrl(ByVal Url As String) As String
        Dim HTTP As New WebClient
        Dim ResultUrl As String = ""


        If Url = "" Then
            Ts.Text = "网址不能为空"
            Return "网址不能为空"
        End If

        If Not Url.ToLower.Contains("http://") Then
            Ts.Text = "输入网址必须带http://，转换任务终止"
            Return "网址格式错误"
        End If

        Dim Link As Uri = Nothing
        If Uri.TryCreate(Url.Trim, UriKind.Absolute, Link) AndAlso (Link.Host = "t.cn" Or Link.Host = "s8.hk") Then
            Ts.Text = "这个已经是短连接了，不需要转换"
            Return Url
        End If

        ' Branches match substrings of the editable combo text; with no match the result is "".
        If ComboBox1.Text.Contains("新浪") Then
            Dim JsStr As String
            Dim UrlId As String = HTTP.DownloadString("http://www.calsavio.com/surl/api.php?action=add&stype=t&url=" & UrlEncode(Url))
            JsStr = HTTP.DownloadString("http://api.t.sina.com.cn/short_url/shorten.json?source=YOUR_SINA_APP_KEY&url_long=" & UrlEncode("http://www.calsavio.com/surl/to.php?id=" & UrlId))
            ResultUrl = CutData(JsStr, "url_short"":""", """")

        End If
        If ComboBox1.Text.Contains("百度") Then
            Dim JsStr As String
            Dim UrlId As String = HTTP.DownloadString("http://www.calsavio.com/surl/api.php?action=add&stype=b&url=" & UrlEncode(Url))
            JsStr = HTTP.DownloadString("http://api.t.sina.com.cn/short_url/shorten.json?source=YOUR_SINA_APP_KEY&url_long=" & UrlEncode("http://www.calsavio.com/surl/to.php?id=" & UrlId))
            ResultUrl = CutData(JsStr, "url_short"":""", """")
            Dim Html As WebModule.WebReqInfo
            Html.Url = "http://beidou.baidu.com/tool/createTinyUrl.action"
            Html.PostData = "url=http%3A%2F%2Fclick.sina.com.cn%2Fadfrontc%3Fs%3D60012%26c%3D20103%26w%3D10%26h%3D10%26p%3D1%26url%3D" & ResultUrl.Replace("/", "\") & "%26bd_cpro_prev%3D%257Btype%253A1%252Ctip%253A0%252Ctitle%253A%2522%25E8%25BF%2599%25E9%2587%258C%25E6%2598%25BE%25E7%25A4%25BA%25E6%2582%25A8%25E7%259A%2584%25E6%258E%25A8%25E5%25B9%25BF%25E6%25A0%2587%25E9%25A2%2598%2522%252Cdes%253A%2522%25E8%25BF%2599%25E9%2587%258C%25E6%2598%25BE%25E7%25A4%25BA%25E5%2588%259B%25E6%2584%258F%25E7%259A%2584%25E7%25AC%25AC%25E4%25B8%2580%25E8%25A1%258C%2520%25E8%25BF%2599%25E9%2587%258C%25E6%2598%25BE%25E7%25A4%25BA%25E5%2588%259B%25E6%2584%258F%25E7%259A%2584%25E7%25AC%25AC%25E4%25BA%258C%25E8%25A1%258C%2522%252ClinkUrl%253A%2522http%253A%252F%252Fe.baidu.com%2522%252CshowUrl%253A%2522http%253A%252F%252Fe.baidu.com%2522%252CimgWidth%253A%2522760%2522%252CimgHeight%253A%252290%2522%252CimgUrl%253A%2522http%253A%252F%252Fwm.baidu.com%252Fpreview%252Fdefault_img_unit%252Ffix%252F760x90.jpg%2522%252CimgTitle%253A%2522%2522%257D"
            Html = WebModule.WebReq(Html)
            ResultUrl = CutData(Html.Content, """tinyUrl"":""", """").Replace("\", "")

        End If

        If ComboBox1.Text.Contains("缩吧") Then
            Dim UrlId As String = HTTP.DownloadString("http://www.calsavio.com/surl/api.php?action=add&stype=s&url=" & UrlEncode(Url))
            ResultUrl = HTTP.DownloadString("http://s8.hk/api/s?u=" & UrlEncode("http://www.calsavio.com/surl/to.php?id=" & UrlId))

        End If

        Return ResultUrl
    End Function

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Lets the BackgroundWorker handlers write to Ts, TextBox2 and Button3 straight from
        ' worker threads without a cross-thread exception.
        Control.CheckForIllegalCrossThreadCalls = False
        ServicePointManager.DefaultConnectionLimit = 512
        Try
            UpdateCheck.RunWorkerAsync()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub CreateUrl_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles CreateUrl.RunWorkerCompleted
        Try
            ' Clipboard.SetText throws on an empty or null result, so the success message is
            ' skipped then.
            Clipboard.SetText(e.Result)
            Ts.Text = ComboBox1.Text & "短连接：" & e.Result & "生成成功，并复制到剪贴板"
        Catch ex As Exception
            If e.Error IsNot Nothing Then Ts.Text = e.Error.Message
        End Try

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Try
            Clipboard.SetText(TextBox2.Text)
            Ts.Text = "复制成功"
        Catch ex As Exception
        End Try

    End Sub

    Private Sub UpdateCheck_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles UpdateCheck.DoWork
        Dim http As New WebClient
        Dim str As String = http.DownloadString("http://www.calsavio.com/surl/api.php?action=GetVer")
        ' Any difference from Ver, not only a higher number, triggers the prompt.
        If str <> Ver Then
            Dim re As MsgBoxResult = MsgBox("软件已经有新的版本，是否下载最新版本", MsgBoxStyle.YesNo)
            If re = MsgBoxResult.Yes Then
                System.Diagnostics.Process.Start("http://www.calsavio.com/surl/强人短网址生成器.exe")
            End If
        End If

    End Sub

    Private Sub ToolStripStatusLabel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripStatusLabel1.Click
        System.Diagnostics.Process.Start("http://help.example/surl")
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Button3.Text = "批量生成" Then
            Button1.Enabled = False
            Button3.Text = "停止转换"
            Try
                ' On cancel the FileName is cleared, so the worker reports the read error in Ts
                ' instead of converting an earlier file again.
                If OFD.ShowDialog() <> DialogResult.OK Then OFD.FileName = ""
                BatCreatUrl.RunWorkerAsync()
            Catch ex As Exception
                Button1.Enabled = True
                Button3.Text = "批量生成"
                Ts.Text = ex.Message
            End Try
        Else
            Ts.Text = "批量转换中止"
            Button3.Text = "批量生成"
        End If

    End Sub

    Private Sub BatCreatUrl_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BatCreatUrl.DoWork
        Dim Txtdata() As String, Index As Integer, filename As String
        Try
            Txtdata = File.ReadAllLines(OFD.FileName)
        Catch ex As Exception
            Ts.Text = ex.Message
            Exit Sub
        End Try
        ' Replaces every ".txt" in the path in any case, e.g. "C:\a.TXT" becomes "C:\a_短网址.txt".
        filename = Replace(OFD.FileName, ".txt", "_短网址.txt", , , CompareMethod.Text)
        Try
            ' Results are appended line by line, so an old result file is removed first; a failed
            ' delete is ignored.
            File.Delete(filename)
        Catch ex As Exception

        End Try
        For Index = 0 To Txtdata.Length - 1
            ' Pressing Button3 again sets its text back to "批量生成", so the loop exits before the
            ' next line; the request already in progress still finishes.
            If Button3.Text <> "停止转换" Then Exit Sub
            Ts.Text = "数据转换中：" & Index + 1 & "/" & Txtdata.Length
            Dim resurl As String = CreatShortUrl(Txtdata(Index))
            ' Pauses 1500 ms after each request, so 100 lines take at least 150 seconds.
            Threading.Thread.Sleep(1500)
            ' Writes one output line per input line, including messages such as "网址格式错误", so line
            ' n of the result file matches line n of the source.
            File.AppendAllText(filename, resurl & vbNewLine)
        Next
        Ts.Text = "批量转换完成"
    End Sub

    Private Sub BatCreatUrl_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BatCreatUrl.RunWorkerCompleted
        Button1.Enabled = True
        Button1.Text = "生成"
        Button3.Text = "批量生成"
        If e.Error IsNot Nothing Then Ts.Text = e.Error.Message
    End Sub
End Class
