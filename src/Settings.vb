Imports System.Globalization
Imports System.Net
Imports Microsoft.Win32

''' <summary>
''' Process-wide settings, kept as values of the registry's Settings key. Plain values are read
''' from and written to the registry as they are used; the lists are loaded by the first Instance
''' and written by SaveSettings.
''' </summary>
Public Class Settings
    Private Shared _Instance As Settings
    Private Shared ReadOnly _systemProxy As IWebProxy = WebRequest.DefaultWebProxy

    Private _activeSources As New Collection
    Private _targetLocales As New List(Of Utils.Locale)
    Private _customSourceLocales As New List(Of Utils.Locale)

    Public Shared Function Instance() As Settings
        If _Instance Is Nothing Then
            SyncLock GetType(Settings)
                If _Instance Is Nothing Then
                    Dim s As New Settings()
                    s._loadSettings()
                    _Instance = s
                End If
            End SyncLock
        End If
        Return _Instance
    End Function

    Private Function _key() As RegistryKey
        Return Utils.GetPelbenorRegistry().CreateSubKey("Settings")
    End Function

    Private Function _getValue(ByVal name As String, ByVal defaultValue As Object) As Object
        Return _key().GetValue(name, defaultValue)
    End Function

    Private Sub _setValue(ByVal name As String, ByVal value As Object)
        _key().SetValue(name, value)
    End Sub

    Private Sub _loadSettings()
        Dim sLocales As String = _getValue("TargetLocales", "en")
        For Each sCode As String In sLocales.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            Dim l As Utils.Locale = Utils.LocaleFromLanguageCode(sCode, False)
            If l IsNot Nothing Then _targetLocales.Add(l)
        Next
        For Each sCode As String In CStr(_getValue("CustomSourceLocales", "")).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            _customSourceLocales.Add(Utils.LocaleFromLanguageCode(sCode, False))
        Next
        Dim sSources As String = _getValue("ActiveSources", Nothing)
        For Each kvp As KeyValuePair(Of RegisteredRetrieverClassesEnum, Type) In RetrieverFactory.Instance().GetRegisteredRetrieverClasses()
            Dim attr As RetrieverClassAttribute = CType(Attribute.GetCustomAttribute(kvp.Value, GetType(RetrieverClassAttribute)), RetrieverClassAttribute)
            If If(sSources Is Nothing, attr.EnabledByDefault, Array.IndexOf(sSources.Split(","c), CStr(CInt(kvp.Key))) >= 0) Then _activeSources.Add(attr)
        Next
        InvalidateProxy()
    End Sub

    Private Shared Function _localeCodes(ByVal locales As IEnumerable(Of Utils.Locale)) As String
        Dim s As String = ""
        For Each l As Utils.Locale In locales
            s &= l.LanguageCode & ","
        Next
        Return s
    End Function

    Public Sub SaveSettings()
        _setValue("TargetLocales", _localeCodes(_targetLocales))
        _setValue("CustomSourceLocales", _localeCodes(_customSourceLocales))
        Dim sSources As String = ""
        For Each attr As RetrieverClassAttribute In _activeSources
            sSources &= CInt(attr.RegisteredClass) & ","
        Next
        _setValue("ActiveSources", sSources)
        _key().Flush()
    End Sub

    Public Property ActiveSources() As Collection
        Get
            Return _activeSources
        End Get
        Set(ByVal value As Collection)
            _activeSources = value
        End Set
    End Property

    Public ReadOnly Property TargetLocales() As List(Of Utils.Locale)
        Get
            Return _targetLocales
        End Get
    End Property

    Public Sub AddCustomSourceLocale(ByVal l As Utils.Locale)
        If Not _customSourceLocales.Contains(l) Then _customSourceLocales.Add(l)
    End Sub

    Public Sub ClearCustomSourceLocales()
        _customSourceLocales.Clear()
    End Sub

    Public Property CaptureHotKey() As Keys
        Get
            Return CType(CInt(_getValue("CaptureHotKey", CInt(Keys.ControlKey))), Keys)
        End Get
        Set(ByVal value As Keys)
            _setValue("CaptureHotKey", CInt(value))
        End Set
    End Property

    Public Property GUICulture() As CultureInfo
        Get
            Return New CultureInfo(CStr(_getValue("GUICulture", "en")))
        End Get
        Set(ByVal value As CultureInfo)
            _setValue("GUICulture", value.Name)
        End Set
    End Property

    Public Property EnableHotkeyTextCapture() As Boolean
        Get
            Return CBool(_getValue("EnableHotkeyTextCapture", True))
        End Get
        Set(ByVal value As Boolean)
            _setValue("EnableHotkeyTextCapture", value)
        End Set
    End Property

    Public Property ShowSplashScreen() As Boolean
        Get
            Return CBool(_getValue("ShowSplashScreen", True))
        End Get
        Set(ByVal value As Boolean)
            _setValue("ShowSplashScreen", value)
        End Set
    End Property

    Public Property ShowStubs() As Boolean
        Get
            Return CBool(_getValue("ShowStubs", False))
        End Get
        Set(ByVal value As Boolean)
            _setValue("ShowStubs", value)
        End Set
    End Property

    Public Property ShowUnsupportedProgramWarning() As Boolean
        Get
            Return CBool(_getValue("ShowUnsupportedProgramWarning", True))
        End Get
        Set(ByVal value As Boolean)
            _setValue("ShowUnsupportedProgramWarning", value)
        End Set
    End Property

    ''' <summary>
    ''' Only the stored choice: the start-up entry itself belongs to the Windows shell.
    ''' </summary>
    Public Property StartWithWindows() As Boolean
        Get
            Return CBool(_getValue("StartWithWindows", True))
        End Get
        Set(ByVal value As Boolean)
            _setValue("StartWithWindows", value)
        End Set
    End Property

    Public Property ExpandFirstDefinition() As Boolean
        Get
            Return CBool(_getValue("ExpandFirstDefinition", True))
        End Get
        Set(ByVal value As Boolean)
            _setValue("ExpandFirstDefinition", value)
        End Set
    End Property

    Public Property UseCoolirisWallVideo() As Boolean
        Get
            Return CBool(_getValue("UseCoolirisWallVideo", False))
        End Get
        Set(ByVal value As Boolean)
            _setValue("UseCoolirisWallVideo", value)
        End Set
    End Property

    Public Property UseCoolirisWallPictures() As Boolean
        Get
            Return CBool(_getValue("UseCoolirisWallPictures", False))
        End Get
        Set(ByVal value As Boolean)
            _setValue("UseCoolirisWallPictures", value)
        End Set
    End Property

    Public Property RegistrationOffered() As Boolean
        Get
            Return CBool(_getValue("RegistrationOffered", False))
        End Get
        Set(ByVal value As Boolean)
            _setValue("RegistrationOffered", value)
        End Set
    End Property

    Public Property DefinitionBatchSize() As Integer
        Get
            Return CInt(_getValue("DefinitionBatchSize", 5))
        End Get
        Set(ByVal value As Integer)
            _setValue("DefinitionBatchSize", value)
        End Set
    End Property

    Public Property RetrieversBatchSize() As Integer
        Get
            Return CInt(_getValue("RetrieversBatchSize", 3))
        End Get
        Set(ByVal value As Integer)
            _setValue("RetrieversBatchSize", value)
        End Set
    End Property

    Public Property NumPreCreatedShareButtons() As Integer
        Get
            Return CInt(_getValue("NumPreCreatedShareButtons", 5))
        End Get
        Set(ByVal value As Integer)
            _setValue("NumPreCreatedShareButtons", value)
        End Set
    End Property

    Public Property NumQueriesBeforeInvite() As Integer
        Get
            Return CInt(_getValue("NumQueriesBeforeInvite", 10))
        End Get
        Set(ByVal value As Integer)
            _setValue("NumQueriesBeforeInvite", value)
        End Set
    End Property

    Public ReadOnly Property TotalNumQueries() As Integer
        Get
            Return CInt(_getValue("TotalNumQueries", 0))
        End Get
    End Property

    Public Sub IncrementNumQueries()
        _setValue("TotalNumQueries", TotalNumQueries + 1)
    End Sub

    Public Property UseProxy() As Boolean
        Get
            Return CBool(_getValue("UseProxy", False))
        End Get
        Set(ByVal value As Boolean)
            _setValue("UseProxy", value)
        End Set
    End Property

    Public Property ProxyAddress() As String
        Get
            Return CStr(_getValue("ProxyAddress", ""))
        End Get
        Set(ByVal value As String)
            _setValue("ProxyAddress", value)
        End Set
    End Property

    Public Property ProxyPort() As Integer
        Get
            Return CInt(_getValue("ProxyPort", 8080))
        End Get
        Set(ByVal value As Integer)
            _setValue("ProxyPort", value)
        End Set
    End Property

    Public Property ProxyUsername() As String
        Get
            Return CStr(_getValue("ProxyUsername", ""))
        End Get
        Set(ByVal value As String)
            _setValue("ProxyUsername", value)
        End Set
    End Property

    Public Property ProxyPassword() As String
        Get
            Return CStr(_getValue("ProxyPassword", ""))
        End Get
        Set(ByVal value As String)
            _setValue("ProxyPassword", value)
        End Set
    End Property

    ''' <summary>
    ''' Applies the proxy settings to every later web request; with the proxy off the system's
    ''' default proxy is put back.
    ''' </summary>
    Public Sub InvalidateProxy()
        If UseProxy Then
            Dim proxy As New WebProxy(ProxyAddress, ProxyPort)
            If ProxyUsername <> "" Then proxy.Credentials = New NetworkCredential(ProxyUsername, ProxyPassword)
            WebRequest.DefaultWebProxy = proxy
        Else
            WebRequest.DefaultWebProxy = _systemProxy
        End If
    End Sub

    Public ReadOnly Property BaseWebURL() As String
        Get
            Return InstallerHelper.BaseWebURL
        End Get
    End Property

    Public ReadOnly Property MyVersion() As String
        Get
            Return My.Application.Info.Version.ToString()
        End Get
    End Property

    Public ReadOnly Property UserAgent() As String
        Get
            Return "Pelbenor/" & MyVersion
        End Get
    End Property
End Class
