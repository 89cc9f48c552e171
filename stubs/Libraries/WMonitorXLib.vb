' Stand-in for WMonitorXLib's window monitor (an OS service): starts, stops and raises WEvent.
Namespace WMonitorXLib

    Public Delegate Sub WEventHandler(ByVal hwnd As Integer, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)

    Public Class WMonitorXClass
        Public Event WEvent As WEventHandler
        Public Sub Start()
        End Sub
        Public Sub [Stop]()
        End Sub
    End Class

End Namespace
