Imports System.Diagnostics
Imports System.Threading
Imports Xunit

<Collection("services")>
Public Class StartTests
    Private ReadOnly Services As Services

    Public Sub New(ByVal Services As Services)
        Me.Services = Services
    End Sub

    <Fact>
    Public Sub ProgramOpensItsWindowAndKeepsRunning()
        ' part.exe is started under Mono from the test output folder, with both output streams
        ' redirected.
        Dim Info As New ProcessStartInfo("mono", """" & Services.Bin("part.exe") & """") With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Info.EnvironmentVariables("http_proxy") = Services.Proxy
        Using Program As Process = Process.Start(Info)
            ' Reading both streams asynchronously keeps the child from blocking on a full pipe
            ' during the wait.
            Dim Output = Program.StandardOutput.ReadToEndAsync()
            Dim Errors = Program.StandardError.ReadToEndAsync()
            Thread.Sleep(6000)
            ' If the program is still running after six seconds, the test passes; the error text
            ' becomes the failure message otherwise.
            Dim Running As Boolean = Not Program.HasExited
            If Running Then Program.Kill()
            Program.WaitForExit()
            Assert.True(Running, Errors.Result)
            Assert.DoesNotContain("Exception", Output.Result & Errors.Result)
        End Using
    End Sub
End Class
