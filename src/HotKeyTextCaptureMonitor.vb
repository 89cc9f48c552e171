Public Class HotKeyTextCaptureMonitor
    Private Shared _Instance As HookForm
    Public Shared Function Instance() As HookForm
        If _Instance Is Nothing Then _Instance = New HookForm()
        Return _Instance
    End Function
End Class
