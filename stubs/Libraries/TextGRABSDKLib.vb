' Stand-in for the TextGRAB SDK's screen-text capture (an OS service): reads the word at a screen
' point from this program's own windows; a window that gives no text there is named instead.
Imports System.Drawing
Imports System.Windows.Forms
Namespace TextGRABSDKLib

    Public Class TextGRABSDKClass
        ' The word at (x, y): a text box's word at that character, a label's text; Nothing when the
        ' window there gives no text, windowTitle then names that window ("" for no window of ours).
        Public Function CaptureWordFromPoint(ByVal x As Integer, ByVal y As Integer, ByRef windowTitle As String) As String
            Dim forms As FormCollection = Application.OpenForms, t As String = "", word As String = Nothing
            If forms.Count > 0 AndAlso forms(0).InvokeRequired Then
                forms(0).Invoke(New MethodInvoker(Sub() word = CaptureWordFromPoint(x, y, t)))
                windowTitle = t
                Return word
            End If
            Dim p As New Point(x, y), c As Control = Nothing
            For Each f As Form In forms
                If f.Visible AndAlso f.Bounds.Contains(p) Then c = f
            Next
            windowTitle = If(c Is Nothing, "", c.Text)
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
