' Stand-in for the Google Data client library (Google.GData.Client): the query, service and Atom types
' the YouTube and Picasa retrievers use. Service queries do a real HTTP GET (System.Net.WebRequest,
' so the default proxy applies) of the URL built from the query and parse the Atom feed.
Imports <xmlns:a="http://www.w3.org/2005/Atom">
Imports System.Net

Namespace Google.GData.Client
    Public Class AtomUri
        Public Property Content As String
        Public Sub New(s As String)
            Content = s
        End Sub
        Public Overrides Function ToString() As String
            Return Content
        End Function
    End Class

    Public Class AtomTextConstruct
        Public Property Text As String
    End Class

    Public Class AtomContent
        Public Property Type As String
        Public Property Src As New AtomUri(Nothing)
    End Class

    Public Class AtomPerson
        Public Property Name As String
        Public Property Uri As New AtomUri(Nothing)
    End Class

    Public Class AtomLink
        Public Property Rel As String
        Public Property Type As String
        Public Property HRef As New AtomUri(Nothing)
        Public ReadOnly Property AbsoluteUri As String
            Get
                Return HRef.Content
            End Get
        End Property
    End Class

    Public Class AtomEntry
        Public Property Title As New AtomTextConstruct
        Public Property Summary As New AtomTextConstruct
        Public Property Content As New AtomContent
        Public ReadOnly Property Authors As New List(Of AtomPerson)
        Public ReadOnly Property Links As New List(Of AtomLink)

        Protected Friend Overridable Sub Parse(e As XElement)
            Title.Text = e.<a:title>.Value
            Summary.Text = e.<a:summary>.Value
            Content.Type = e.<a:content>.@type
            Content.Src.Content = e.<a:content>.@src
            For Each p In e.<a:author>
                Authors.Add(New AtomPerson With {.Name = p.<a:name>.Value, .Uri = New AtomUri(p.<a:uri>.Value)})
            Next
            For Each l In e.<a:link>
                Links.Add(New AtomLink With {.Rel = l.@rel, .Type = l.@type, .HRef = New AtomUri(l.@href)})
            Next
        End Sub
    End Class

    Public Class AtomFeed
        Public ReadOnly Property Entries As New List(Of AtomEntry)
    End Class

    Public Class FeedQuery
        Public Property Uri As Uri
        Public Property Query As String
        Public Property StartIndex As Integer
        Public Property NumberToRetrieve As Integer

        Public Sub New()
        End Sub
        Public Sub New(baseUri As String)
            Uri = New Uri(baseUri)
        End Sub

        Protected Overridable Sub AddParameters(ps As List(Of String))
            If Not String.IsNullOrEmpty(Query) Then ps.Add("q=" & System.Uri.EscapeDataString(Query))
            If StartIndex > 0 Then ps.Add("start-index=" & StartIndex)
            If NumberToRetrieve > 0 Then ps.Add("max-results=" & NumberToRetrieve)
        End Sub

        Friend Function FullUri() As String
            Dim ps As New List(Of String)
            AddParameters(ps)
            Dim s = Uri.AbsoluteUri
            Return If(ps.Count = 0, s, s & If(s.Contains("?"), "&", "?") & String.Join("&", ps))
        End Function
    End Class

    Public Class Service
        ''' <summary>
        ''' The application name is ignored here, while the library's Service puts it in the
        ''' User-Agent header of its requests.
        ''' </summary>
        Public Sub New(applicationName As String)
        End Sub

        Protected Function QueryFeed(Of TFeed As {AtomFeed, New}, TEntry As {AtomEntry, New})(q As FeedQuery) As TFeed
            Dim feed As New TFeed
            ' No credentials or extra headers are sent, and an HTTP failure comes out as the
            ' WebException from GetResponse rather than the library's GDataRequestException.
            Using r = WebRequest.Create(q.FullUri()).GetResponse(), s = r.GetResponseStream()
                For Each e In XDocument.Load(s).Root.<a:entry>
                    Dim entry As New TEntry
                    entry.Parse(e)
                    feed.Entries.Add(entry)
                Next
            End Using
            Return feed
        End Function
    End Class
End Namespace
