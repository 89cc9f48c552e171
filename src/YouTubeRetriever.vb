Imports System.Text.RegularExpressions
Imports System.Threading
Imports Pelbenor.GetDefinitionParams
Imports Google.GData.YouTube
Imports Google.GData.Client

''' <summary>
''' Produces YouTube video embeds for a term in one of two ways, chosen by the wall video setting.
''' With the setting on, it sends a single Cooliris wall snippet that runs the YouTube search inside
''' the player. Otherwise it queries the GData videos feed through the Google client library and
''' sends one embed per entry. Each feed entry takes the next Utils.LocaleMap entry as its target
''' locale, giving it its own definition id. An empty callback with False ends both paths, and the
''' returned Collection is always empty.
''' </summary>
<RetrieverClass("YouTube", "YouTube", "youtube", EnumRetrieverContentTypes.Video, RetrieverLocaleRequirement.LocaleAgnostic, RegisteredRetrieverClassesEnum.Youtube, True)> _
Public Class YouTubeRetriever
    Inherits DefinitionRetrieverBase

#Region "Instance variables"
    ''' <summary>
    ''' VIDEO_ID and OBJECT_HEIGHT each appear twice, and String.Replace swaps every occurrence.
    ''' </summary>
    Private Const EMBED_TEMPLATE As String = "<object id=""youtube_video"" width=""100%"" height=""OBJECT_HEIGHT"">" & _
        "  <param name=""movie"" value=""http://www.youtube.com/v/VIDEO_ID""></param>" & _
        "  <param name=""wmode"" value=""transparent""></param>" & _
        "  <embed src=""http://www.youtube.com/v/VIDEO_ID"" " & _
        "    type=""application/x-shockwave-flash"" wmode=""transparent"" " & _
        "    width=""100%"" height=""OBJECT_HEIGHT"">" & _
        "  </embed></object> "
    ''' <summary>
    ''' $TERM$ appears twice, once in the object flashvars and once in the embed tag, and receives
    ''' the percent-encoded search term.
    ''' </summary>
    Private Const COOLIRIS_EMBED_TEMPLATE As String = "<object id=""o""  " & _
        " classid=""clsid:D27CDB6E-AE6D-11cf-96B8-444553540000""  " & _
        " width=""OBJECT_WIDTH""  height=""OBJECT_HEIGHT"">" & _
        "   <param name=""movie"" " & _
        "     value=""http://apps.cooliris.com/embed/cooliris.swf"" />" & _
        "   <param name=""allowFullScreen"" value=""true"" />" & _
        "   <param name=""allowScriptAccess"" value=""always"" />" & _
        "   <param name=""flashvars"" " & _
        "      value=""feed=api://www.youtube.com/?search=$TERM$&numRows=3&style=dark&tilt=10&showReflections=true&showSearch=false&showShare=false"" />" & _
        "   <embed type=""application/x-shockwave-flash"" " & _
        "     src=""http://apps.cooliris.com/embed/cooliris.swf"" " & _
        "     flashvars=""feed=api://www.youtube.com/?search=$TERM$&numRows=3&style=dark&tilt=10&showReflections=true&showSearch=false&showShare=false"" " & _
        "     width=""OBJECT_WIDTH"" " & _
        "      height=""OBJECT_HEIGHT"" " & _
        "      allowFullScreen=""true"" " & _
        "     allowScriptAccess=""always"">" & _
        "   </embed></object>"
    Private _evtStartTranslationThreads As ManualResetEvent
#End Region

#Region "Constructors/Destructor"
    Public Sub New(ByVal targetLanguage As String)
        MyBase.New(targetLanguage)
    End Sub
#End Region

#Region "Public interface"
    Public Overrides Function GetDefinitions(ByVal params As GetDefinitionParams) As Collection
        Dim term As String = params.term
        Dim workerID As Integer = params.workerID
        Dim sourceLocale As Utils.Locale = params.sourceLocale
        Dim targetLocale As Utils.Locale

        Dim def As String

        ' This path makes no _continueOrWait call; the wall snippet is decorated with the source
        ' locale as both locales and sent as the only result.
        If (Settings.Instance().UseCoolirisWallVideo) Then
            def = COOLIRIS_EMBED_TEMPLATE.Replace("$TERM$", System.Uri.EscapeDataString(term))
            def = def.Replace("OBJECT_WIDTH", "100%")
            def = def.Replace("OBJECT_HEIGHT", "110%")
            def = _decorateDefinition(term, def, _sourceLocale, _sourceLocale, "", True)
            _callback(def, _getDefinitionId(_sourceLocale, _sourceLocale), True, params.workerID, True)
        Else
            Dim tubeEntry As YouTubeBaseEntry
            Dim feed As YouTubeFeed

            ' instantiate a new Query object:
            Dim query As YouTubeQuery = New YouTubeQuery()

            ' see query parameters for more options:
            query.Uri = New Uri("http://gdata.youtube.com/feeds/api/videos")

            query.Formats.Add(CType(2, YouTubeQuery.VideoFormat))

            query.Query = term

            query.StartIndex = 1
            ' Up to 20 entries are requested, but the loop below also stops once the locale map is
            ' exhausted.
            query.NumberToRetrieve = 20

            ' Instantiate a new Service object:
            Dim service As YouTubeService = New YouTubeService("Y", "YOUR_YOUTUBE_CLIENT_ID", "YOUR_YOUTUBE_DEVELOPER_KEY")

            ' Run the query
            feed = service.Query(query)

            Dim enumerator As IEnumerator = Utils.LocaleMap.GetEnumerator()
            Dim strID As String
            For Each tubeEntry In feed.Entries
                If Not enumerator.MoveNext() Then
                    Exit For
                End If
                Dim currentKeyValuePair As KeyValuePair(Of String, Utils.Locale) = CType(enumerator.Current, KeyValuePair(Of String, Utils.Locale))

                targetLocale = currentKeyValuePair.Value
                ' Takes the text between "/v/" and the first "&f=" or "?f=", e.g.
                ' ".../v/abc123?f=videos" yields "abc123". When the pattern does not match,
                ' Replace returns the whole source URL unchanged.
                strID = Regex.Replace(tubeEntry.Content.Src.Content, "^.*?/v/(.*?)[&?]f=.*", "$1")
                def = EMBED_TEMPLATE.Replace("VIDEO_ID", strID)
                def = def.Replace("OBJECT_WIDTH", "100%")
                ' Both sizes are fixed at 100% here, unlike the other retrievers, which derive the
                ' height from the content area width.
                def = def.Replace("OBJECT_HEIGHT", "100%")
                def = _decorateDefinition(term, def, _sourceLocale, targetLocale, "")
                ' Waits once for each result, after decorating and before delivering.
                _continueOrWait(params.workerID, _getDefinitionId(_sourceLocale, targetLocale))
                _callback(def, _getDefinitionId(_sourceLocale, targetLocale), True, params.workerID, True)
                ' Logs the full snippet of every delivered result.
                Utils.Log("YouTube def: " & def)
            Next

        End If
        ' Runs after either branch, so the caller always gets the end signal.
        _callback("", "", False, params.workerID, False)

        Return New Collection()

    End Function

#End Region

#Region "Private helper functions"

#End Region

End Class
