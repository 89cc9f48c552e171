' Stand-in for the Google Data client library (Google.GData.Photos and Google.GData.Extensions.MediaRss):
' Picasa Web Albums queries, service, feed entries with their media group and gphoto values.
Imports <xmlns:media="http://search.yahoo.com/mrss/">
Imports <xmlns:gphoto="http://schemas.google.com/photos/2007">
Imports Google.GData.Client
Imports Google.GData.Extensions.MediaRss

Namespace Google.GData.Extensions.MediaRss
    Public Class MediaThumbnail
        Public Property Url As String
    End Class

    Public Class MediaGroup
        Public ReadOnly Property Thumbnails As New List(Of MediaThumbnail)
    End Class
End Namespace

Namespace Google.GData.Photos
    Public Class PicasaQuery
        Inherits FeedQuery

        Public Sub New(queryUri As String)
            MyBase.New(queryUri)
        End Sub

        Public Shared Function CreatePicasaUri(userID As String) As String
            Return "http://picasaweb.google.com/data/feed/api/user/" & Uri.EscapeDataString(userID)
        End Function
    End Class

    Public Class PhotoQuery
        Inherits PicasaQuery
        Public Sub New(queryUri As String)
            MyBase.New(queryUri)
        End Sub
    End Class

    Public Class AlbumQuery
        Inherits PicasaQuery
        Public Sub New(queryUri As String)
            MyBase.New(queryUri)
        End Sub
    End Class

    Public Class PicasaEntry
        Inherits AtomEntry

        Public Property Media As New MediaGroup
        Private ReadOnly _photo As New Dictionary(Of String, String)

        Public Function GetPhotoExtensionValue(name As String) As String
            Dim v As String = Nothing
            Return If(_photo.TryGetValue(name, v), v, Nothing)
        End Function

        Protected Friend Overrides Sub Parse(e As XElement)
            MyBase.Parse(e)
            ' Only each thumbnail's url is kept; the library's MediaThumbnail also carries its
            ' width and height.
            For Each t In e.<media:group>.<media:thumbnail>
                Media.Thumbnails.Add(New MediaThumbnail With {.Url = t.@url})
            Next
            For Each g In e.Elements().Where(Function(x) x.Name.Namespace = GetXmlNamespace(gphoto))
                _photo(g.Name.LocalName) = g.Value
            Next
        End Sub
    End Class

    Public Class PicasaFeed
        Inherits AtomFeed
    End Class

    ''' <summary>
    ''' Only AlbumId, PhotoTitle and PhotoSummary are read here; the library's PhotoAccessor exposes
    ''' more of the entry's gphoto values.
    ''' </summary>
    Public Class PhotoAccessor
        Private ReadOnly _entry As PicasaEntry
        Public Sub New(entry As PicasaEntry)
            _entry = entry
        End Sub
        Public ReadOnly Property AlbumId As String
            Get
                Return _entry.GetPhotoExtensionValue("albumid")
            End Get
        End Property
        Public ReadOnly Property PhotoTitle As String
            Get
                Return _entry.Title.Text
            End Get
        End Property
        Public ReadOnly Property PhotoSummary As String
            Get
                Return _entry.Summary.Text
            End Get
        End Property
    End Class

    Public Class PicasaService
        Inherits Service

        Public Sub New(applicationName As String)
            MyBase.New(applicationName)
        End Sub

        Public Function Query(q As PicasaQuery) As PicasaFeed
            Return QueryFeed(Of PicasaFeed, PicasaEntry)(q)
        End Function
    End Class
End Namespace
