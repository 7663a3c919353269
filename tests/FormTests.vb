Imports System.IO
Imports System.Net
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit
Imports 强人短网址生成器

<Collection("services")>
Public Class FormTests
    Public Sub New()
        ' Installing a Windows Forms synchronization context on the test thread makes each
        ' BackgroundWorker started here post its completed event back to this thread, where
        ' Services.Wait pumps it with Application.DoEvents; without it those events would run on
        ' pool threads.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
    End Sub

    ''' <summary>
    ''' Waits for the form's UpdateCheck worker so its work on the form has finished before a test
    ''' starts acting.
    ''' </summary>
    Private Shared Function Opened() As Form1
        Dim Form As New Form1
        Form.Show()
        Services.Wait(Form.UpdateCheck)
        Return Form
    End Function

    ''' <summary>
    ''' Drives the form the way a user does: puts the long URL into TextBox1, clicks Button1, waits
    ''' for the CreateUrl worker and its completed handler, then reads the result from TextBox2.
    ''' </summary>
    Private Shared Function Generate(ByVal Form As Form1, ByVal Url As String) As String
        Form.TextBox1.Text = Url
        Form.Button1.PerformClick()
        Services.Wait(Form.CreateUrl)
        Return Form.TextBox2.Text
    End Function

    ' Follows the redirects of Url through the stand-in and returns where they end.
    Private Shared Function Follow(ByVal Url As String) As String
        ' Requests go through WebRequest.DefaultWebProxy, which the Services constructor sets, so
        ' short hosts such as t.cn reach UrlServices. At most five hops are followed, and
        ' automatic redirects are off so each Location header can be read. A reply without
        ' Location, or an error status such as the 404 that UrlServices gives for unknown URLs,
        ' ends the loop and returns the last URL reached.
        For Hop = 1 To 5
            Dim Req As HttpWebRequest = WebRequest.Create(Url)
            Req.AllowAutoRedirect = False
            Try
                Using Resp As WebResponse = Req.GetResponse()
                    If Resp.Headers("Location") Is Nothing Then Exit For
                    Url = Resp.Headers("Location")
                End Using
            Catch ex As WebException
                Exit For
            End Try
        Next
        Return Url
    End Function

    <Fact>
    Public Sub SinaGivesShortUrlThatLeadsBack()
        Using Form = Opened()
            ' The query with two parameters checks that the whole long URL reaches the service
            ' intact, because Follow must lead back to exactly this string.
            Dim ShortUrl = Generate(Form, "http://example.com/a?x=1&y=2")
            Assert.StartsWith("http://t.cn/", ShortUrl)
            Assert.Equal(ShortUrl, Clipboard.GetText())
            Assert.Equal("新浪(t.cn)短连接：" & ShortUrl & "生成成功，并复制到剪贴板", Form.Ts.Text)
            Assert.Equal("http://example.com/a?x=1&y=2", Follow(ShortUrl))
            ' UrlServices hands out a new code from its counter on every request, so a second long
            ' URL must get a different short URL.
            Assert.NotEqual(ShortUrl, Generate(Form, "http://example.com/b"))
        End Using
    End Sub

    <Fact>
    Public Sub BaiduPostsForDwzShortUrl()
        Using Form = Opened()
            Form.ComboBox1.Text = "百度"
            Dim ShortUrl = Generate(Form, "http://example.com/c")
            Assert.StartsWith("http://dwz.cn/", ShortUrl)
            ' The dwz.cn reply is JSON with escaped slashes ("\/"), so a backslash in the result
            ' means they were not unescaped.
            Assert.DoesNotContain("\", ShortUrl)
        End Using
    End Sub

    <Fact>
    Public Sub SuobaGivesS8ShortUrl()
        Using Form = Opened()
            Form.ComboBox1.Text = "缩吧"
            Assert.StartsWith("http://s8.hk/", Generate(Form, "http://example.com/d"))
        End Using
    End Sub

    <Fact>
    Public Sub CreatShortUrlChecksItsInput()
        Using Form = Opened()
            Assert.Equal("网址不能为空", Form.CreatShortUrl(""))
            Assert.Equal("网址格式错误", Form.CreatShortUrl("example.com/e"))
            ' URLs already on t.cn or s8.hk come back unchanged.
            Assert.Equal("http://t.cn/abc", Form.CreatShortUrl("http://t.cn/abc"))
            Assert.Equal("http://s8.hk/abc", Form.CreatShortUrl("http://s8.hk/abc"))
            ' The host "example.net.cn" contains "t.cn" as a substring, yet it must still be
            ' shortened.
            Assert.StartsWith("http://t.cn/", Form.CreatShortUrl("http://example.net.cn/e"))
            Form.ComboBox1.Text = "其他"
            Assert.Equal("", Form.CreatShortUrl("http://example.com/e"))
        End Using
    End Sub

    <Fact>
    Public Sub CopyPutsShortUrlOnClipboard()
        Using Form = Opened()
            Form.TextBox2.Text = "http://t.cn/copied"
            Form.Button2.PerformClick()
            Assert.Equal("http://t.cn/copied", Clipboard.GetText())
            Assert.Equal("复制成功", Form.Ts.Text)
        End Using
    End Sub

    <Fact>
    Public Sub BatchConvertsEachLineAndStops()
        ' A randomly named temp folder keeps runs from sharing files.
        Dim Folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Folder)
        Dim Source = Path.Combine(Folder, "urls.txt")
        Dim Result = Path.Combine(Folder, "urls_短网址.txt")
        ' The middle line has no scheme, so its output line is the format error; each input line
        ' yields one output line, in order.
        File.WriteAllLines(Source, {"http://example.com/1", "example.com/2", "http://example.com/3"})
        Using Form = Opened()
            Form.OFD.FileName = Source
            ' Button3 is given the text it shows during a run because the worker is started
            ' directly rather than by clicking; the worker is expected to restore "批量生成".
            Form.Button3.Text = "停止转换"
            Form.BatCreatUrl.RunWorkerAsync()
            Services.Wait(Form.BatCreatUrl)
            Dim Lines = File.ReadAllLines(Result)
            Assert.Equal(3, Lines.Length)
            Assert.StartsWith("http://t.cn/", Lines(0))
            Assert.Equal("网址格式错误", Lines(1))
            Assert.StartsWith("http://t.cn/", Lines(2))
            Assert.Equal("批量转换完成", Form.Ts.Text)
            Assert.Equal("批量生成", Form.Button3.Text)

            Form.Button3.Text = "停止转换"
            Form.BatCreatUrl.RunWorkerAsync()
            ' Waits until the status shows the conversion has begun, or the worker has already
            ' ended, so the click on Button3 lands during the run.
            Do Until Form.Ts.Text.StartsWith("数据转换中") OrElse Not Form.BatCreatUrl.IsBusy
                Thread.Sleep(10)
            Loop
            Form.Button3.PerformClick()
            Services.Wait(Form.BatCreatUrl)
            Assert.Single(File.ReadAllLines(Result))
            Assert.Equal("批量转换中止", Form.Ts.Text)

            ' An upper-case extension still gets its own result file; the source stays.
            Form.OFD.FileName = Path.Combine(Folder, "LIST.TXT")
            File.WriteAllLines(Form.OFD.FileName, {"http://example.com/4"})
            Form.Button3.Text = "停止转换"
            Form.BatCreatUrl.RunWorkerAsync()
            Services.Wait(Form.BatCreatUrl)
            Assert.Equal({"http://example.com/4"}, File.ReadAllLines(Form.OFD.FileName))
            Assert.StartsWith("http://t.cn/", File.ReadAllLines(Path.Combine(Folder, "LIST_短网址.txt"))(0))
        End Using
    End Sub

    <Fact>
    Public Sub CutDataNeedsBothEnds()
        Using Form As New Form1
            ' CutData returns the text between the first start marker and the end marker after it;
            ' if either marker is missing the result is empty.
            Assert.Equal("b", Form.CutData("a[b]c[d]", "[", "]"))
            Assert.Equal("", Form.CutData("a b]c", "[", "]"))
            Assert.Equal("", Form.CutData("a[b c", "[", "]"))
        End Using
        ' WebModule has its own CutData, which must behave the same way.
        Assert.Equal("b", WebModule.CutData("a[b]c[d]", "[", "]"))
        Assert.Equal("", WebModule.CutData("a b]c", "[", "]"))
        Assert.Equal("", WebModule.CutData("a[b c", "[", "]"))
    End Sub
End Class
