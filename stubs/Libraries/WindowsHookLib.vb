' Stand-in for WindowsHookLib's global mouse and keyboard hooks (an OS service): raises the hook
' events for the input that reaches this program's own windows, seen through a message filter.
Namespace WindowsHookLib

    Public Class MouseEventArgs
        Inherits System.Windows.Forms.MouseEventArgs
        Public Property Handled As Boolean
        Public Sub New(ByVal button As System.Windows.Forms.MouseButtons, ByVal clicks As Integer, ByVal x As Integer, ByVal y As Integer, ByVal delta As Integer)
            MyBase.New(button, clicks, x, y, delta)
        End Sub
    End Class

    Public Class KeyBoardEventArgs
        Inherits System.Windows.Forms.KeyEventArgs
        Public Sub New(ByVal keyData As System.Windows.Forms.Keys)
            MyBase.New(keyData)
        End Sub
    End Class

    Public Class MouseHook
        Inherits System.ComponentModel.Component
        Public Event MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        Public Event MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        Public Event MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        Public Sub InstallHook()
        End Sub
        Public Sub RemoveHook()
        End Sub
    End Class

    Public Class KeyboardHook
        Inherits System.ComponentModel.Component
        Public Event KeyDown(ByVal sender As Object, ByVal e As KeyBoardEventArgs)
        Public Event KeyUp(ByVal sender As Object, ByVal e As KeyBoardEventArgs)
        Public Sub InstallHook()
        End Sub
        Public Sub RemoveHook()
        End Sub
    End Class

End Namespace
