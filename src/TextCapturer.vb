Imports System.ComponentModel

Public Class TextCapturer
    Private Shared _Instance As New TextCapturer
    Private _capture As New TextGRABSDKLib.TextGRABSDKClass
    Public Shared Function Instance() As TextCapturer
        Return _Instance
    End Function

    ' Runs on the retrieval worker. A window that gives no text is reported (by name) in full mode only.
    Public Function CaptureTextAtCursor(ByVal rectCaptured As Rectangle, ByVal rectBrowser As Rectangle, ByVal worker As BackgroundWorker, ByVal GUIMode As PelbenorGuiMode) As String
        Dim windowTitle As String = ""
        Dim word As String = _capture.CaptureWordFromPoint(rectCaptured.X, rectCaptured.Y, windowTitle)
        If word Is Nothing Then
            If GUIMode = PelbenorGuiMode.Full And Settings.Instance.ShowUnsupportedProgramWarning Then worker.ReportProgress(ReportProgressStage.UNSUPPORTED_CONTENT_TYPE, windowTitle)
            Return ""
        End If
        worker.ReportProgress(ReportProgressStage.WORD_CAPTURED, word)
        Return word
    End Function
End Class
