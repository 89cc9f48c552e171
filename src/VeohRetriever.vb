Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Threading
Imports System.Net
Imports System.Xml
Imports System.Xml.XPath
Imports System.Threading.Thread
Imports Pelbenor.GetDefinitionParams

''' <summary>
''' Searches Veoh for a term and hands each video found to the base class callback as an embed
''' snippet built from a template. GetDefinitions sends only the end signal when the wall video
''' setting is on. Otherwise it parses the search XML into an XPathDocument and reads each video's
''' permalinkId. Each result takes the next Utils.LocaleMap entry as its target locale, giving it
''' its own definition id; results arrive only through the callback, and the returned Collection is
''' always empty.
''' </summary>
<RetrieverClass("Veoh", "Veoh Videos", "veoh", EnumRetrieverContentTypes.Video, RetrieverLocaleRequirement.LocaleAgnostic, RegisteredRetrieverClassesEnum.Veoh, False)> _
Public Class VeohRetriever
    Inherits DefinitionRetrieverBase

#Region "Instance variables"
    ''' <summary>
    ''' VIDEO_ID and OBJECT_HEIGHT are markers replaced for each result; the width stays fixed at
    ''' 100%.
    ''' </summary>
    Private Const EMBED_TEMPLATE As String = "<object width=""100%"" height=""OBJECT_HEIGHT""><embed src=""http://www.veoh.com/veohplayer.swf?permalinkId=VIDEO_ID" & _
"&id=" & _
"&player=videodetailsembedded&videoAutoPlay=0"" allowFullScreen=""true"" " & _
"videoAutoPlay=0 autoplay=0 width=""100%"" height=""OBJECT_HEIGHT"" bgcolor=""#FFFFFF"" type=""application/x-shockwave-flash"" pluginspage=""http://www.macromedia.com/go/getflashplayer"">" & _
"</embed></object>"
    Private Const VEOH_API_KEY As String = "YOUR_VEOH_API_KEY"
    Private _evtStartTranslationThreads As ManualResetEvent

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

        If (Settings.Instance().UseCoolirisWallVideo) Then
            _callback("", "", False, params.workerID, False)
            Return New Collection()
        End If

        Dim xmlResults As XPathNodeIterator

        Dim strRESTURl As String = _buildVeohRESTQuery(term)
        Dim responseStream As Stream
        Dim xmlReader As XmlTextReader
        Dim xpathDocumentResults As XPathDocument
        Dim xpathNavigatorResults As XPathNavigator
        Dim resp As HttpWebResponse
        'ANL-33
        resp = PelbenorHTTPUtils.GetHTTPResponseObj(strRESTURl)
        responseStream = resp.GetResponseStream()
        xmlReader = New XmlTextReader(responseStream)
        ' With no resolver set, the reader fetches no external DTDs or entities named in the
        ' response.
        xmlReader.XmlResolver = Nothing
        ' The whole response is loaded into the XPathDocument, so the reader and response can be
        ' closed here, even when parsing throws, before the query runs.
        Try
            xpathDocumentResults = New XPathDocument(xmlReader)
        Finally
            xmlReader.Close()
            resp.Close()
        End Try
        xpathNavigatorResults = xpathDocumentResults.CreateNavigator()

        ' Run the query
        xmlResults = xpathNavigatorResults.Select("/rsp/videoList/video")

        Dim enumerator As IEnumerator = Utils.LocaleMap.GetEnumerator()
        Dim def As String
        Dim permalinkId As String
        Dim currentKeyValuePair As KeyValuePair(Of String, Utils.Locale)
        ' Ends at the last video, since the query asks for at most five, or when the locale map
        ' has no entry left.
        While xmlResults.MoveNext()
            If Not enumerator.MoveNext() Then
                Exit While
            End If
            currentKeyValuePair = CType(enumerator.Current, KeyValuePair(Of String, Utils.Locale))
            targetLocale = currentKeyValuePair.Value
            'ANL-33
            permalinkId = xmlResults.Current.GetAttribute("permalinkId", "")
            def = System.Text.RegularExpressions.Regex.Replace(EMBED_TEMPLATE, "VIDEO_ID", permalinkId)
            def = def.Replace("OBJECT_WIDTH", RetrievalManager.Instance.ContentAreaWidth)
            ' Height keeps a 320:258 ratio to the content area width, e.g. a width of 640 gives
            ' 640/320*258 = 516.
            def = def.Replace("OBJECT_HEIGHT", Math.Round(((RetrievalManager.Instance.ContentAreaWidth / 320) * 258), 0))
            def = _decorateDefinition(term, def, _sourceLocale, targetLocale, "")
            _continueOrWait(params.workerID, _getDefinitionId(_sourceLocale, targetLocale))
            _callback(def, _getDefinitionId(_sourceLocale, targetLocale), True, params.workerID, True)

            ' Pauses 100 ms after each delivered result, so five results add about half a second.
            System.Threading.Thread.Sleep(100)
        End While
        _callback("", "", False, params.workerID, False)

        Return New Collection()

    End Function


    Private Function _buildVeohRESTQuery(ByVal term As String) As String
        ' maxResults=5 caps the number of results, and the term is percent-encoded.
        Return "http://www.veoh.com/rest/v2/execute.xml?method=veoh.search.video&userQuery=" & Uri.EscapeDataString(term) & "&apiKey=" & VEOH_API_KEY & "&maxResults=5"
    End Function
#End Region 'Public interface

#Region "Private helper functions"

#End Region 'Private helper functions

#Region "Nested types"
#End Region 'Nested types
End Class
