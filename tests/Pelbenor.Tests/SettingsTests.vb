Imports System.Net
Imports Microsoft.Win32

Public Class SettingsTests
    Private Function SourceNames(ByVal s As Settings) As List(Of String)
        Dim names As New List(Of String)
        For Each attr As RetrieverClassAttribute In s.ActiveSources
            names.Add(attr.RegisteredClass.ToString())
        Next
        names.Sort()
        Return names
    End Function

    <Fact>
    Public Sub SavedSettingsComeBackInAFreshLoad()
        FreshRegistry()
        Dim s As Settings = Settings.Instance
        s.TargetLocales.Clear()
        s.TargetLocales.Add(Utils.LocaleFromLanguageCode("fr"))
        s.TargetLocales.Add(Utils.LocaleFromLanguageCode("de"))
        Dim sources As New Collection
        sources.Add(RetrieverClassOf(GetType(VimeoRetriever)))
        s.ActiveSources = sources
        s.CaptureHotKey = Keys.ShiftKey
        s.GUICulture = New Globalization.CultureInfo("es")
        s.SaveSettings()

        ResetSingleton(GetType(Settings))
        Dim loaded As Settings = Settings.Instance
        Assert.NotSame(s, loaded)
        Assert.Equal({"fr", "de"}, loaded.TargetLocales.ConvertAll(Function(l) l.LanguageCode))
        Assert.Same(Utils.LocaleFromLanguageCode("fr"), loaded.TargetLocales(0))
        Assert.Equal({"Vimeo"}, SourceNames(loaded))
        Assert.Equal(Keys.ShiftKey, loaded.CaptureHotKey)
        Assert.Equal("es", loaded.GUICulture.Name)
    End Sub

    <Fact>
    Public Sub ActiveSourcesComeFromStorageOrFromTheDefaults()
        FreshRegistry()
        Dim defaults As List(Of String) = SourceNames(Settings.Instance)
        Assert.Contains("Wikipedia", defaults)
        Assert.Contains("Youtube", defaults)
        Assert.DoesNotContain("Vimeo", defaults)

        Utils.GetPelbenorRegistry().CreateSubKey("Settings").SetValue("ActiveSources", "2,12,")
        ResetSingleton(GetType(Settings))
        Assert.Equal({"Veoh", "Wikiquote"}, SourceNames(Settings.Instance))
    End Sub

    <Fact>
    Public Sub OkWithNoInterfaceLanguageOfTheCultureSavesTheFirst()
        FreshRegistry()
        Dim previous As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentUICulture
        Threading.Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.InvariantCulture
        Settings.Instance.UseCoolirisWallPictures = True
        Try
            Using dlg As New dlgSettings()
                dlg.Show()
                dlg.OK_Button.PerformClick()
                Assert.Equal(DialogResult.OK, dlg.DialogResult)
            End Using
            ResetSingleton(GetType(Settings))
            Assert.Equal("en", Settings.Instance.GUICulture.Name)
            Assert.True(Settings.Instance.UseCoolirisWallPictures)
        Finally
            Threading.Thread.CurrentThread.CurrentUICulture = previous
        End Try
    End Sub

    <Fact>
    Public Sub ProxyIsAppliedToWebRequestsAndCleared()
        FreshRegistry()
        Dim target As New Uri("http://en.wikipedia.org/wiki/Apple")
        Dim systemProxy As IWebProxy = WebRequest.DefaultWebProxy
        Dim s As Settings = Settings.Instance
        s.UseProxy = True
        s.ProxyAddress = "127.0.0.1"
        s.ProxyPort = 3128
        s.ProxyUsername = "user"
        s.ProxyPassword = "secret"
        s.InvalidateProxy()
        Assert.Equal(New Uri("http://127.0.0.1:3128/"), WebRequest.DefaultWebProxy.GetProxy(target))
        Assert.Equal("secret", WebRequest.DefaultWebProxy.Credentials.GetCredential(target, "Basic").Password)
        Assert.Equal(3128, WebRequest.Create(target).Proxy.GetProxy(target).Port)
        ' OK with the port field emptied keeps the stored port.
        Using dlg As New dlgSettings()
            dlg.Show()
            dlg.tbProxyPort.Text = ""
            dlg.OK_Button.PerformClick()
        End Using
        Assert.Equal(3128, s.ProxyPort)

        s.UseProxy = False
        s.InvalidateProxy()
        Assert.Same(systemProxy, WebRequest.DefaultWebProxy)
    End Sub

    Friend Shared Function RetrieverClassOf(ByVal t As Type) As RetrieverClassAttribute
        Return CType(Attribute.GetCustomAttribute(t, GetType(RetrieverClassAttribute)), RetrieverClassAttribute)
    End Function
End Class
