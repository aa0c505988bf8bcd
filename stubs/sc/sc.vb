' Stand-in for the Windows service control tool sc, on the services folder of the
' System.ServiceProcess stand-in (SERVICES_DIR). Only "sc delete NAME" is served.
Module sc
    Function Main(args As String()) As Integer
        Dim serviceFile As String = Path.Combine(Environment.GetEnvironmentVariable("SERVICES_DIR"), args(1))
        If args(0) <> "delete" OrElse Not File.Exists(serviceFile) Then
            Console.Error.WriteLine("[SC] OpenService FAILED 1060:" & Environment.NewLine & Environment.NewLine & "The specified service does not exist as an installed service.")
            Return 1060
        End If
        File.Delete(serviceFile)
        Console.WriteLine("[SC] DeleteService SUCCESS")
        Return 0
    End Function
End Module
