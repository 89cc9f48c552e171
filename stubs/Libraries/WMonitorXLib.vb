' Stand-in for WMonitorXLib's window monitor (an OS service): starts, stops and, while started,
' raises WEvent for a window event the OS side reports through Notify.
Namespace WMonitorXLib

    Public Delegate Sub WEventHandler(ByVal hwnd As Integer, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)

    Public Class WMonitorXClass
        Private _started As Boolean
        Public Event WEvent As WEventHandler
        Public Sub Start()
            _started = True
        End Sub
        Public Sub [Stop]()
            _started = False
        End Sub
        Public Sub Notify(ByVal hwnd As Integer, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
            If _started Then RaiseEvent WEvent(hwnd, x1, y1, x2, y2)
        End Sub
    End Class

End Namespace
