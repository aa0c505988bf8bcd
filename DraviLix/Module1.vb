Imports System.Net.Http
Imports System.Text
Imports Newtonsoft.Json
Imports System.ServiceProcess
Imports System.Net.NetworkInformation

Module Module1
    ''' <summary>
    ''' Replaced with a new client on each UpdateDBAsync call and used only for the removal post.
    ''' </summary>
    Private httpClient As HttpClient
    ''' <summary>
    ''' Filled from the token endpoint's response body and sent as the "auth" header on the removal
    ''' post. It keeps its earlier value, Nothing at first, if the token fetch throws.
    ''' </summary>
    Public regApiToken As String
    Sub Main()
        Dim serviceName As String = "ZalriRix"
        ' The status is queried and the stop attempted only when a service with this name is
        ' installed.
        If ServiceExists(serviceName) Then
            Dim service As New ServiceController(serviceName)

            ' Stop the service if it is running
            If service.Status = ServiceControllerStatus.Running Then
                ' A failed or timed-out stop is only printed, and deletion still goes ahead.
                Try
                    service.Stop()
                    ' The wait ends with an error if the service has not stopped in 30 seconds.
                    service.WaitForStatus(ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(30))
                    Console.WriteLine($"Service '{serviceName}' stopped successfully.")
                Catch ex As Exception
                    Console.WriteLine($"Error stopping service '{serviceName}': {ex.Message}")
                End Try
            Else
                Console.WriteLine($"Service '{serviceName}' is not running.")
            End If

            ' Delete the service
            DeleteService(serviceName)
            ' DeleteService prints its own outcome and raises nothing when sc fails, so this line
            ' runs either way.
            Console.WriteLine($"Attempted to delete service '{serviceName}'.")
        Else
            Console.WriteLine($"Service '{serviceName}' does not exist.")
        End If

        Console.WriteLine("Operation completed.")
    End Sub

    Private Function ServiceExists(serviceName As String) As Boolean
        ' Scans every installed service and compares by service name, ignoring case. It returns
        ' False when none match.
        Dim services As ServiceController() = ServiceController.GetServices()
        For Each service As ServiceController In services
            If service.ServiceName.Equals(serviceName, StringComparison.OrdinalIgnoreCase) Then
                Return True
            End If
        Next
        Return False
    End Function
    Private Sub DeleteService(serviceName As String)
        ' Runs the sc tool with "delete <name>". The exit code decides the outcome: 0 leads to the
        ' removal report, and any other code prints sc's error stream.
        Dim startInfo As New ProcessStartInfo()
        startInfo.FileName = "sc"
        startInfo.Arguments = $"delete {serviceName}"
        startInfo.UseShellExecute = False
        startInfo.RedirectStandardOutput = True
        startInfo.RedirectStandardError = True

        Using process As Process = Process.Start(startInfo)
            process.WaitForExit()
            Dim output As String = process.StandardOutput.ReadToEnd()
            Dim errorOutput As String = process.StandardError.ReadToEnd()

            If process.ExitCode = 0 Then
                'send remove deployment to api
                Dim removal As Task = UpdateDBAsync()
                Console.WriteLine($"Successfully deleted service '{serviceName}'.")
                ' Control comes back here at the first Await of UpdateDBAsync. The process waits
                ' for the token fetch and the removal post, and reports a failed removal.
                Try
                    ' Wait wraps any failure of UpdateDBAsync in an AggregateException. For
                    ' example, a non-success status on the removal post surfaces here as the inner
                    ' exception.
                    removal.Wait()
                    Console.WriteLine($"Successfully uninstalled ZalriRix.")
                Catch ex As AggregateException
                    Console.WriteLine($"Error removing deployment: {ex.InnerException.Message}")
                End Try
            Else
                Console.WriteLine($"Error deleting service: {errorOutput}")
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Takes the first Ethernet or Wi-Fi adapter in enumeration order, whether or not it is up. It
    ''' returns hex digits without separators, such as "001A2B3C4D5E", or an empty string when no
    ''' adapter matches.
    ''' </summary>
    Private Function GetMacAddress() As String
        Dim macAddress As String = String.Empty
        Dim nics() As NetworkInterface = NetworkInterface.GetAllNetworkInterfaces()

        For Each adapter As NetworkInterface In nics
            If adapter.NetworkInterfaceType = NetworkInterfaceType.Ethernet OrElse adapter.NetworkInterfaceType = NetworkInterfaceType.Wireless80211 Then
                macAddress = adapter.GetPhysicalAddress().ToString()
                Exit For
            End If
        Next
        Return macAddress
    End Function

    Private Async Function UpdateDBAsync() As Task
        ' init http client
        Dim apiUrl As String = If(Environment.GetEnvironmentVariable("ZALRIRIX_API_URL"), "https://api.vendor.example/")
        Dim remove_uri = apiUrl + "zalririx-remove"
        ' Sends the machine name in a "computerName" header. Any failure of the token fetch is
        ' swallowed, so the removal post still runs.
        Using client As New HttpClient()
            client.DefaultRequestHeaders.Add("computerName", Environment.MachineName)
            Try
                Dim response = Await client.GetAsync(apiUrl + "zalririx-token")
                regApiToken = Await response.Content.ReadAsStringAsync
            Catch ex As Exception
            End Try
        End Using

        Dim macAddress As String = GetMacAddress()
        ' Produces a body such as {"hostname":"PC1","macAddress":"001A2B3C4D5E"}.
        Dim jsonStringRegistry As String = JsonConvert.SerializeObject(New With {.hostname = Environment.MachineName, .macAddress = macAddress})
        Dim jsonContentRemove As New StringContent(jsonStringRegistry, Encoding.UTF8, "application/json")
        httpClient = New HttpClient()
        httpClient.DefaultRequestHeaders.Clear()
        httpClient.DefaultRequestHeaders.Add("auth", regApiToken)
        Dim responseCheck As HttpResponseMessage = Await httpClient.PostAsync(remove_uri, jsonContentRemove)
        ' A non-2xx status throws here and faults the returned task.
        responseCheck.EnsureSuccessStatusCode()
    End Function
End Module
