Public Class ZalriRixTests
    ''' <summary>
    ''' The window opens only when every string it reads has a value and every image URI that
    ''' MainWindow.xaml, its code-behind and the URI-valued strings name is a WPF resource.
    ''' </summary>
    <Fact>
    Public Sub AssemblyHoldsAllThatTheWindowLoads()
        Dim exe As Assembly = Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ZalriRix.exe"))
        Dim entries As New HashSet(Of String)
        Using reader As New ResourceReader(exe.GetManifestResourceStream("ZalriRix.g.resources"))
            Dim entry = reader.GetEnumerator()
            While entry.MoveNext()
                entries.Add(CStr(entry.Key))
            End While
        End Using

        Dim text As String = File.ReadAllText("MainWindow.xaml") & File.ReadAllText("MainWindow.xaml.vb")
        For Each resource As PropertyInfo In exe.GetType("ZalriRix.My.Resources").GetProperties(BindingFlags.Static Or BindingFlags.NonPublic)
            If resource.PropertyType Is GetType(String) Then
                Dim value As String = CStr(resource.GetValue(Nothing))
                Assert.False(String.IsNullOrEmpty(value), resource.Name)
                text &= value & " "
            End If
        Next

        Dim uris As MatchCollection = Regex.Matches(text, "(?:Source=""|pack://application:,,,)/?([\w/]+\.png)")
        Assert.NotEmpty(uris)
        For Each uri As Match In uris
            Assert.Contains(uri.Groups(1).Value.ToLowerInvariant(), entries)
        Next
    End Sub
End Class
