' Stand-in for the Windows service manager's System.ServiceProcess, which Mono lacks off Windows.
' The services live in the folder that the environment variable SERVICES_DIR names: a file per
' service, named as the service, holding its status (Running, Stopped, ...).
Public Enum ServiceControllerStatus
    Stopped = 1
    StartPending = 2
    StopPending = 3
    Running = 4
    ContinuePending = 5
    PausePending = 6
    Paused = 7
End Enum

Public Class ServiceController
    Public ReadOnly Property ServiceName As String

    Public Sub New(name As String)
        ServiceName = name
    End Sub

    Public Shared Function GetServices() As ServiceController()
        Return Directory.GetFiles(Environment.GetEnvironmentVariable("SERVICES_DIR")).Select(Function(file) New ServiceController(Path.GetFileName(file))).ToArray()
    End Function

    Private ReadOnly Property StatusFile As String
        Get
            Return Path.Combine(Environment.GetEnvironmentVariable("SERVICES_DIR"), ServiceName)
        End Get
    End Property

    Public ReadOnly Property Status As ServiceControllerStatus
        Get
            Return CType([Enum].Parse(GetType(ServiceControllerStatus), File.ReadAllText(StatusFile).Trim()), ServiceControllerStatus)
        End Get
    End Property

    Public Sub [Stop]()
        File.WriteAllText(StatusFile, ServiceControllerStatus.Stopped.ToString())
    End Sub

    Public Sub WaitForStatus(desiredStatus As ServiceControllerStatus, timeout As TimeSpan)
        Dim waited As Stopwatch = Stopwatch.StartNew()
        While Status <> desiredStatus
            If waited.Elapsed > timeout Then Throw New TimeoutException("Time out has expired and the operation has not been completed.")
            Threading.Thread.Sleep(250)
        End While
    End Sub
End Class
