' Fetches term definitions from Wikimedia projects and returns them as HTML through _callback
' rather than through the returned collection. The abstract translated retriever downloads the
' source-language article and reads its interlanguage links for the configured target locales. It
' then queues one thread-pool work item per linked locale; each item waits on a shared gate event,
' reports its own definition, then sets its own event, and GetDefinitions waits on those events
' before its closing callback. The three small subclasses only choose the project. The Wikipedia
' retriever parses the export XML itself, follows redirects and formats by mode.
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Xml

Public MustInherit Class WikimediaTranslatedDefinitionRetriever
    Inherits DefinitionRetrieverBase

#Region "Declarations"

    ''' <summary>
    ''' Project used by every fetch and parse, and part of each definition id; the concrete
    ''' subclasses set it in their constructors.
    ''' </summary>
    Protected _wikiProject As WikimediaProjectsEnum

#End Region

#Region "Constructors"

    Public Sub New(ByVal targetLanguage As String)
        MyBase.New(targetLanguage)
    End Sub

#End Region

    ''' <summary>
    ''' Gate shared by all work items of this instance: each _retrieveTranslatedDefinition call
    ''' blocks on it until GetDefinitions has queued every locale and calls Set.
    ''' </summary>
    Private _evtStartTranslationThreads As New Threading.ManualResetEvent(False)

