' Stand-in for the helpdesk and vendor API that ZalriRix (api.support.example) and DraviLix
' (api.vendor.example) call: one server for both, on this machine, with its data in a folder.
' Usage: HelpdeskApi.exe http://127.0.0.1:8080/ DATA_FOLDER
'   alert.txt       the alert that zalririx-alert answers (404 where it is missing)
'   contacts.txt    the known contact emails, one a line
'   tickets/N.json  the tickets saved, numbered from 1
'   deployments/H   the deployment record of host H
Module HelpdeskApi
    Private ReadOnly tokens As New HashSet(Of String)

    Sub Main(args As String())
        Dim listener As New HttpListener()
        listener.Prefixes.Add(args(0))
        listener.Start()
        Console.WriteLine($"Listening on {args(0)}")
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim body As String = ""
            Dim status As Integer = Answer(context.Request, args(1), body)
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(body)
            context.Response.StatusCode = status
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
            Console.WriteLine($"{context.Request.HttpMethod} {context.Request.Url.AbsolutePath} {status}")
        Loop
    End Sub

    Private Function Answer(request As HttpListenerRequest, dataFolder As String, ByRef body As String) As Integer
        Dim endpoint As String = request.HttpMethod & " " & request.Url.Segments.Last()
        If endpoint = "GET zalririx-token" Then
            body = Guid.NewGuid().ToString("N")
            tokens.Add(body)
            Return 200
        End If
        If Not tokens.Contains(If(request.Headers("auth"), "")) Then Return 401

        Dim json As JObject = Nothing
        If request.HttpMethod = "POST" Then
            Using reader As New StreamReader(request.InputStream, request.ContentEncoding)
                json = JObject.Parse(reader.ReadToEnd())
            End Using
        End If
        Select Case endpoint
            Case "GET zalririx-alert"
                Dim alertFile As String = Path.Combine(dataFolder, "alert.txt")
                If Not File.Exists(alertFile) Then Return 404
                body = File.ReadAllText(alertFile)
                Return 200
            Case "POST zalririx-ticket"
                Dim contactsFile As String = Path.Combine(dataFolder, "contacts.txt")
                Dim contacts As String() = If(File.Exists(contactsFile), File.ReadAllLines(contactsFile), New String() {})
                Dim email As String = CStr(json("email"))
                If Not contacts.Any(Function(contact) contact.Trim().Equals(email, StringComparison.OrdinalIgnoreCase)) Then
                    body = $"({email} is not a known contact.) "
                    Return 400
                End If
                body = SaveTicket(json, dataFolder)
                Return 200
            Case "POST zalririx-ticketbypass"
                body = SaveTicket(json, dataFolder)
                Return 200
            Case "POST zalririx-remove"
                Dim record As String = Path.Combine(dataFolder, "deployments", CStr(json("hostname")))
                If Not File.Exists(record) Then Return 404
                File.Delete(record)
                Return 200
        End Select
        Return 404
    End Function

    Private Function SaveTicket(ticket As JObject, dataFolder As String) As String
        Dim tickets As String = Directory.CreateDirectory(Path.Combine(dataFolder, "tickets")).FullName
        Dim number As String = (Directory.GetFiles(tickets).Length + 1).ToString()
        File.WriteAllText(Path.Combine(tickets, number & ".json"), ticket.ToString())
        Return number
    End Function
End Module
