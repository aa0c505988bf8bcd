Public Class DraviLixTests
    Implements IDisposable

    Private ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    Private ReadOnly services As String = Directory.CreateDirectory(Path.Combine(folder, "services")).FullName
    Private ReadOnly record As String = Path.Combine(Directory.CreateDirectory(Path.Combine(folder, "deployments")).FullName, Environment.MachineName)

    ''' <summary>
    ''' Port 0 makes the OS pick a free port. Stopping releases it again, so nothing listens there,
    ''' which the last test uses as an unreachable API.
    ''' </summary>
    Private Function FreeUrl() As String
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim url As String = $"http://127.0.0.1:{CType(probe.LocalEndpoint, IPEndPoint).Port}/"
        probe.Stop()
        Return url
    End Function

    ''' <summary>
    ''' Runs DraviLix.exe as a user does here: the API stand-in started on a free port with this
    ''' host's deployment record, ZALRIRIX_API_URL pointing at it (or at apiUrl), the sc stand-in
    ''' on PATH and the services folder named. Returns what DraviLix printed.
    ''' </summary>
    Private Function RunDraviLix(Optional apiUrl As String = Nothing) As String
        Dim programs As String = AppDomain.CurrentDomain.BaseDirectory
        ' Recreated on every run, because an earlier run in the same test may already have removed
        ' it.
        File.WriteAllText(record, "")
        Dim bin As String = Directory.CreateDirectory(Path.Combine(folder, "bin")).FullName
        File.Copy(Path.Combine(programs, "sc.exe"), Path.Combine(bin, "sc"), True)
        Process.Start("chmod", $"+x ""{Path.Combine(bin, "sc")}""").WaitForExit()

        Dim url As String = FreeUrl()

        Dim api As New ProcessStartInfo(Path.Combine(programs, "HelpdeskApi.exe"), $"{url} ""{folder}""") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using server As Process = Process.Start(api)
            Try
                server.StandardOutput.ReadLine()
                Dim run As New ProcessStartInfo(Path.Combine(programs, "DraviLix.exe")) With {.UseShellExecute = False, .RedirectStandardOutput = True}
                run.EnvironmentVariables("ZALRIRIX_API_URL") = If(apiUrl, url)
                run.EnvironmentVariables("SERVICES_DIR") = services
                run.EnvironmentVariables("PATH") = bin & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH")
                Using draviLix As Process = Process.Start(run)
                    ' Reading all output before WaitForExit keeps a full pipe from blocking both
                    ' processes.
                    Dim output As String = draviLix.StandardOutput.ReadToEnd()
                    draviLix.WaitForExit()
                    ' Every run, failed ones included, must exit with 0 and report problems only
                    ' in its output.
                    Assert.Equal(0, draviLix.ExitCode)
                    Return output
                End Using
            Finally
                server.Kill()
            End Try
        End Using
    End Function

    <Fact>
    Public Sub RunningServiceIsStoppedDeletedAndItsDeploymentRemoved()
        File.WriteAllText(Path.Combine(services, "ZalriRix"), "Running")
        Dim output As String = RunDraviLix()
        Assert.Contains("Service 'ZalriRix' stopped successfully.", output)
        Assert.Contains("Successfully uninstalled ZalriRix.", output)
        Assert.EndsWith("Operation completed." & Environment.NewLine, output)
        Assert.False(File.Exists(Path.Combine(services, "ZalriRix")))
        Assert.False(File.Exists(record))
    End Sub

    <Fact>
    Public Sub StoppedServiceIsDeletedWithoutStop()
        File.WriteAllText(Path.Combine(services, "ZalriRix"), "Stopped")
        Dim output As String = RunDraviLix()
        Assert.Contains("Service 'ZalriRix' is not running.", output)
        Assert.DoesNotContain("stopped successfully", output)
        Assert.Contains("Successfully deleted service 'ZalriRix'.", output)
        Assert.False(File.Exists(Path.Combine(services, "ZalriRix")))
    End Sub

    <Fact>
    Public Sub MissingServiceIsReportedAndNothingDeletedOrSent()
        File.WriteAllText(Path.Combine(services, "Other"), "Running")
        Dim output As String = RunDraviLix()
        ' The exact match shows that nothing else was printed, and the record that is still there
        ' shows that no removal was posted.
        Assert.Equal("Service 'ZalriRix' does not exist." & Environment.NewLine & "Operation completed." & Environment.NewLine, output)
        Assert.True(File.Exists(Path.Combine(services, "Other")))
        Assert.True(File.Exists(record))
    End Sub

    <Fact>
    Public Sub FailedRemovalIsAwaitedAndReported()
        ' An API that answers every request with 404 after three seconds, so that the token
        ' fetch and the removal post take six seconds in all.
        Dim slowUrl As String = FreeUrl()
        Dim slowApi As New HttpListener()
        slowApi.Prefixes.Add(slowUrl)
        slowApi.Start()
        Task.Run(Sub()
                     Do
                         Dim context As HttpListenerContext = slowApi.GetContext()
                         Threading.Thread.Sleep(3000)
                         context.Response.StatusCode = 404
                         context.Response.Close()
                     Loop
                 End Sub)
        Try
            File.WriteAllText(Path.Combine(services, "ZalriRix"), "Running")
            Dim output As String = RunDraviLix(slowUrl)
            ' This is the message of HttpClient's EnsureSuccessStatusCode; it is printed only if
            ' DraviLix waited for the slow answers.
            Assert.Contains("Error removing deployment: Response status code does not indicate success: 404", output)
            Assert.DoesNotContain("Successfully uninstalled", output)
        Finally
            ' Closing the listener makes the pending GetContext throw, which ends the background
            ' loop.
            slowApi.Close()
        End Try

        ' An API that can't be reached.
        File.WriteAllText(Path.Combine(services, "ZalriRix"), "Running")
        Dim unreachable As String = RunDraviLix(FreeUrl())
        Assert.Contains("Error removing deployment: ", unreachable)
        Assert.EndsWith("Operation completed." & Environment.NewLine, unreachable)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Deleted recursively, including the services, bin, tickets and deployments folders.
        Directory.Delete(folder, True)
    End Sub
End Class
