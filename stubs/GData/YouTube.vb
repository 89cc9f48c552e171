' Stand-in for the Google Data client library (Google.GData.YouTube): video search query, service and feed.
Imports Google.GData.Client

Namespace Google.GData.YouTube
    Public Class YouTubeQuery
        Inherits FeedQuery

        Public Enum VideoFormat
            FormatUndefined = 0
            RTSP = 1
            Embeddable = 5
            Mobile = 6
        End Enum

        Public ReadOnly Property Formats As New List(Of VideoFormat)

        Protected Overrides Sub AddParameters(ps As List(Of String))
            MyBase.AddParameters(ps)
            If Formats.Count > 0 Then ps.Add("format=" & String.Join(",", Formats.Select(Function(f) CInt(f))))
        End Sub
    End Class

    Public Class YouTubeBaseEntry
        Inherits AtomEntry
    End Class

    Public Class YouTubeFeed
        Inherits AtomFeed
    End Class

    Public Class YouTubeService
        Inherits Service

        ''' <summary>
        ''' Client and developerKey are ignored; the library's YouTubeService sends the developer
        ''' key with each request.
        ''' </summary>
        Public Sub New(applicationName As String, client As String, developerKey As String)
            MyBase.New(applicationName)
        End Sub

        Public Function Query(q As YouTubeQuery) As YouTubeFeed
            Return QueryFeed(Of YouTubeFeed, YouTubeBaseEntry)(q)
        End Function
    End Class
End Namespace