#Region "Methods"

    ''' <summary>
    ''' Runs the source-locale lookup on the calling thread and the translated lookups on pool
    ''' threads. Per-definition callbacks pass True as the third argument, and the closing call
    ''' passes False with the base id.
    ''' </summary>
    Public Overrides Function GetDefinitions(ByVal params As GetDefinitionParams) As Collection
        Dim allResults As New Collection
        Dim definitions As Dictionary(Of Locale, String)
        Dim parsedDefinition As String
        Dim wikiTextDefinitionSource As String
        Dim remoteSearchTerm As String
        Dim evtEvents As Collection
        Dim evtArray() As ManualResetEvent

        ' Normalises the term to article-title form, e.g. "rock &apos;n roll" becomes
        ' "rock_'n_roll".
        remoteSearchTerm = params.term.Replace(" ", "_")
        remoteSearchTerm = remoteSearchTerm.Replace("&apos;", "'")

        'Do the basic language here
        _continueOrWait(params.workerID, _getDefinitionId(_sourceLocale))
        wikiTextDefinitionSource = WikimediaUtils.GetSpecialExportArticle(_sourceLocale, remoteSearchTerm, _wikiProject)

        'If there is no result, try converting it to Title or lowercase to maximize hits
        If wikiTextDefinitionSource = "" Then

            ' Only one alternate spelling is tried: "Paris" retries as "paris", and any other term
            ' retries in title case. The changed term is kept and passed to the work items and the
            ' batch check, while decoration still uses the original params.term.
            If PelbenorTextUtils.IsInTitleCase(remoteSearchTerm) Then
                'The term is in title case so try lowercase.
                remoteSearchTerm = remoteSearchTerm.ToLower
            Else
                remoteSearchTerm = PelbenorTextUtils.ToTitleCase(remoteSearchTerm)
            End If

            wikiTextDefinitionSource = WikimediaUtils.GetSpecialExportArticle(_sourceLocale, remoteSearchTerm, _wikiProject)
        End If

        'Hide definitions for any favorites
        Dim lstToHide As List(Of FavoritesManager.FavoriteDefinition)
        ' A private copy, so entries can be removed below without touching the favorites manager's
        ' list; whatever is still in it at the end gets an empty callback.
        lstToHide = New List(Of FavoritesManager.FavoriteDefinition)(FavoritesManager.Instance.GetFavoritesByRetrieverId(Me.RetrieverID))

        If wikiTextDefinitionSource <> "" Then

            'Translate the term into the other locales. We will queue them up here.
            definitions = _getTranslatedDefinitions(wikiTextDefinitionSource)

            ' Collects each work item's completion event; a VB Collection is 1-based, hence the i
            ' + 1 when copying it into the array.
            evtEvents = New Collection

            For Each definitionEntry As KeyValuePair(Of Locale, String) In definitions

                Dim definitionLocale As Locale = definitionEntry.Key
                ' Linked titles get the same underscore and apostrophe normalisation as the source
                ' term.
                Dim definitionTerm As String = definitionEntry.Value.Replace(" ", "_").Replace("&apos;", "'")

                'Hide definitions for any favorites
                _removeDefinitionFromCollection(lstToHide, _sourceLocale, definitionLocale)

                ' Each locale gets its own params object and its own unsignalled event, which the
                ' work item has to set in every outcome for the WaitAll below to return.
                Dim params_inner As New GetDefinitionParams
                params_inner.sourceLocale = _sourceLocale
                params_inner.targetLocale = definitionLocale
                params_inner.term = remoteSearchTerm
                params_inner.translatedTerm = definitionTerm
                params_inner.workerID = params.workerID
                params_inner.evt = New ManualResetEvent(False)

                evtEvents.Add(params_inner.evt)
                ' Queued at lowest priority; the item does no real work until the gate is opened.
                Utils.ThreadPool.QueueWorkItem(New Amib.Threading.WorkItemCallback(AddressOf _retrieveTranslatedDefinition), params_inner, Amib.Threading.WorkItemPriority.Lowest)

            Next

            ' An empty array when no links were found, so the Length check before WaitAll skips
            ' the wait.
            ReDim evtArray(-1)
            If evtEvents.Count > 0 Then
                ReDim evtArray(evtEvents.Count - 1)
                For i As Integer = 0 To evtEvents.Count - 1
                    evtArray(i) = CType(evtEvents(i + 1), ManualResetEvent)
                Next
                Utils.Log("Letting Threads Go")
                ' Released only after all items are queued, so workers start together and the
                ' event array is complete, and before the wait below, so a stop there can't leave
                ' the workers blocked on the gate.
                _evtStartTranslationThreads.Set()
                _continueOrWait(params.workerID, _getDefinitionId(_sourceLocale))
            End If

            'Now deal with the base locale
            If Not RetrievalManager.Instance.IsInCurrBatch(TypeName(Me), _sourceLocale, remoteSearchTerm) And Settings.Instance.TargetLocales.Contains(_sourceLocale) Then

                'Hide definitions for any favorites
                _removeDefinitionFromCollection(lstToHide, _sourceLocale, _sourceLocale)

                ' Reached only when the source term is not already in the current batch and the
                ' source locale is itself a target locale; And evaluates both tests. An empty
                ' parse still produces a callback, with an empty string.
                Dim decoratedDefinition As String = ""

                'Check if we are delayed
                _continueOrWait(params.workerID, _getDefinitionId(_sourceLocale))

                parsedDefinition = WikimediaUtils.ParseWikiMediaDefinition(wikiTextDefinitionSource, remoteSearchTerm, allResults, _sourceLocale, _wikiProject)

                'Check if we have a definition to decorate and send back
                If parsedDefinition <> "" Then
                    ' Decorates with the caller's original term, not the case-adjusted one, and
                    ' with an empty translated term because source and target locale coincide.
                    decoratedDefinition = _decorateDefinition(params.term, parsedDefinition, _sourceLocale, _sourceLocale, "")
                End If

                _continueOrWait(params.workerID, _getDefinitionId(_sourceLocale))
                ' The id built with the source locale twice equals the single-argument id, so this
                ' definition and the closing call share one id and differ only in the third
                ' argument.
                _callback.Invoke(decoratedDefinition, _getDefinitionId(_sourceLocale, _sourceLocale), True, params.workerID, False)

            End If

            'Hide definitions for any favorites
            For Each fav As FavoritesManager.FavoriteDefinition In lstToHide
                ' Favorites whose ids were not removed above are reported as empty.
                _callback.Invoke("", fav.DefinitionID, True, params.workerID, False)
            Next

            If evtArray.Length > 0 Then
                Utils.Log("WAITING FOR THREADS AT: " & _getDefinitionId(_sourceLocale))
                ' Blocks until every queued item has set its event; each item sets it in a
                ' Finally, so stops and errors also release this wait.
                WaitHandle.WaitAll(evtArray)
                Utils.Log("THREADS DONE AT: " & _getDefinitionId(_sourceLocale))
            End If

            Utils.Log("RETRIEVER NOTIFYING FINISH: " & _getDefinitionId(_sourceLocale))
            ' Closing call, with False as the third argument, sent after all work items have
            ' finished.
            _callback.Invoke("", _getDefinitionId(_sourceLocale), False, params.workerID, False)

        Else
            'Hide definitions for any favorites
            For Each fav As FavoritesManager.FavoriteDefinition In lstToHide
                _callback.Invoke("", fav.DefinitionID, True, params.workerID, False)
            Next

            ' Nothing was found even after the case retry, so no work items exist; only the
            ' favorites and the closing call are sent.
            _callback.Invoke("", _getDefinitionId(_sourceLocale), False, params.workerID, False)
        End If

        'The definitions are delivered through the callback
        Return New Collection
    End Function

    ''' <summary>
    ''' Removes at most the first favorite whose id matches the source/target id, ignoring case;
    ''' leaving the loop right after Remove stops the changed list from being enumerated further.
    ''' </summary>
    Private Sub _removeDefinitionFromCollection(ByRef coll As List(Of FavoritesManager.FavoriteDefinition), sourceLocale As Locale, targetLocale As Locale)
        For Each def As FavoritesManager.FavoriteDefinition In coll
            If def.DefinitionID.ToLower = _getDefinitionId(sourceLocale, targetLocale).ToLower Then
                coll.Remove(def)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Work-item body for one target locale; objParams must be a GetDefinitionParams built by
    ''' GetDefinitions, and the return value is always Nothing.
    ''' </summary>
    Private Function _retrieveTranslatedDefinition(ByVal objParams As Object) As Object
        Dim definition As String = ""
        Dim params As GetDefinitionParams
        Dim results As New Collection

        params = CType(objParams, GetDefinitionParams)

        Try

            ' Holds the item until GetDefinitions has queued every locale and opened the gate.
            _evtStartTranslationThreads.WaitOne()

            Utils.Log("In _retrieveTranslatedDefinition: " & params.targetLocale.Language & " - " & params.translatedTerm)

            'Check if we are delayed
            _continueOrWait(params.workerID, _getDefinitionId(_sourceLocale, params.targetLocale))

            ' Skips the fetch when this translated term in this locale is already in the current
            ' batch, and reports an empty definition instead. Exit Function still runs the
            ' Finally, so the event is set twice, which has no further effect on a
            ' ManualResetEvent.
            If RetrievalManager.Instance.IsInCurrBatch(TypeName(Me), params.targetLocale, params.translatedTerm) Then
                'Exit, because that definition is already being retrieved in the current batch.
                _callback.Invoke("", _getDefinitionId(_sourceLocale, params.targetLocale), True, params.workerID, False)
                params.evt.Set()
                Exit Function
            End If

            Dim wikiTextDefinitionSource As String = WikimediaUtils.GetSpecialExportArticle(params.targetLocale, params.translatedTerm, _wikiProject)

            'Check if we are delayed
            _continueOrWait(params.workerID, _getDefinitionId(_sourceLocale, params.targetLocale))

            ' An empty parse leaves definition empty, and the callback below still fires for this
            ' locale's id.
            Dim parsedDefinition As String = WikimediaUtils.ParseWikiMediaDefinition(wikiTextDefinitionSource, params.translatedTerm, results, params.targetLocale, _wikiProject)

            'Check if we have a definition to decorate and send back
            If parsedDefinition <> "" Then
                ' Passes params.term, which holds the possibly case-adjusted source term, together
                ' with the translated title.
                definition = _decorateDefinition(params.term, parsedDefinition, _sourceLocale, params.targetLocale, params.translatedTerm)
            End If

            Utils.Log("In _retrieveTranslatedDefinition: _callback for " & params.targetLocale.Language & " - " & params.translatedTerm)

            'Check if we are delayed
            _continueOrWait(params.workerID, _getDefinitionId(_sourceLocale, params.targetLocale))
            _callback.Invoke(definition, _getDefinitionId(_sourceLocale, params.targetLocale), True, params.workerID, False)

        Catch ex2 As StopRetrievalException
            ' A StopRetrievalException ends the item quietly; any other exception is logged. In
            ' both cases the remaining steps are skipped.
            Utils.Log("StopRetrievalException caught in _retrieveTranslatedDefinition. Exiting normally")
        Catch ex As Exception
            Utils.LogException(Me.GetType, System.Reflection.MethodBase.GetCurrentMethod, ex, True)
        Finally
            ' Always signals completion, so the WaitAll in GetDefinitions does not wait forever on
            ' this item.
            params.evt.Set()
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Builds one multiline pattern from the target locales' language codes, e.g. codes es and fr
    ''' give ^\[\[(es|fr):(.*?)\]\]. An article line [[es:París]] then maps es to París; the lazy
    ''' .*? stops at the first ]], and only links at the start of a line count.
    ''' </summary>
    Private Function _getTranslatedDefinitions(ByVal sWPArticle As String) As Dictionary(Of Locale, String)
        Dim returnDictionary As New Dictionary(Of Locale, String)
        Dim reMatches As MatchCollection
        Dim m As Match
        Dim lcl As Locale
        Dim definition As String
        Dim extractLocaleRegExp As String = "^\[\[("
        Dim i As Integer = 0

        For Each ln As Locale In GetSettings.TargetLocales
            If i > 0 Then extractLocaleRegExp &= "|"
            extractLocaleRegExp &= ln.LanguageCode
            i += 1
        Next

        'Extract the locales for which we are going to translate definitions
        extractLocaleRegExp &= "):(.*?)\]\]"
        reMatches = Regex.Matches(sWPArticle, extractLocaleRegExp, RegexOptions.Multiline Or RegexOptions.Compiled)

        For Each m In reMatches
            lcl = LocaleFromLanguageCode(m.Groups(1).ToString, False)
            definition = m.Groups(2).ToString
            ' If the article links the same language twice, the first link is kept.
            If Not returnDictionary.ContainsKey(lcl) Then returnDictionary.Add(lcl, definition)
        Next

        Return returnDictionary

    End Function

    ''' <summary>
    ''' Example, assuming codes en and es: a Wiktionary retriever gives
    ''' "wiktionarytranslateddefinitionretriever_enwiktionary_es". With no target the source code is
    ''' repeated, so the base id ends in "_en".
    ''' </summary>
    Protected Overrides Function _getDefinitionId(ByVal sourceLocale As Locale, Optional ByVal targetLocale As Locale = Nothing) As String

        Dim strRet As String
        strRet = TypeName(Me) & "_" & sourceLocale.LanguageCode
        strRet &= _wikiProject.ToString
        If targetLocale Is Nothing Then
            'This is building a base locale retrieval
            strRet &= "_" & sourceLocale.LanguageCode
        Else
            strRet &= "_" & targetLocale.LanguageCode
        End If
        Return strRet.ToLower
    End Function

    Protected Overrides Function _getDefinitionHeader(ByVal sourceLocale As Locale, ByVal targetLocale As Locale, ByVal term As String, ByVal divId As String) As String
        ' Reads RetrieverClassAttribute from the runtime subclass, so the class must carry it, as
        ' each of the three subclasses below does. The header combines an icon from the web root's
        ' img folder, the display name and the target flag; sourceLocale, term and divId are
        ' unused.
        Dim classAttr As RetrieverClassAttribute = CType(Attribute.GetCustomAttribute(Me.GetType, GetType(RetrieverClassAttribute)), RetrieverClassAttribute)
        Return "<img style='margin:2' src='" & Utils.WebRootPath & "/img/" & classAttr.ImageName & ".gif'>&nbsp;" & classAttr.DisplayName & " " & FlagHTMLByLocale(targetLocale, False)
    End Function

    Protected Overrides Function _getDefinitionFooter(ByVal sourceLocale As Locale, ByVal targetLocale As Locale, ByVal divId As String) As String
        Dim classAttribute As RetrieverClassAttribute = CType(Attribute.GetCustomAttribute(Me.GetType, GetType(RetrieverClassAttribute)), RetrieverClassAttribute)
        Dim ftr As String

        Return ftr
    End Function

#End Region

End Class

''' <summary>
''' Need to create the appropriate attribute for this class to make it loadable
''' by the application. This base retriever class represents Wikipedia (both non-translated and translated content).
''' </summary>
''' <remarks></remarks>
Public Class WikipediaDefinitionRetriever
    Inherits DefinitionRetrieverBase

