Imports System.ComponentModel

Public Class TextCapturer
    Private Shared _Instance As New TextCapturer
    Public Shared Function Instance() As TextCapturer
        Return _Instance
    End Function

    Public Function CaptureTextAtCursor(ByVal rectCaptured As Rectangle, ByVal rectBrowser As Rectangle, ByVal worker As BackgroundWorker, ByVal GUIMode As PelbenorGuiMode) As String
        Return ""
    End Function
End Class
