Imports System.Xml.XPath
Imports System.Net
''' <summary>
''' Registers the class as a sound retriever that determines its own source locale.
''' </summary>
<RetrieverClass("SoundCloud", "SoundCloud", "soundcloud", _
EnumRetrieverContentTypes.Sound, _
RetrieverLocaleRequirement.AutoDeterminesSourceLocale, _
RegisteredRetrieverClassesEnum.SoundCloud, True)> _
Public Class SoundCloudRetriever
    Inherits DefinitionRetrieverBase

    ''' <summary>
    ''' TRACK_URL appears twice and is filled with the HTML-encoded permalink. TRACK_NAME is encoded
    ''' as well, while ARTIST_NAME becomes a lookup link.
    ''' </summary>
    Const PLAYER_TEMPLATE = "<object height=""81"" width=""100%""> <param name=""movie"" value=""http://player.soundcloud.com/player.swf?url=TRACK_URL&amp;show_comments=true&amp;auto_play=false&amp;color=00ff8d""></param> <param name=""allowscriptaccess"" value=""always""></param> <embed allowscriptaccess=""always"" height=""81"" src=""http://player.soundcloud.com/player.swf?url=TRACK_URL&amp;show_comments=true&amp;auto_play=false&amp;color=00ff8d"" type=""application/x-shockwave-flash"" width=""100%""></embed> </object>  <span>TRACK_NAME  by  ARTIST_NAME</a></span> "

    Sub New(ByVal targetLanguage As String)
        MyBase.New(targetLanguage)
    End Sub

    Public Overrides Function GetDefinitions(ByVal params As GetDefinitionParams) As Microsoft.VisualBasic.Collection

        Dim term As String = params.term
        Dim workerId As Integer = params.workerID
        Dim targetLocale As Locale

        Dim defn As String
        defn = ""

        ' _continueOrWait runs once with the source-locale id before the request, and again for
        ' each track.
        _continueOrWait(params.workerID, _getDefinitionId(_sourceLocale, _sourceLocale))
        ' The escaped term is wrapped in literal double quotes in the q parameter.
        Dim url = "http://api.soundcloud.com/tracks?filter=streamable&consumer_key=YOUR_SOUNDCLOUD_CONSUMER_KEY&q=""" & Uri.EscapeDataString(term) & """"
        Dim navigator As XPathNavigator = PelbenorHTTPUtils.GetHTTPResponseXMLNavigator(url, False)

        Dim nodes As XPathNodeIterator = navigator.Select("/tracks/track")
        Dim langEnumerator As Collections.IEnumerator
        langEnumerator = LocaleMap.GetEnumerator

        ' Tracks are paired with successive LocaleMap entries to get distinct div ids, so no more
        ' tracks are sent than there are locales.
        While (nodes.MoveNext)
            If Not langEnumerator.MoveNext Then Exit While
            Dim p As KeyValuePair(Of String, Locale) = langEnumerator.Current
            targetLocale = p.Value

            ' Each track needs title, permalink-url and user/username nodes. If one is missing,
            ' SelectSingleNode returns Nothing and .Value throws out of the method.
            Dim trackName As String = nodes.Current.SelectSingleNode("title").Value
            Dim trackUrl As String = nodes.Current.SelectSingleNode("permalink-url").Value
            Dim artistName As String = nodes.Current.SelectSingleNode("user").SelectSingleNode("username").Value


            defn = PLAYER_TEMPLATE.Replace("TRACK_URL", WebUtility.HtmlEncode(trackUrl))
            defn = defn.Replace("TRACK_NAME", WebUtility.HtmlEncode(trackName))
            defn = defn.Replace("ARTIST_NAME", PelbenorTextUtils.BuildPelbenorLink(artistName, artistName))


            defn = _decorateDefinition(term, defn, _sourceLocale, targetLocale)

            _continueOrWait(params.workerID, _getDefinitionId(_sourceLocale, targetLocale))
            ' Each track goes out as a partial result. The empty, non-partial call after the loop
            ' comes last, even when no track matched.
            _callback.Invoke(defn, _getDefinitionId(_sourceLocale, targetLocale), True, params.workerID, True)
        End While
        _callback.Invoke("", "", False, params.workerID, False)

        Return New Collection


    End Function
End Class
