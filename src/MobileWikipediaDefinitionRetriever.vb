Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Xml
Public Class MobileWikipediaDefinitionRetriever
    Implements IDefinitionRetriever



    ''' <summary>
    ''' Reassigned on each pass of the GetDefinitions loop, so these hold only the most recent
    ''' request and response.
    ''' </summary>
    Private request As HttpWebRequest
    Private response As HttpWebResponse


    Private _targetLocale As Locale
    ''' <summary>
    ''' Set by AsyncGetDefinition and invoked on every exit of GetDefinitions, so AsyncGetDefinition
    ''' must run first.
    ''' </summary>
    Private _callback As IDefinitionRetriever.ProgressCallback

    Const WikiMediaNS As String = "http://www.mediawiki.org/xml/export-0.3/"

    ''' <summary>
    ''' Returns at once. The lookup runs on a new thread that receives the term and worker id and
    ''' reports only through the stored callback.
    ''' </summary>
    Public Sub AsyncGetDefinition(ByVal term As String, ByVal workerId As Integer, ByVal progressCallBack As IDefinitionRetriever.ProgressCallback) Implements IDefinitionRetriever.AsyncGetDefinition
        Dim params As New GetDefinitionParams
        Utils.Log("In AsyncGetDefinition, workerId: " & CStr(workerId))

        _callback = progressCallBack
        'launch the work on another thread
        params.workerID = workerId
        params.term = term
        Dim t As New Threading.Thread(AddressOf GetDefinitions)
        t.Start(params)
    End Sub


    Public Function GetDefinitions(ByVal params As GetDefinitionParams) As Collection Implements IDefinitionRetriever.GetDefinitions
        Dim results As New Collection
        Dim redirectCount As Integer = 0
        While (True)
            Try
                Dim headers As WebHeaderCollection
                Dim retMessage As String
                Utils.Log("in MobileWikipedia.GetDefinitions, term = " & params.term)
                ' The term is trimmed, lower-cased and URL-encoded, so " New York " gives
                ' go=new+york on the target language's mobile host.
                Dim uri As String = "http://" & _targetLocale.LanguageCode & _
                ".mobile.wikipedia.org/transcode.php?go=" & FormatWikiTerm(Trim(params.term.ToLower.Trim))

                request = DirectCast(HttpWebRequest.Create(uri), HttpWebRequest)
                request.Method = "GET"
                request.Credentials = CredentialCache.DefaultCredentials
                request.Accept = "text/html"
                response = DirectCast(request.GetResponse(), HttpWebResponse)

                Dim stream As Stream = response.GetResponseStream()
                Dim reader As TextReader = New StreamReader(stream)
                Dim resp As String = reader.ReadToEnd
                reader.Close()
                response.Close()
                Utils.Log("Got result: " & resp)

                'following redirect
                If (resp.ToUpper.StartsWith("#REDIRECT")) Then
                    ' Takes the link target of a redirect page, case-insensitively across the
                    ' whole text, so "#REDIRECT [[Paris]] ..." sets the term to Paris.
                    params.term = System.Text.RegularExpressions.Regex.Replace(resp, "(?i:#REDIRECT)\s*\[\[([^\]]*)\]\].*", "$1", System.Text.RegularExpressions.RegexOptions.Singleline).Trim()
                    redirectCount += 1
                    ' Redirect counts 1 and 2 are followed. A third redirect in a row ends the
                    ' lookup with an empty definition, so at most three requests are made.
                    If (redirectCount <= 2) Then Continue While
                    Utils.Log("returning after 3rd redirect")
                    _callback.Invoke("", "", False, params.workerID, False)
                    Return results
                End If


                ' The parsed HTML goes both into results and to the callback. An empty string
                ' means the page lacked the expected separators.
                Dim definition As String = ParseWPDefinition(resp, params.term, results)
                _callback.Invoke(definition, "", False, params.workerID, False)

                Return results
            Catch ex As Exception
                Utils.LogException(Me.GetType, Reflection.MethodBase.GetCurrentMethod, ex, True)
                _callback.Invoke("", "", False, params.workerID, False)
                Return New Collection
            End Try
        End While
    End Function
    ''' <summary>
    ''' parse text from Wikipedia, format it in our way, and add to given results collection
    ''' </summary>
    ''' <param name="text">page text as returned from mobile wikipedia</param>
    ''' <param name="results">collection to add results to</param>
    Private Function ParseWPDefinition(ByVal text As String, ByVal term As String, ByRef results As Collection) As String
        Dim definition As String = ""

        Dim mightContainEnglish As Boolean = False

        definition = text

        ' The article text sits between the first two separator lines, so fewer than two matches
        ' yields an empty definition.
        If Regex.Matches(definition, ".*----------<br[ ]?/>", RegexOptions.IgnoreCase).Count < 2 Then
            Return ""
        End If

        ' Repeated until no pair is left, because one Replace pass does not merge runs: three
        ' breaks become two, then one.
        While Regex.Match(definition, "<br />\n*<br />", RegexOptions.IgnoreCase).Success
            definition = Regex.Replace(definition, "<br />\n*<br />", "<br />", RegexOptions.IgnoreCase)
        End While
        definition = Regex.Replace(definition, "<hr />(.*)<hr />", "$1")
        ' This step and the next keep only the text between the first and second separators.
        definition = Regex.Replace(definition, "^.*?----------<br/>", "", RegexOptions.Singleline)
        definition = Regex.Replace(definition, "----------<br/>.*$", "", RegexOptions.Singleline)
        definition = Regex.Replace(definition, "src\s?=\s?""image\.php\?", "src=""http://" & _targetLocale.LanguageCode & ".mobile.wikipedia.org/image.php?")
        Dim decorator As MatchEvaluator = AddressOf WPLinksEvaluator
        ' Each internal transcode link is rebuilt by WPLinksEvaluator; group 1 holds the linked
        ' term and group 2 the link text.
        definition = Regex.Replace(definition, "<a href=""[/]?transcode.php\?go=(.*?)&amp;PHPSESSID=[^""]*?"">(.*?)</a>", decorator, RegexOptions.Singleline)

        ' Wraps the article in a definition div with the locale flag and a heading, then adds
        ' footers linking to the full article and the licence.
        definition = "<div class='definition'>" & FlagHTMLByLocale(_targetLocale, True) & " Mobile Wikipedia in " & _targetLocale.LanguageInNative & "<br/>" & definition
        definition &= "<p class='footnote'><a targetblankdisabledhref='http://" & _targetLocale.LanguageCode & ".wikipedia.org/wiki/" & FormatWikiTerm(term) & "'>Click to read the full article</a>"
        definition &= "<p class='footnote'>Wikipedia material. See <a targetblankdisabledhref='http://" & _targetLocale.LanguageCode & ".wikipedia.org/wiki/Wikipedia:Text_of_the_GNU_Free_Documentation_License'>GNU Free Documentation License</a>"
        definition &= "</div>"
        results.Add(definition)

        Return definition

    End Function

    ''' <summary>
    ''' Turns each line of the form [[xx:Title]] into a definition div for locale xx. For example,
    ''' [[de:Haus]] adds the flag and language name of the de locale, followed by Haus.
    ''' </summary>
    Public Sub ParseWPTranslations(ByVal text As String, ByRef results As Collection)
        Dim definition As String = text
        Dim matches As MatchCollection = Regex.Matches(definition, "^\[\[([a-z]{2}):(.*)\]\]", RegexOptions.Multiline)
        For Each m As Match In matches

            Dim strDef As String = "<div class='definition'>"
            Dim matchLocale As Locale = LocaleFromLanguageCode(m.Groups(1).ToString, False)
            strDef &= FlagHTMLByLocale(matchLocale, True)
            strDef &= matchLocale.Language & ": <br/>"
            strDef &= m.Groups(2).ToString
            strDef &= "</div>"
            results.Add(strDef)
        Next
    End Sub

    Private Function WPLinksEvaluator(ByVal m As Match) As String
        Dim quotedTerm As String
        Dim term As String = m.Groups(1).ToString
        ' Drops any &amp;mode= suffix from the captured term, so Paris&amp;mode=x becomes Paris
        ' before encoding.
        term = Regex.Replace(term, "&amp;mode=.*", "")
        quotedTerm = FormatWikiTerm(term)


        ' The alt text is decoded and then encoded, so an already escaped term is not escaped
        ' twice.
        Return "<a href='pelbenor://""" & quotedTerm & """/' alt='Look up " & HttpUtility.HtmlEncode(HttpUtility.HtmlDecode(term)) & "'>" & m.Groups(2).ToString & "</a>"
    End Function
    Private Function FormatWikiTerm(ByVal s As String) As String
        Return HttpUtility.UrlEncode(s)
    End Function

    Sub New(ByVal targetLanguage As String)
        ' The locale supplies the language subdomain for the query, image and article links.
        _targetLocale = LocaleFromLanguageCode(targetLanguage, False)
    End Sub
End Class
