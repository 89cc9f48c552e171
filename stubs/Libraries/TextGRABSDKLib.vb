' Stand-in for the TextGRAB SDK's screen-text capture (an OS service): reads the word at a screen
' point from this program's own windows; a window that gives no text there is named instead.
Imports System.Drawing
Imports System.Windows.Forms
Namespace TextGRABSDKLib

    Public Class TextGRABSDKClass
        ' The word at (x, y): a text box's word at that character, a label's text; Nothing when the
        ' window there gives no text, windowTitle then names that window ("" for no window of ours).
        Public Function CaptureWordFromPoint(ByVal x As Integer, ByVal y As Integer, ByRef windowTitle As String) As String
            Dim p As New Point(x, y), f As Form = Nothing, t As String = "", word As String = Nothing
            For Each o As Form In Application.OpenForms
                If o.Visible AndAlso o.Bounds.Contains(p) Then f = o
            Next
            If f IsNot Nothing Then
                Dim read As MethodInvoker = Sub() word = _readAt(f, p, t)
                If f.InvokeRequired Then f.Invoke(read) Else read()
            End If
            windowTitle = t
            Return word
        End Function

        Private Shared Function _readAt(ByVal c As Control, ByVal p As Point, ByRef title As String) As String
            title = c.Text
            While c IsNot Nothing
                If TypeOf c Is TextBoxBase Then Return WordAt(c.Text, DirectCast(c, TextBoxBase).GetCharIndexFromPosition(c.PointToClient(p)))
                If TypeOf c Is Label Then Return c.Text
                c = c.GetChildAtPoint(c.PointToClient(p), GetChildAtPointSkip.Invisible)
            End While
            Return Nothing
        End Function

        ' The run of letters and digits around index i; "" when i is not on one.
        Public Shared Function WordAt(ByVal s As String, ByVal i As Integer) As String
            If i < 0 OrElse i >= s.Length OrElse Not Char.IsLetterOrDigit(s(i)) Then Return ""
            Dim a As Integer = i, b As Integer = i
            While a > 0 AndAlso Char.IsLetterOrDigit(s(a - 1))
                a -= 1
            End While
            While b < s.Length - 1 AndAlso Char.IsLetterOrDigit(s(b + 1))
                b += 1
            End While
            Return s.Substring(a, b - a + 1)
        End Function
    End Class

End Namespace
