Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Xml.XPath
Imports System.Threading.Thread
Imports Pelbenor.GetDefinitionParams

''' <summary>
''' Searches Blip.TV for a term and hands up to five video embed snippets to the base class
''' callback, one call per result. GetDefinitions reads the search XML, then for each item id
''' fetches the oEmbed reply and cuts out and resizes its embed tag. Each result takes the next
''' Utils.LocaleMap entry as its target locale, which gives it its own definition id. A final empty
''' callback with False marks the end, and the returned Collection is always empty.
''' </summary>
<RetrieverClass("Blip.TV", "Blip.TV", "bliptv", EnumRetrieverContentTypes.Video, RetrieverLocaleRequirement.LocaleAgnostic, RegisteredRetrieverClassesEnum.Bliptv, False)> _
Public Class BlipTvRetriever
    Inherits DefinitionRetrieverBase

#Region "Instance variables"
#End Region 'Instance variables

#Region "Constructors/Destructor"
    Public Sub New(ByVal targetLanguage As String)
        MyBase.New(targetLanguage)
    End Sub
#End Region 'Constructors/Destructor

#Region "Public interface"
    Public Overrides Function GetDefinitions(ByVal params As GetDefinitionParams) As Collection
        Dim term As String = params.term
        Dim workerID As Integer = params.workerID
        Dim sourceLocale As Utils.Locale = params.sourceLocale
        Dim targetLocale As Utils.Locale = params.targetLocale

        _continueOrWait(params.workerID, _getDefinitionId(_sourceLocale, Nothing))

        ' With the wall video setting on, no search runs: the end signal is sent alone and an
        ' empty Collection is returned.
        If (Settings.Instance().UseCoolirisWallVideo) Then
            _callback("", "", False, params.workerID, False)
            Return New Collection()
        End If

        Dim xmlResults As XPathNodeIterator
        'ANL-33
        Dim strRESTURl As String = _buildBlipTVRESTQuery(term)
        Dim xpathNavigatorResults As XPathNavigator

        xpathNavigatorResults = PelbenorHTTPUtils.GetHTTPResponseXMLNavigator(strRESTURl, False)

        ' Run the query
        xmlResults = xpathNavigatorResults.Select("/response/payload/asset/item_id")

        Dim enumerator As IEnumerator = Utils.LocaleMap.GetEnumerator()
        Dim def As String
        Dim strEmbedHTTPResultsURL As String
        Dim xmlEmbedResultsString As String
        Dim item_id As String
        Dim currentKeyValuePair As KeyValuePair(Of String, Utils.Locale)
        Dim i As Integer
        i = 0
        ' VB's And evaluates both sides, so MoveNext still runs once i reaches 5. The loop ends
        ' after at most five results or when the locale map runs out, and results with no embed
        ' count toward the five.
        While xmlResults.MoveNext() And i < 5
            If Not enumerator.MoveNext() Then
                Exit While
            End If
            currentKeyValuePair = CType(enumerator.Current, KeyValuePair(Of String, Utils.Locale))
            targetLocale = currentKeyValuePair.Value
            'ANL-33
            item_id = xmlResults.Current().Value
            strEmbedHTTPResultsURL = _buildBlipTVoEmbedURL(item_id)
            xmlEmbedResultsString = PelbenorHTTPUtils.GetHTTPResponseString(strEmbedHTTPResultsURL)
            ' This is a greedy match within one line, from the first <embed to the last </embed>;
            ' no match yields "", so the check below skips the result.
            def = System.Text.RegularExpressions.Regex.Match(xmlEmbedResultsString, "<embed.*</embed>").ToString()
            ' Turns JSON-escaped \" sequences back into plain quotes so the width and height
            ' patterns can match.
            def = System.Text.RegularExpressions.Regex.Replace(def, "\\""", """", RegexOptions.Compiled)
            def = System.Text.RegularExpressions.Regex.Replace(def, "width=""[0-9]*""", "width=""100%""", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Compiled)
            ' Height keeps a 310:247 ratio to the content area width, e.g. a width of 620 gives
            ' 620/310*247 = 494.
            def = System.Text.RegularExpressions.Regex.Replace(def, "height=""[0-9]*""", "height=""" & Math.Round((RetrievalManager.Instance.ContentAreaWidth / 310) * 247, 0) & """", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Compiled)
            'ANL-36
            If (def <> "") Then
                _continueOrWait(params.workerID, _getDefinitionId(_sourceLocale, targetLocale))
                def = _decorateDefinition(term, def, _sourceLocale, targetLocale, "", False)
                _callback(def, _getDefinitionId(_sourceLocale, targetLocale), True, params.workerID, True)
            End If
            i += 1
        End While
        ' Sent after the loop so the caller knows no more results follow.
        _callback("", "", False, params.workerID, False)

        Return New Collection()

    End Function


    Private Function _buildBlipTVRESTQuery(ByVal term As String) As String
        ' EscapeDataString percent-encodes the term, e.g. "cat video" becomes "cat%20video".
        Return "http://www.blip.tv/search/?skin=api&search=" & Uri.EscapeDataString(term)
    End Function

    ''' <summary>
    ''' The item id goes into the URL unescaped, and the reply is requested as JSON, which is why
    ''' quotes arrive escaped.
    ''' </summary>
    Private Function _buildBlipTVoEmbedURL(ByVal fileId As String)
        'Seems like an oEmbed url has this pattern to point to our video
        Return "http://blip.tv/oembed/?url=http://blip.tv/file/" & fileId & "&format=json"
    End Function
#End Region 'Public interface

#Region "Private helper functions"

#End Region 'Private helper functions

#Region "Nested types"
#End Region 'Nested types
End Class
