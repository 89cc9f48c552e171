Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Threading
Imports System.Net
Imports System.Xml
Imports System.Xml.XPath
Imports System.Threading.Thread
Imports Pelbenor.GetDefinitionParams
Imports System.Security.Cryptography

''' <summary>
''' Searches Vimeo through its signed REST API and hands each clip found to the base class callback
''' as an embed snippet. _buildVimeoRESTQuery computes an MD5 signature from the shared secret and
''' the call's parameters. GetDefinitions loads the XML reply, closes the response, then fills the
''' template with each video's id. Each result takes the next Utils.LocaleMap entry as its target
''' locale so it gets its own definition id. An empty callback with False ends the run, and the
''' returned Collection is always empty.
''' </summary>
<RetrieverClass("Vimeo", "Vimeo Video", "vimeo", EnumRetrieverContentTypes.Video, RetrieverLocaleRequirement.LocaleAgnostic, RegisteredRetrieverClassesEnum.Vimeo, False)> _
Public Class VimeoRetriever
    Inherits DefinitionRetrieverBase

#Region "Instance variables"
    ''' <summary>
    ''' VIDEO_ID and OBJECT_HEIGHT each occur twice, once in the object parameters and once in the
    ''' embed tag, and every occurrence is replaced for each result.
    ''' </summary>
    Private Const EMBED_TEMPLATE As String = "<object width=""100%"" height=""OBJECT_HEIGHT""><param name=""allowfullscreen"" value=""true"" />" & _
        "<param name=""allowscriptaccess"" value=""always"" />" & _
        "<param name=""movie"" value=""http://vimeo.com/moogaloop.swf?clip_id=VIDEO_ID&amp;server=vimeo.com&amp;show_title=1&amp;" & _
        "show_byline=1&amp;show_portrait=0&amp;color=&amp;fullscreen=1"" />" & _
        "<embed src=""http://vimeo.com/moogaloop.swf?clip_id=VIDEO_ID&amp;server=vimeo.com&amp;show_title=1&amp;show_byline=1&amp;" & _
        "show_portrait=0&amp;color=&amp;fullscreen=1"" type=""application/x-shockwave-flash"" allowfullscreen=""true"" allowscriptaccess=""always""" & _
        " width=""100%"" height=""OBJECT_HEIGHT""></embed></object><br />"
    Private Const VIMEO_API_KEY As String = "YOUR_VIMEO_API_KEY"
    ''' <summary>
    ''' Used only inside the signature; it never appears in the request URL.
    ''' </summary>
    Private Const VIMEO_SHARED_SECRET As String = "YOUR_VIMEO_SHARED_SECRET"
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

        Dim strRESTURl As String = _buildVimeoRESTQuery(term)
        Dim responseStream As Stream
        Dim xmlReader As XmlTextReader
        Dim xpathDocumentResults As XPathDocument
        Dim xpathNavigatorResults As XPathNavigator
        Dim resp As HttpWebResponse

        resp = PelbenorHTTPUtils.GetHTTPResponseObj(strRESTURl)
        responseStream = resp.GetResponseStream()
        xmlReader = New XmlTextReader(responseStream)
        ' With no resolver set, the reader fetches no external DTDs or entities named in the
        ' response.
        xmlReader.XmlResolver = Nothing
        ' Parsing fully into the XPathDocument lets the reader and response close here, even on a
        ' parse error.
        Try
            xpathDocumentResults = New XPathDocument(xmlReader)
        Finally
            xmlReader.Close()
            resp.Close()
        End Try
        xpathNavigatorResults = xpathDocumentResults.CreateNavigator()

        ' Run the query
        xmlResults = xpathNavigatorResults.Select("/rsp/videos/video")

        Dim enumerator As IEnumerator = Utils.LocaleMap.GetEnumerator()
        Dim def As String
        Dim id As String
        Dim currentKeyValuePair As KeyValuePair(Of String, Utils.Locale)
        ' Stops at the last video or when the locale map runs out.
        While xmlResults.MoveNext()
            If Not enumerator.MoveNext() Then
                Exit While
            End If
            currentKeyValuePair = CType(enumerator.Current, KeyValuePair(Of String, Utils.Locale))
            targetLocale = currentKeyValuePair.Value
            'ANL-33
            id = xmlResults.Current.GetAttribute("id", "")
            ' Regex.Replace with a plain-text pattern swaps both VIDEO_ID markers in one call.
            def = System.Text.RegularExpressions.Regex.Replace(EMBED_TEMPLATE, "VIDEO_ID", id)
            def = def.Replace("OBJECT_WIDTH", RetrievalManager.Instance.ContentAreaWidth)
            ' Height keeps a 320:233 ratio to the content area width, e.g. a width of 640 gives
            ' 640/320*233 = 466.
            def = def.Replace("OBJECT_HEIGHT", Math.Round(((RetrievalManager.Instance.ContentAreaWidth / 320) * 233), 0))
            def = _decorateDefinition(term, def, _sourceLocale, targetLocale, "")
            _continueOrWait(params.workerID, _getDefinitionId(_sourceLocale, targetLocale))
            _callback(def, _getDefinitionId(_sourceLocale, targetLocale), True, params.workerID, True)
        End While
        _callback("", "", False, params.workerID, False)

        Return New Collection()

    End Function

    Private Function _buildVimeoRESTQuery(ByVal term As String) As String
        'Signs the rest method and params with an MD5 hash.
        'Send only methods and params in alphabetical order.

        ' Use the new MD5CryptoServiceProvider
        Dim myRetVal As Byte()
        Dim i As Integer
        Dim md5Provider As New MD5CryptoServiceProvider()

        ' The secret comes first, then each parameter name followed by its value, with the names
        ' in alphabetical order: api_key, method, per_page, query.
        Dim myUnhashed As String = VIMEO_SHARED_SECRET & "api_key" & VIMEO_API_KEY & "method" & "vimeo.videos.search" & "per_page" & "1" & "query" & term

        ' This hashes the string's bytes
        myRetVal = md5Provider.ComputeHash(System.Text.Encoding.Default.GetBytes(myUnhashed))

        Dim myCryptedString As String

        'stringbuilder to concatenate the hash as hex
        Dim myResultString As New StringBuilder()

        ' Each byte becomes two lowercase hex digits, so the 16-byte MD5 hash gives a 32-character
        ' signature.
        For i = 0 To myRetVal.Length - 1

            'Adding to StringBuilder as bytes in sequence
            myResultString.Append(myRetVal(i).ToString("x2"))

        Next i
        myCryptedString = myResultString.ToString()

        ' The signature goes in api_sig, and the term is percent-encoded for the URL.
        Return "http://vimeo.com/api/rest?api_key=" & VIMEO_API_KEY & "&method=vimeo.videos.search&query=" & Uri.EscapeDataString(term) & "&per_page=5" & "&api_sig=" & myCryptedString

    End Function
#End Region 'Public interface

#Region "Private helper functions"

#End Region 'Private helper functions

#Region "Nested types"
#End Region 'Nested types
End Class
