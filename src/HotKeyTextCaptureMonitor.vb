' The hotkey text capture monitor is HookForm: one instance, made on first use.
Public Class HotKeyTextCaptureMonitor
    Private Shared _Instance As HookForm
    Public Shared Function Instance() As HookForm
        If _Instance Is Nothing Then _Instance = New HookForm()
        Return _Instance
    End Function
End Class
