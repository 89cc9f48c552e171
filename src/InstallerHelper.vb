' Hooks the setup program's install and uninstall events. Before installing, it reports a
' start-install event to the web service. After installing, it registers the installation, seeds
' settings (active sources, locales, GUI language), and then stores the target directory and four
' option flags from the installer context under the Settings registry key. Before uninstalling, it
' reports an uninstall event. A GUID created once and kept in the registry links all of these
' requests, which are sent asynchronously without reading the reply.
Imports System.ComponentModel
Imports System.Configuration.Install
Imports Microsoft.Win32
Imports System.IO

' Make your installer overide methods from the Installer base to do things
' during the install process. This is sometimes handy when you need to
' start a program that stores information in the registry, or if you want to
' change a setting that doesn't happen automatically when using xcopy deployment.
<RunInstaller(True)> _
Public Class InstallerHelper
    Inherits Installer

    ''' <summary>
    ''' Every handler path is appended straight after this value, so it has to end with a slash.
    ''' </summary>
    Public Shared ReadOnly Property BaseWebURL() As String
        Get
            Return "http://www.lookupclient.example/"
        End Get
    End Property

    Public Shared ReadOnly Property ChannelID() As Int32
        Get
            Return 10

        End Get
    End Property

    Public Shared ReadOnly Property Version() As String
        Get
            Return "1.8.6"

        End Get
    End Property

    ''' <summary>
    ''' Install and Uninstall only call the base class; all the work happens in the event handlers.
    ''' </summary>
    Public Overloads Overrides Sub Install(ByVal stateSaver As System.Collections.IDictionary)

        MyBase.Install(stateSaver)

    End Sub

    Public Overloads Overrides Sub Uninstall(ByVal savedState As System.Collections.IDictionary)

        MyBase.Uninstall(savedState)
    End Sub

    Private Sub InstallerHelper_AfterInstall(ByVal sender As Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles Me.AfterInstall

        _registerUser()
        _initializeSettings()

        Dim sTargetDir As String = Context.Parameters("TargetDir")
        ' RootPath is written only when the installer supplied a non-empty TargetDir.
        If sTargetDir <> "" Then _getPelbenorRegistry.CreateSubKey("Settings").SetValue("RootPath", sTargetDir)
        ' A flag is True only when its parameter is exactly "1"; any other value, or a missing
        ' one, gives False.
        Dim bInstallToolbarIE As Boolean = Context.Parameters("InstallToolbarIE") = "1"
        Dim bInstallToolbarFF As Boolean = Context.Parameters("InstallToolbarFF") = "1"
        Dim bInstallSearch As Boolean = Context.Parameters("InstallSearch") = "1"
        Dim bInstallHomePage As Boolean = Context.Parameters("InstallHomePage") = "1"

        Dim rSettings As RegistryKey = _getPelbenorRegistry.CreateSubKey("Settings")
        ' RegistryKey.SetValue stores a Boolean as the string "True" or "False".
        rSettings.SetValue("InstallToolbarIE", bInstallToolbarIE)
        rSettings.SetValue("InstallToolbarFF", bInstallToolbarFF)
        rSettings.SetValue("InstallSearch", bInstallSearch)
        rSettings.SetValue("InstallHomePage", bInstallHomePage)
        rSettings.Close()

    End Sub

    Private Sub InstallerHelper_BeforeInstall(ByVal sender As Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles Me.BeforeInstall

        _reportBeginInstall()
    End Sub

    Private Sub _reportBeginInstall()

        ' EventDescription is the installation GUID, a colon and the channel, e.g. "<guid>:10";
        ' EventID is the enum's integer value.
        Dim sFullWebURL As String = BaseWebURL + "handlers/RegisterEvent.ashx?EventID=" + CInt(ServerCommunicator.EnumPelbenorEvents.StartInstall).ToString() + "&EventDescription=" & _getInstallationGUID() & ":" & ChannelID
        Dim request As System.Net.HttpWebRequest = System.Net.HttpWebRequest.Create(sFullWebURL)
        ' Asynchronous; _closeResponse ends the request and closes the response on a pool thread.
        request.BeginGetResponse(AddressOf _closeResponse, request)
    End Sub

    ' Closes an answer nobody reads: an open one holds one of the two connections a server gets.
    Private Shared Sub _closeResponse(ByVal result As IAsyncResult)
        Try
            ' Failures are swallowed because no result is used.
            CType(result.AsyncState, System.Net.HttpWebRequest).EndGetResponse(result).Close()
        Catch ex As System.Exception
        End Try
    End Sub

    Private Sub _registerUser()

        Dim sRegisterUser As String = ""
        ' Values that may contain spaces or symbols are URL-encoded before being put into the
        ' query string.
        sRegisterUser &= "Version=" & System.Web.HttpUtility.UrlEncode(Settings.Instance().MyVersion)
        sRegisterUser &= "&ChannelID=" & ChannelID
        sRegisterUser &= "&OSVersion=" & System.Web.HttpUtility.UrlEncode(Environment.OSVersion.VersionString)

        Dim sFullWebURL As String = BaseWebURL + "handlers/RegisterUser.ashx?InstallationID=" & _getInstallationGUID() & "&" & sRegisterUser
        Dim request As System.Net.HttpWebRequest = System.Net.HttpWebRequest.Create(sFullWebURL)
        Utils.Log("RegisterUserURL: " & sFullWebURL)
        Try
            request.BeginGetResponse(AddressOf _closeResponse, request)
            ' Pauses a second after starting the asynchronous request, before the installer moves
            ' on.
            System.Threading.Thread.Sleep(1000)
        Catch ex As System.Exception
        End Try


    End Sub


    ''' <summary>
    ''' The first call writes a new GUID to Settings\myguid, and every later call returns the same
    ''' value, so all reports share one id.
    ''' </summary>
    Private Function _getInstallationGUID() As String
        Dim sGuid As String
        sGuid = _getPelbenorRegistry.CreateSubKey("Settings").GetValue("myguid", "")
        ' If the user guid was not recorded before, create a new one and save it
        If sGuid = "" Then
            sGuid = System.Guid.NewGuid().ToString()
            _getPelbenorRegistry.CreateSubKey("Settings").SetValue("myguid", sGuid)

        End If
        Return sGuid

    End Function

    Private Function _getPelbenorRegistry() As RegistryKey
        ' HKCU\Software\WikitupClient; CreateSubKey opens each key if it exists and creates it
        ' otherwise.
        Return Registry.CurrentUser.CreateSubKey("Software").CreateSubKey("WikitupClient")
    End Function

    Private Sub InstallerHelper_BeforeUninstall(ByVal sender As Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles Me.BeforeUninstall
        Utils.Log("In InstallerHelper::Before Uninstall")
        _reportUninstall()
    End Sub

    Private Sub _reportUninstall()
        ' Identifies the installation through the InstallationID query parameter, unlike the
        ' start-install report.
        Dim sFullWebURL As String = BaseWebURL + "handlers/RegisterEvent.ashx?InstallationID=" & _getInstallationGUID() & "&EventID= " & ServerCommunicator.EnumPelbenorEvents.Uninstalled
        Dim request As System.Net.HttpWebRequest = System.Net.HttpWebRequest.Create(sFullWebURL)
        request.BeginGetResponse(Nothing, "")
    End Sub
    Private Sub InstallerHelper_Committed(ByVal sender As Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles Me.Committed
    End Sub

    ''' <summary>
    ''' ActiveSources is set before _initializeLocales calls SaveSettings, so it is part of what
    ''' gets saved.
    ''' </summary>
    Public Sub _initializeSettings()
        _initializeActiveSources()
        _initializeLocales()
        _initializeGUILanguage()

    End Sub

    Private Sub _initializeLocales()
        Dim cols As InputLanguageCollection = InputLanguage.InstalledInputLanguages
        Dim s As InputLanguage
        Dim l As Utils.Locale
        ' Comma-separated codes with a trailing comma, e.g. "en,de,", used for the duplicate test
        ' and sent unchanged to RegisterTargetLocales.
        Dim sLanguagesAdded As String = ""

        For Each s In cols

            ' Input languages that Utils cannot map to a locale, or whose language is added already, are
            ' skipped.
            l = Utils.LocaleFromLanguageCode(s.Culture.TwoLetterISOLanguageName, True)
            ' Example: two English keyboard layouts both map to "en", so the second is skipped.
            If l Is Nothing OrElse Array.IndexOf(sLanguagesAdded.Split(","c), l.LanguageCode) >= 0 Then
                Continue For
            End If

            Settings.Instance().AddCustomSourceLocale(l)
            Settings.Instance().TargetLocales.Add(l)
            sLanguagesAdded &= l.LanguageCode & ","

        Next

        Settings.Instance().SaveSettings()
        ServerCommunicator.Instance().RegisterTargetLocales(sLanguagesAdded)
    End Sub

    Private Sub _initializeCampaignId()
        ' Generate a campagin ID
        Dim sExeName As String = System.Environment.GetCommandLineArgs()(0)
        ' Finds the first "_c" followed by two digits in the executable path: "setup_c07.exe"
        ' yields "07"; no match stores 0.
        Dim reEXE As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(sExeName, "^.*?_c([0-9]{2}).*$")
        Dim sCampaignId As String
        If (reEXE.Success) Then
            sCampaignId = reEXE.Groups(1).ToString()
        Else
            sCampaignId = 0
        End If
        _getPelbenorRegistry.CreateSubKey("Settings").SetValue("CampaignId", sCampaignId)
    End Sub

    Private Sub _initializeActiveSources()
        Dim enumType As Type = GetType(RegisteredRetrieverClassesEnum)
        ' The public static fields of an enum type are its members.
        Dim enumFields() As System.Reflection.FieldInfo = enumType.GetFields(System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public)
        Dim activeSources As New Collection()

        Dim e As System.Reflection.FieldInfo
        For Each e In enumFields

            Dim retrieverClass As RegisteredRetrieverClassesEnum = CType(e.GetValue(Nothing), RegisteredRetrieverClassesEnum)
            ' A retriever is built with "en" only to read its class attribute; members for which
            ' the factory returns Nothing are skipped.
            Dim retriever As DefinitionRetrieverBase = RetrieverFactory.Instance().CreateRetriever(retrieverClass, "en")
            If retriever Is Nothing Then
                Continue For
            End If
            Dim ra As RetrieverClassAttribute = CType(Attribute.GetCustomAttribute(retriever.[GetType](), GetType(RetrieverClassAttribute)), RetrieverClassAttribute)
            ' Only attributes marked EnabledByDefault are kept, and the new collection replaces
            ' ActiveSources.
            If ra.EnabledByDefault Then activeSources.Add(ra)

        Next
        Settings.Instance().ActiveSources = activeSources
    End Sub

    Private Sub _initializeGUILanguage()
        ' Takes the culture of the installer process.
        Settings.Instance().GUICulture = System.Globalization.CultureInfo.CurrentCulture
    End Sub

End Class
