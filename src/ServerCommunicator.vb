Imports System.Net
Imports System.Web

''' <summary>
''' Reports to the product server (Settings.BaseWebURL). Every request carries the installation id
''' and runs asynchronously; failures are logged, never shown.
''' </summary>
Public Class ServerCommunicator
    Public Enum EnumPelbenorEvents
        Exception = 1
        NotFound = 2
        SettingsShown = 3
        InviteDialogOpened = 4
        InviteShownInMainWindow = 5
        StartInstall = 6
        Uninstalled = 7
    End Enum

    Private Shared _Instance As ServerCommunicator

    Public Shared Function Instance() As ServerCommunicator
        SyncLock GetType(ServerCommunicator)
            If _Instance Is Nothing Then _Instance = New ServerCommunicator()
        End SyncLock
        Return _Instance
    End Function

    ''' <summary>
    ''' The id InstallerHelper creates in Settings\myguid, created here when missing.
    ''' </summary>
    Private Function _installationID() As String
        Dim key As Microsoft.Win32.RegistryKey = Utils.GetPelbenorRegistry().CreateSubKey("Settings")
        Dim sGuid As String = key.GetValue("myguid", "")
        If sGuid = "" Then
            sGuid = Guid.NewGuid().ToString()
            key.SetValue("myguid", sGuid)
        End If
        Return sGuid
    End Function

    Private Function _createRequest(ByVal sHandler As String, ByVal sQuery As String) As HttpWebRequest
        Dim req As HttpWebRequest = WebRequest.Create(Settings.Instance.BaseWebURL & "handlers/" & sHandler & ".ashx?InstallationID=" & _installationID() & "&" & sQuery)
        req.UserAgent = Settings.Instance.UserAgent
        Return req
    End Function

    Private Sub _send(ByVal sHandler As String, ByVal sQuery As String)
        Try
            Dim state As New RequestState With {.request = _createRequest(sHandler, sQuery)}
            state.request.BeginGetResponse(AddressOf _responseReceived, state)
        Catch ex As System.Exception
            Utils.LogException(Me.GetType, Reflection.MethodBase.GetCurrentMethod, ex, False)
        End Try
    End Sub

    Private Sub _responseReceived(ByVal result As IAsyncResult)
        Dim state As RequestState = CType(result.AsyncState, RequestState)
        Try
            state.response = CType(state.request.EndGetResponse(result), HttpWebResponse)
            state.response.Close()
        Catch ex As System.Exception
            Utils.LogException(Me.GetType, Reflection.MethodBase.GetCurrentMethod, ex, False)
        End Try
    End Sub

    Public Sub ReportEvent(ByVal eventId As EnumPelbenorEvents, ByVal sDescription As String)
        _send("RegisterEvent", "EventID=" & CInt(eventId) & "&EventDescription=" & HttpUtility.UrlEncode(sDescription))
    End Sub

    Friend Sub RegisterSearch(ByVal term As String, ByVal contentType As EnumRetrieverContentTypes, ByVal inputWay As TermInputWay)
        _send("RegisterSearch", "Term=" & HttpUtility.UrlEncode(term) & "&ContentType=" & CInt(contentType) & "&InputWay=" & CInt(inputWay))
    End Sub

    Public Sub RegisterTargetLocales(ByVal sLocales As String)
        _send("RegisterTargetLocales", "Locales=" & HttpUtility.UrlEncode(sLocales))
    End Sub

    ''' <summary>
    ''' The callback gets a RequestState as AsyncState; the answer is the setup's URL, or empty.
    ''' </summary>
    Public Sub GetUpgradeURLAsync(ByVal callback As AsyncCallback)
        Try
            Dim state As New RequestState With {.request = _createRequest("GetUpgradeURL", "Version=" & HttpUtility.UrlEncode(Settings.Instance.MyVersion))}
            state.request.BeginGetResponse(callback, state)
        Catch ex As System.Exception
            Utils.LogException(Me.GetType, Reflection.MethodBase.GetCurrentMethod, ex, False)
        End Try
    End Sub
End Class
