Imports System.Collections.Concurrent
Imports System.Collections.Specialized
Imports System.Configuration.Install
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Microsoft.Win32

''' <summary>
''' A loopback HTTP proxy: records each requested URL and answers from a function (Nothing: 404).
''' </summary>
Friend Class LoopbackProxy
    Implements IDisposable
    Private ReadOnly _listener As New TcpListener(IPAddress.Loopback, 0)
    Private ReadOnly _answer As Func(Of String, String)
    Private ReadOnly _received As New BlockingCollection(Of String)
    Private ReadOnly _saved As IWebProxy = WebRequest.DefaultWebProxy

    ''' <summary>Call after Settings.Instance, whose loading resets the default proxy.</summary>
    Public Sub New(ByVal answer As Func(Of String, String))
        _answer = answer
        _listener.Start()
        Dim t As New Threading.Thread(AddressOf _serve) With {.IsBackground = True}
        t.Start()
        WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", CType(_listener.LocalEndpoint, IPEndPoint).Port)
    End Sub

    Private Sub _serve()
        Do
            Dim c As TcpClient
            Try
                c = _listener.AcceptTcpClient()
            Catch ex As Exception
                Return
            End Try
            Try
                Using c
                    Dim s As NetworkStream = c.GetStream()
                    Dim r As New StreamReader(s)
                    Dim sUrl As String = r.ReadLine().Split(" "c)(1)
                    While r.ReadLine() <> ""
                    End While
                    Dim sBody As String = _answer(sUrl)
                    Dim b() As Byte = Text.Encoding.UTF8.GetBytes(If(sBody, ""))
                    Dim h() As Byte = Text.Encoding.ASCII.GetBytes(If(sBody Is Nothing, "HTTP/1.0 404 Not Found", "HTTP/1.0 200 OK") & vbCrLf & "Content-Length: " & b.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                    s.Write(h, 0, h.Length)
                    s.Write(b, 0, b.Length)
                    _received.Add(sUrl)
                End Using
            Catch ex As Exception
                Console.Error.WriteLine("proxy: " & ex.ToString())
            End Try
        Loop
    End Sub

    Public Function NextRequest() As Uri
        Dim s As String = Nothing
        Assert.True(_received.TryTake(s, 15000), "no request arrived")
        Return New Uri(s)
    End Function

    ''' <summary>The next requests, by handler path, with their query values.</summary>
    Public Function NextRequests(ByVal n As Integer) As Dictionary(Of String, NameValueCollection)
        Dim d As New Dictionary(Of String, NameValueCollection)
        For i As Integer = 1 To n
            Dim u As Uri = NextRequest()
            ' Other tests' lookups may still send requests, and exception reports: only the rest count.
            While u.Host <> "www.lookupclient.example" OrElse Web.HttpUtility.ParseQueryString(u.Query)("EventID") = "1"
                u = NextRequest()
            End While
            d(u.AbsolutePath) = Web.HttpUtility.ParseQueryString(u.Query)
        Next
        Return d
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Stop()
        WebRequest.DefaultWebProxy = _saved
    End Sub
End Class

Public Class ServerAndInstallerTests
    Private Function _guid() As String
        Return Utils.GetPelbenorRegistry().CreateSubKey("Settings").GetValue("myguid", "")
    End Function

    <Fact>
    Public Sub ServerRequestsCarryTheInstallationIdAndTheirValues()
        FreshRegistry()
        Settings.Instance()
        Using p As New LoopbackProxy(Function(u) "OK")
            Dim sc As ServerCommunicator = ServerCommunicator.Instance()
            sc.ReportEvent(ServerCommunicator.EnumPelbenorEvents.NotFound, "a b&c")
            sc.RegisterSearch("apple pie", EnumRetrieverContentTypes.Video, TermInputWay.Typed)
            sc.RegisterTargetLocales("en,fr,")
            Dim got As Dictionary(Of String, NameValueCollection) = p.NextRequests(3)
            Assert.NotEqual("", _guid())
            For Each q As NameValueCollection In got.Values
                Assert.Equal(_guid(), q("InstallationID"))
            Next
            Assert.Equal({"2", "a b&c"}, {got("/handlers/RegisterEvent.ashx")("EventID"), got("/handlers/RegisterEvent.ashx")("EventDescription")})
            Assert.Equal({"apple pie", "2", "11"}, {got("/handlers/RegisterSearch.ashx")("Term"), got("/handlers/RegisterSearch.ashx")("ContentType"), got("/handlers/RegisterSearch.ashx")("InputWay")})
            Assert.Equal("en,fr,", got("/handlers/RegisterTargetLocales.ashx")("Locales"))
        End Using
    End Sub

    ''' <summary>
    ''' Runs MainForm's upgrade callback (on a form whose constructor was skipped) on a real answer.
    ''' </summary>
    Private Function _checkUpgrade(ByVal p As LoopbackProxy) As Windows.Forms.Timer
        Dim form As MainForm = Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(MainForm))
        GC.SuppressFinalize(form)
        Dim timer As New Windows.Forms.Timer()
        form.UpgradeCheckTimer = timer
        Dim answered As New Threading.ManualResetEvent(False)
        Dim result As IAsyncResult = Nothing
        ServerCommunicator.Instance().GetUpgradeURLAsync(Sub(r)
                                                             result = r
                                                             answered.Set()
                                                         End Sub)
        Dim u As Uri = p.NextRequest()
        Assert.Equal("/handlers/GetUpgradeURL.ashx", u.AbsolutePath)
        Assert.Equal(Settings.Instance().MyVersion, Web.HttpUtility.ParseQueryString(u.Query)("Version"))
        Assert.True(answered.WaitOne(15000))
        CallPrivate(form, "UpgradeCallbackHandler", result)
        Return timer
    End Function

    <Fact>
    Public Sub UpgradeAnswerDownloadsTheSetupOrChecksAgainInAnHour()
        FreshRegistry()
        Settings.Instance()
        Dim sSetup As String = "http://www.zenvera.example/download/PelbenorSetup.msi"
        Dim sAnswer As String = ""
        Dim setupHeld As New Threading.ManualResetEvent(False)
        ' The setup download gets a 404, so the balloon (which needs the tray) is not shown. Its
        ' answer waits until the timer is looked at, as the failed download starts the timer again.
        Using p As New LoopbackProxy(Function(u)
                                         If u.Contains("GetUpgradeURL") Then Return sAnswer
                                         setupHeld.WaitOne(15000)
                                         Return Nothing
                                     End Function)
            Dim timer As Windows.Forms.Timer = _checkUpgrade(p)
            Assert.True(timer.Enabled)
            Assert.Equal(3600000, timer.Interval)
            timer.Stop()

            sAnswer = sSetup
            timer = _checkUpgrade(p)
            Assert.False(timer.Enabled)
            setupHeld.Set()
            Assert.Equal(sSetup, p.NextRequest().ToString())
            ' The answers were closed: the two connections a server gets are free for reports.
            ServerCommunicator.Instance().ReportEvent(ServerCommunicator.EnumPelbenorEvents.NotFound, "after")
            Assert.Equal("after", p.NextRequests(1)("/handlers/RegisterEvent.ashx")("EventDescription"))
        End Using
    End Sub

    <Fact>
    Public Sub InstallHandlersFillTheProgramsSettingsAndReportTheInstall()
        FreshRegistry()
        Registry.CurrentUser.CreateSubKey("Software").DeleteSubKeyTree("ZenveraClient", False)
        Settings.Instance()
        Using p As New LoopbackProxy(Function(u) "OK")
            Dim inst As New InstallerHelper()
            inst.Context = New InstallContext()
            inst.Context.Parameters("TargetDir") = "/opt/pelbenor/"
            inst.Context.Parameters("InstallHomePage") = "1"
            CallPrivate(inst, "OnBeforeInstall", New Collections.Hashtable())
            CallPrivate(inst, "OnAfterInstall", New Collections.Hashtable())
            Dim got As Dictionary(Of String, NameValueCollection) = p.NextRequests(3)

            ' Everything lands in the key the program reads, under one id.
            Assert.Null(Registry.CurrentUser.OpenSubKey("Software\ZenveraClient"))
            Dim key As RegistryKey = Utils.GetPelbenorRegistry().OpenSubKey("Settings")
            Assert.Equal("/opt/pelbenor/", key.GetValue("RootPath"))
            Assert.Equal({"True", "False"}, {key.GetValue("InstallHomePage"), key.GetValue("InstallSearch")})
            Assert.Equal(_guid() & ":10", got("/handlers/RegisterEvent.ashx")("EventDescription"))
            Assert.Equal(_guid(), got("/handlers/RegisterUser.ashx")("InstallationID"))
            CallPrivate(inst, "OnBeforeUninstall", New Collections.Hashtable())
            Dim q As NameValueCollection = p.NextRequests(1)("/handlers/RegisterEvent.ashx")
            Assert.Equal({_guid(), "7"}, {q("InstallationID"), q("EventID").Trim()})

            ' Stored: the sources enabled by default, the input languages the program knows, the culture.
            Dim expected As New List(Of Integer), stored As New List(Of Integer)
            For Each kvp As KeyValuePair(Of RegisteredRetrieverClassesEnum, Type) In RetrieverFactory.Instance().GetRegisteredRetrieverClasses()
                If CType(Attribute.GetCustomAttribute(kvp.Value, GetType(RetrieverClassAttribute)), RetrieverClassAttribute).EnabledByDefault Then expected.Add(kvp.Key)
            Next
            For Each sCode As String In CStr(key.GetValue("ActiveSources")).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                stored.Add(CInt(sCode))
            Next
            expected.Sort()
            stored.Sort()
            Assert.NotEmpty(stored)
            Assert.Equal(expected, stored)
            Dim targets As New List(Of String)(CStr(key.GetValue("TargetLocales")).Split(","c))
            Dim sRegistered As String = got("/handlers/RegisterTargetLocales.ashx")("Locales")
            For Each il As Windows.Forms.InputLanguage In Windows.Forms.InputLanguage.InstalledInputLanguages
                Dim sCode As String = il.Culture.TwoLetterISOLanguageName
                Dim bKnown As Boolean = Utils.LocaleFromLanguageCode(sCode, True) IsNot Nothing
                Assert.Equal(bKnown, targets.Contains(sCode))
                Assert.Equal(bKnown, sRegistered.Contains(sCode & ","))
            Next
            Assert.Equal(Globalization.CultureInfo.CurrentCulture.Name, key.GetValue("GUICulture"))
        End Using
    End Sub

    <Fact>
    Public Sub ToolbarInstallerActsOnFlagsThatAreOnOnce()
        FreshRegistry()
        Dim ie As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Internet Explorer")
        ie.DeleteSubKeyTree("Main", False)
        ie.DeleteSubKeyTree("SearchScopes", False)
        Dim key As RegistryKey = Utils.GetPelbenorRegistry().CreateSubKey("Settings")
        key.SetValue("InstallHomePage", True)
        key.SetValue("InstallSearch", False)
        key.SetValue("InstallToolbarIE", True)
        ToolbarInstaller.InstallToolbarsIfNeeded()
        Assert.Equal(Settings.Instance().BaseWebURL, ie.OpenSubKey("Main").GetValue("Start Page"))
        Assert.Null(ie.OpenSubKey("SearchScopes"))
        Assert.Equal({"False", "False", "False"}, {key.GetValue("InstallHomePage"), key.GetValue("InstallSearch"), key.GetValue("InstallToolbarIE")})

        ie.CreateSubKey("Main").SetValue("Start Page", "about:blank")
        ToolbarInstaller.InstallToolbarsIfNeeded()
        Assert.Equal("about:blank", ie.OpenSubKey("Main").GetValue("Start Page"))
    End Sub
End Class
