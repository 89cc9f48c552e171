Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Starts the stand-in web service (stubs/WebService) once for the test run and points the
''' program's proxy setting at it.
''' </summary>
Module StubServer
    Private _process As Process
    Private _port As Integer
    Public ReadOnly RepoRoot As String = FindRepoRoot()

    Private Function FindRepoRoot() As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not File.Exists(Path.Combine(d.FullName, "Pelbenor.sln"))
            d = d.Parent
        End While
        Return d.FullName
    End Function

    Public ReadOnly Property DataDir As String
        Get
            Return Path.Combine(RepoRoot, "stubs", "WebService", "data")
        End Get
    End Property

    Sub Use()
        If _process Is Nothing Then
            Dim l As New TcpListener(IPAddress.Loopback, 0)
            l.Start()
            _port = CType(l.LocalEndpoint, IPEndPoint).Port
            l.Stop()
            _process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(RepoRoot, "stubs/WebService/bin/Debug/net48/PelbenorStubServer.exe") & """ " & _port & " """ & DataDir & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() _process.Kill()
            AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() _process.Kill()
            _process.StandardOutput.ReadLine()
        End If
        Settings.Instance.UseProxy = True
        Settings.Instance.ProxyAddress = "127.0.0.1"
        Settings.Instance.ProxyPort = _port
        Settings.Instance.InvalidateProxy()
    End Sub
End Module
