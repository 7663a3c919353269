Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit

' Runs the stand-in for the URL services on a free loopback port and points requests at it.
Public Class Services
    Implements IDisposable

    ''' <summary>
    ''' Base address of UrlServices; StartTests passes it to the started program as http_proxy.
    ''' </summary>
    Public ReadOnly Proxy As String
    Private ReadOnly Stub As Process

    Public Sub New()
        ' Port 0 lets the system pick a free loopback port, which is released again and handed to
        ' UrlServices.
        Dim Probe As New TcpListener(IPAddress.Loopback, 0)
        Probe.Start()
        Dim Port As Integer = CType(Probe.LocalEndpoint, IPEndPoint).Port
        Probe.Stop()
        Proxy = "http://127.0.0.1:" & Port
        ' Only the port is passed, so UrlServices announces its default version.
        Stub = Process.Start(New ProcessStartInfo("mono", """" & Bin("UrlServices.exe") & """ " & Port) With {.UseShellExecute = False})
        ' Sends every WebRequest in this process that uses the default proxy to UrlServices.
        WebRequest.DefaultWebProxy = New WebProxy(Proxy)
        ' Polls up to 100 times, 100 ms apart, until UrlServices accepts a connection; the
        ' constructor returns even if it never does.
        For Attempt = 1 To 100
            Try
                Using Client As New TcpClient("127.0.0.1", Port)
                End Using
                Exit For
            Catch ex As SocketException
                Thread.Sleep(100)
            End Try
        Next
    End Sub

    Public Shared Function Bin(ByVal Name As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Name)
    End Function

    ' Pumps the form's messages until the worker has finished and its completed event has run.
    Public Shared Sub Wait(ByVal Worker As System.ComponentModel.BackgroundWorker)
        Dim Limit As Date = Now.AddSeconds(60)
        Do While Worker.IsBusy AndAlso Now < Limit
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        ' One more pump after the worker stops lets its posted completed event run before
        ' returning.
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Stub.Kill()
    End Sub
End Class

<CollectionDefinition("services")>
Public Class ServicesCollection
    Implements ICollectionFixture(Of Services)
End Class
