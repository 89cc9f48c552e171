' Stand-in for WindowsHookLib's global mouse and keyboard hooks (an OS service): raises the hook
' events for the input that reaches this program's own windows, seen through a message filter.
' A handled event swallows its message.
Imports System.Windows.Forms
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
        Implements IMessageFilter
        Public Event MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        Public Event MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        Public Event MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        Private _last As Drawing.Point
        Public Sub InstallHook()
            Application.AddMessageFilter(Me)
        End Sub
        Public Sub RemoveHook()
            Application.RemoveMessageFilter(Me)
        End Sub
        Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            ' Only pointer moves and right-button presses and releases pass; left, middle and
            ' wheel input raise no event here, while WindowsHookLib reports every button.
            If m.Msg <> &H200 AndAlso m.Msg <> &H204 AndAlso m.Msg <> &H205 Then Return False
            ' The pointer's screen position: Mono also sends WM_MOUSEMOVE (with stale client
            ' coordinates) when a window changes under a resting pointer, which is no move.
            Dim p As Drawing.Point = Control.MousePosition
            If m.Msg = &H200 AndAlso p = _last Then Return False
            _last = p
            Dim e As New MouseEventArgs(If(m.Msg = &H200, MouseButtons.None, MouseButtons.Right), If(m.Msg = &H204, 1, 0), p.X, p.Y, 0)
            Select Case m.Msg
                Case &H200 : RaiseEvent MouseMove(Me, e)
                Case &H204 : RaiseEvent MouseDown(Me, e)
                Case Else : RaiseEvent MouseUp(Me, e)
            End Select
            Return e.Handled
        End Function
    End Class

    Public Class KeyboardHook
        Inherits System.ComponentModel.Component
        Implements IMessageFilter
        Public Event KeyDown(ByVal sender As Object, ByVal e As KeyBoardEventArgs)
        Public Event KeyUp(ByVal sender As Object, ByVal e As KeyBoardEventArgs)
        Public Sub InstallHook()
            Application.AddMessageFilter(Me)
        End Sub
        Public Sub RemoveHook()
            Application.RemoveMessageFilter(Me)
        End Sub
        Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            If m.Msg < &H100 OrElse m.Msg > &H105 OrElse m.Msg = &H102 OrElse m.Msg = &H103 Then Return False
            Dim e As New KeyBoardEventArgs(CType(m.WParam.ToInt32() And &HFFFF, Keys))
            If m.Msg = &H100 OrElse m.Msg = &H104 Then RaiseEvent KeyDown(Me, e) Else RaiseEvent KeyUp(Me, e)
            Return e.Handled
        End Function
    End Class

End Namespace
