Imports System.Xml.XPath
Imports System.Text.RegularExpressions
<RetrieverClass("Did you mean?", "Did you mean?", "yahoo", _
EnumRetrieverContentTypes.Text, _
RetrieverLocaleRequirement.LocaleAgnostic, _
RegisteredRetrieverClassesEnum.YahooSpellingSuggestion, True)> _
Public Class YahooSpellingSuggestionRetriever
    Inherits DefinitionRetrieverBase


    ''' <summary>
    ''' Only $TERM$ is substituted; the rest of the query string is used as written.
    ''' </summary>
    Const URL_TEMPLATE As String = "http://search.yahooapis.com/WebSearchService/V1/spellingSuggestion?appid=YOUR_YAHOO_APP_ID&query=$TERM$"


    Sub New(ByVal targetLanguage As String)
        MyBase.New(targetLanguage)
    End Sub
    Public Overrides Function GetDefinitions(ByVal params As GetDefinitionParams) As Collection

        Dim definition As String = ""
        ' English is used as both locales whatever the query language.
        Dim sourceLocale As Locale = LocaleFromLanguageCode("en", False)

        Dim url As String = URL_TEMPLATE.Replace("$TERM$", Uri.EscapeDataString(params.term))
        Dim response As String = PelbenorHTTPUtils.GetHTTPResponseString(url)

        ' The regex matches each Result element that lies on a single line. No match gives an
        ' empty definition under the same id.
        Dim matches As MatchCollection = Regex.Matches(response, "<Result>(.*?)</Result>")
        If (matches.Count > 0) Then

            definition = GetResourceManager.GetString("lblDidYouMean.Text")
            definition &= " "
            For Each m As Match In matches
                ' Every space-separated word becomes its own lookup link, so a suggestion of new
                ' york yields separate links for new and york.
                Dim spellingSuggestions As String() = m.Groups(1).ToString.Split(" ")
                For Each s As String In spellingSuggestions
                    definition = definition & PelbenorTextUtils.BuildPelbenorLink(s, s) & " "
                Next
                ' Results are separated by a comma. TrimEnd then strips the trailing commas and
                ' spaces, so the text ends with the last link.
                definition &= ", "
            Next
            definition = definition.TrimEnd(", ".ToCharArray())
            definition = _decorateDefinition(params.term, definition, sourceLocale, sourceLocale)
            ' Any suggestions found are sent together as a single non-partial result.
            _callback.Invoke(definition, _getDefinitionId(sourceLocale, sourceLocale), False, params.workerID, False)
        Else
            _callback.Invoke("", _getDefinitionId(sourceLocale, sourceLocale), False, params.workerID, False)
        End If

        Return New Collection
    End Function
End Class
