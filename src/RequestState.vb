Imports System.Net

''' <summary>
''' Carries a web request and its response between BeginGetResponse and its callback.
''' </summary>
Public Class RequestState
    Public request As HttpWebRequest
    Public response As HttpWebResponse
End Class