#Region "Declarations"

    Private request As HttpWebRequest
    Private response As HttpWebResponse
    ''' <summary>
    ''' Locale fetched and labelled in every call; the constructor derives it from the language it
    ''' receives, which also becomes the base source language.
    ''' </summary>
    Private _targetLocale As Locale
    ''' <summary>
    ''' Chooses which parser GetDefinitions applies to each page text.
    ''' </summary>
    Private _mode As WikipediaRetrievalMode
    ''' <summary>
    ''' Namespace URI of the export schema; only &lt;text&gt; elements in exactly this namespace are
    ''' selected, so an export in another schema version yields an empty article.
    ''' </summary>
    Private Const WikiMediaNS As String = "http://www.mediawiki.org/xml/export-0.3/"

#End Region

    ''' <summary>
    ''' Fetches the export XML for the term in _targetLocale, follows redirects, parses each page
    ''' text by mode and sends the HTML once through _callback, also returning the per-page pieces.
    ''' </summary>
    Public Overrides Function GetDefinitions(ByVal params As GetDefinitionParams) As Collection
        Dim allResults As New Collection
        ' Declared above the retry label so the count survives each GoTo.
        Dim rdCount As Integer = 0
        Dim wpArticle As String = ""

lb_ReTry:
        Try

            Utils.Log("in Wikipedia.GetDefinitions, term = " & params.term)

            Dim sSpecialExportXml As String

            sSpecialExportXml = WikimediaUtils.GetSpecialExportArticle(_targetLocale, params.term, WikimediaProjectsEnum.Wikipedia)

            'Parse the response with XPath to get the original xml text, not forgetting
            'to first deal with the namespace
            '
            'Next line added due to an xmlparsecontext exception.
            Dim ctx As New Xml.XmlParserContext(Nothing, New Xml.XmlNamespaceManager(New Xml.NameTable), Nothing, Xml.XmlSpace.None)

            ' Parses the downloaded string itself as an XML document; with XmlResolver cleared, no
            ' external DTD or entity is fetched while loading.
            Dim docReader As New Xml.XmlTextReader(sSpecialExportXml, Xml.XmlNodeType.Document, ctx)
            docReader.XmlResolver = Nothing
            ' XPathDocument holds the whole tree in memory, so the reader can be closed straight
            ' after.
            Dim doc As New XPath.XPathDocument(docReader)
            docReader.Close()
            If response IsNot Nothing Then response.Close()

            Dim nav As XPath.XPathNavigator
            nav = doc.CreateNavigator

            Dim nodes As XPath.XPathNodeIterator = nav.SelectDescendants("text", WikiMediaNS, False)

            Do While nodes.MoveNext

                Utils.Log("Got result: " & nodes.Current.InnerXml)
                '***********************************************************************
                'Check if page is a redirect
                '***********************************************************************
                If nodes.Current.InnerXml.ToUpper.StartsWith("#REDIRECT") Then
                    'Extract the term we have to do the redirect to.
                    params.term = Regex.Replace(nodes.Current.InnerXml, "(?i:#REDIRECT)\s*\[\[([^\]]*)\]\].*", "$1", RegexOptions.Singleline).Trim
                    rdCount += 1
                    ' The first two redirects are followed; the third returns early with an empty,
                    ' id-less callback and whatever results were collected.
                    If rdCount > 2 Then
                        Utils.Log("returning after 3rd redirect")
                        _callback.Invoke("", "", False, params.workerID, False)
                        'Need to return something here to handle the multiple form in which
                        'the Wikipedia DC may be invoked which do not interest us as they are
                        'multiple calls and not returns
                        Return allResults
                    End If
                    ' Jumps out of the Try back to the label and refetches the page for the
                    ' redirect target.
                    GoTo lb_ReTry
                End If

                ' wpArticle is reassigned for each text node, so with several pages only the last
                ' one's HTML reaches the callback, while allResults keeps them all.
                Select Case _mode
                    Case WikipediaRetrievalMode.Definition
                        wpArticle = ParseWPDefinition(nodes.Current.InnerXml, params.term, allResults)
                    Case WikipediaRetrievalMode.Translation
                        wpArticle = ParseWPTranslations(nodes.Current.InnerXml, params.term, allResults)
                    Case WikipediaRetrievalMode.DefinitionAndTranslation
                        wpArticle = ParseWPDefinition(nodes.Current.InnerXml, params.term, allResults)
                        wpArticle &= ParseWPTranslations(nodes.Current.InnerXml, params.term, allResults)
                End Select
            Loop

            ' Single callback for the whole lookup, with False as the third argument.
            _callback.Invoke(wpArticle, _getDefinitionId(_sourceLocale, _targetLocale), False, params.workerID, False)
            'Need to return something here to handle the multiple form in which
            'the Wikipedia DC may be invoked which do not interest us as they are
            'multiple calls and not returns
            Return allResults

        Catch ex As Exception
            Utils.LogException(Me.GetType, System.Reflection.MethodBase.GetCurrentMethod, ex, True)
            ' Any failure, including a malformed export, ends with an empty, id-less callback and
            ' an empty collection.
            _callback.Invoke("", "", False, params.workerID, False)
            'Need to return something here to handle the multiple form in which
            'the Wikipedia DC may be invoked which do not interest us as they are
            'multiple calls and not returns
            Return New Collection

        End Try

    End Function

#Region "Parsing"
    ''' <summary>
    ''' Parses with the shared Wikimedia parser, then wraps the text in a definition div with flag
    ''' and heading and adds the license footnote. The HTML is both added to results and returned.
    ''' </summary>
    Private Function ParseWPDefinition(ByVal text As String, ByVal term As String, ByRef results As Collection) As String

        Dim singleParagraphs As String()
        Dim result As String = ""
        Dim iCounter As Integer = 0

        result = WikimediaUtils.ParseWikiMediaDefinition(text, term, results, _targetLocale, WikimediaProjectsEnum.Wikipedia)

        'Format the text
        singleParagraphs = result.Split(CChar(vbCr))
        ' Splits on carriage returns only; an empty parse still produces one empty line inside the
        ' full wrapper.
        result = "<div class='definition'>"
        result &= FlagHTMLByLocale(_targetLocale, True) & "Wikipedia in " & _targetLocale.LanguageInNative & "<br/>"
        ' Lines are counted after being appended, so with _maxLines of 100 the 101st line is
        ' written, then the read-more link, and then the loop stops.
        For index As Integer = 0 To singleParagraphs.Length - 1
            result &= singleParagraphs(index) & vbCrLf
            iCounter += 1

            'Break if we are getting too many lines
            If iCounter > _maxLines Then
                result &= "<p class='footnote'><a href='http://" & _targetLocale.LanguageCode & ".wikipedia.org/wiki/" & WebUtility.HtmlEncode(FormatWikiTerm(term)) & "'>Click to read the full article</a>"
                Exit For
            End If
        Next

        result &= "<p class='footnote'>Wikipedia material. See <a targetblankdisabledhref='http://" & _targetLocale.LanguageCode & ".wikipedia.org/wiki/Wikipedia:Text_of_the_GNU_Free_Documentation_License'>GNU Free Documentation License</a>"

        result &= "</div>"

        results.Add(result)

        Return result

    End Function

    ''' <summary>
    ''' Turns each line-leading interlanguage link with a two-letter lowercase code into its own
    ''' definition div, adds each div to results and returns them concatenated. Because .* is
    ''' greedy, a title runs to the last ]] on its line.
    ''' </summary>
    Public Function ParseWPTranslations(ByVal text As String, ByVal term As String, ByRef results As Collection) As String
        Dim reMatches As MatchCollection
        Dim m As Match
        Dim lcl As Locale
        Dim result As String = ""
        Dim definition As String

        'Match the interlanguage links, such as [[es:Foo]]
        reMatches = Regex.Matches(text, "^\[\[([a-z]{2}):(.*)\]\]", RegexOptions.Multiline)

        For Each m In reMatches
            definition = "<div class='definition'>"
            lcl = Utils.LocaleFromLanguageCode(m.Groups(1).ToString, False)
            ' The label pairs this retriever's own language with the linked language's native
            ' name.
            definition &= FlagHTMLByLocale(lcl, True) & _targetLocale.Language & " - " & lcl.LanguageInNative & ": <br/>"
            ' Only the linked title is shown, HTML-encoded, not any article text.
            definition &= WebUtility.HtmlEncode(m.Groups(2).ToString)
            definition &= "</div>"
            results.Add(definition)
            result &= definition
        Next

        Return result

    End Function

    ''' <summary>
    ''' Regex MatchEvaluator: group 1 is the link text, rendered as an anchor in the application's
    ''' own URL scheme, with the encoded term quoted inside the href and shown as the label.
    ''' </summary>
    Private Function WPLinksEvaluator(ByVal m As Match) As String
        'IMPORTANT: Convert links to the parseable format
        Dim content As String = m.Groups(1).ToString
        Dim wikiURL As String = FormatWikiTerm(content)
        Dim encodedContent As String = WebUtility.HtmlEncode(content)
        Dim link As String = "<a href='pelbenor://""" & WebUtility.HtmlEncode(wikiURL) & """/' alt='" & "Look up " & encodedContent & "'>" & encodedContent & "</a>"

        Return link

    End Function

    ''' <summary>
    ''' Returns the term unchanged, so links use it exactly as given.
    ''' </summary>
    Private Function FormatWikiTerm(ByVal s As String) As String
        Return s
    End Function

#End Region

#Region "Constructors"
    ''' <summary>
    ''' The same language serves as the base language and as the locale that is fetched and
    ''' labelled.
    ''' </summary>
    Public Sub New(ByVal sourceLanguage As String, ByVal mode As WikipediaRetrievalMode)
        MyBase.New(sourceLanguage)
        _targetLocale = LocaleFromLanguageCode(sourceLanguage, False)
        _mode = mode
    End Sub
    ''' <summary>
    ''' DefinitionAndTranslation runs both parsers and sends the definition HTML followed by the
    ''' translation links.
    ''' </summary>
    Public Enum WikipediaRetrievalMode
        Definition
        Translation
        DefinitionAndTranslation
    End Enum
#End Region

End Class
''' <summary>
''' Registers the Wikipedia variant of the translated retriever; it differs from its siblings only
''' in the project it sets.
''' </summary>
<RetrieverClass("Wikipedia", "Wikipedia", "Wikipedia", EnumRetrieverContentTypes.Text, RetrieverLocaleRequirement.RequiresSourceLocale, RegisteredRetrieverClassesEnum.Wikipedia, True)> _
Public Class WikipediaTranslatedDefinitionRetriever
    Inherits WikimediaTranslatedDefinitionRetriever

#Region "Constructors"
    Public Sub New(ByVal targetLanguage As String)
        MyBase.New(targetLanguage)
        ' Every fetch, parse and definition id in the base class reads this field.
        _wikiProject = WikimediaProjectsEnum.Wikipedia
    End Sub

#End Region

End Class

''' <summary>
''' Same as the Wikipedia variant, but it queries Wikiquote.
''' </summary>
<RetrieverClass("Wikiquote", "Wikiquote", "wikiquote", EnumRetrieverContentTypes.Text, RetrieverLocaleRequirement.RequiresSourceLocale, RegisteredRetrieverClassesEnum.Wikiquote, False)> _
    Public Class WikiquoteTranslatedDefinitionRetriever
    Inherits WikimediaTranslatedDefinitionRetriever

#Region "Constructors"
    Public Sub New(ByVal targetLanguage As String)
        MyBase.New(targetLanguage)
        _wikiProject = WikimediaProjectsEnum.Wikiquote
    End Sub

#End Region

End Class

<RetrieverClass("Wiktionary", "Wiktionary", "Wiktionary", EnumRetrieverContentTypes.Text, RetrieverLocaleRequirement.RequiresSourceLocale, RegisteredRetrieverClassesEnum.Wiktionary, True)> _
    Public Class WiktionaryTranslatedDefinitionRetriever
    Inherits WikimediaTranslatedDefinitionRetriever

#Region "Constructors"
    Public Sub New(ByVal targetLanguage As String)
        MyBase.New(targetLanguage)
        _wikiProject = WikimediaProjectsEnum.Wiktionary
        ' Sets the line limit inherited from DefinitionRetrieverBase to 100 for this retriever.
        _maxLines = 100
    End Sub

#End Region

End Class
