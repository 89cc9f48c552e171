Partial Public Class WikimediaUtils

    Private Shared Function _processWikimediaTemplates(ByVal wt As String) As String
        ' Language templates inside "=" headings become the language name.
        wt = Text.RegularExpressions.Regex.Replace(wt, "(?m)(?<=^=+ *){{(?:langue\|([a-z\-]{2,10})|-([a-z]{2,3})-)}}", Function(m As Text.RegularExpressions.Match) If(Utils.LocaleFromLanguageCode(m.Groups(1).Value & m.Groups(2).Value, True) Is Nothing, m.Value, Utils.LocaleFromLanguageCode(m.Groups(1).Value & m.Groups(2).Value, True).Language))
        ' Group 1 must contain at least one pipe, so "{{t+|en|word}}" reaches
        ' _tradTemplateEvaluator with "en|word", while a bare "{{t|en}}" is left for later
        ' cleanup.
        wt = Text.RegularExpressions.Regex.Replace(wt, "{{(?:trad|t)[+\-]?\|([^{}|]+\|[^{}]*?)}}", AddressOf _tradTemplateEvaluator)
        wt = Text.RegularExpressions.Regex.Replace(wt, "{{nihongo\|(.*?)}}", AddressOf _nihongoTemplateEvaluator, Text.RegularExpressions.RegexOptions.IgnoreCase)
        wt = Text.RegularExpressions.Regex.Replace(wt, "{{flagicon\|([^{}|]*)[^{}]*}}", AddressOf _flagTemplateEvaluator, Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' The flag markup is followed by the first argument, so "{{flag|France}}" becomes the flag
        ' HTML plus "France".
        wt = Text.RegularExpressions.Regex.Replace(wt, "{{flag\|([^{}|]*)[^{}]*}}", Function(m As Text.RegularExpressions.Match) _flagTemplateEvaluator(m) & m.Groups(1).Value, Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' Only the value and the first unit are kept: "{{convert|12|km|mi|abbr=on}}" becomes "12
        ' km".
        Return Text.RegularExpressions.Regex.Replace(wt, "{{convert\|([^{}|]*)\|([^{}|]*)[^{}]*}}", "$1 $2", Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function

    Private Shared Function _processWikimediaLinks(ByVal wt As String, ByVal targetLocale As Utils.Locale) As String
        ' A "#word" marker, with an optional colon, at the very start of the text and directly
        ' before a link becomes an arrow. The same marker anywhere else is left alone.
        wt = Text.RegularExpressions.Regex.Replace(wt, "\A\s*#\p{L}+:?\s*(?=\[\[)", "&rarr; ")
        ' The target language code is escaped because it is spliced into the pattern. Group 1
        ' excludes ":", so links with any other prefix, such as a namespace or a foreign language,
        ' do not match and keep their brackets until _cleanupDefinition strips them.
        Dim p As String = "\[\[(?::?(?:w|wikt|wiktionary|wikipedia|" & Text.RegularExpressions.Regex.Escape(targetLocale.LanguageCode) & "):)?([^\[\]\|:]*?)(?:\|([^\[\]]*?))?\]\]"
        ' Each hit is matched again after its HTML tags are removed and its entities decoded, so
        ' _linkEvaluator sees plain text. If decoding produces brackets, pipes or colons, this
        ' second match fails and the evaluator gets an unsuccessful Match.
        Return Text.RegularExpressions.Regex.Replace(wt, p, Function(m As Text.RegularExpressions.Match) _linkEvaluator(Text.RegularExpressions.Regex.Match(Net.WebUtility.HtmlDecode(Text.RegularExpressions.Regex.Replace(m.Value, "<[^>]*>", "")), p, Text.RegularExpressions.RegexOptions.IgnoreCase)), Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function

    Private Shared Function _performLanguageSpecificPostprocessing(ByVal wt As String, ByVal term As String, ByVal targetLocale As Utils.Locale, ByVal project As WikimediaProjectsEnum) As String
        ' The field is assigned only after the dictionary is filled. Shown code never changes it
        ' afterwards, so the lookup below can read it outside the lock.
        SyncLock GetType(WikimediaUtils)
            If _collLanguageSpecificParsers Is Nothing Then
                Dim d As New Dictionary(Of String, languageSpecificParser)
                d.Add("en", AddressOf englishParser)
                d.Add("ru", AddressOf russianParser)
                d.Add("fr", AddressOf frenchParser)
                _collLanguageSpecificParsers = d
            End If
        End SyncLock
        Dim parser As languageSpecificParser = Nothing
        ' The lookup uses the default case-sensitive comparer. Any code other than "en", "ru" or
        ' "fr" returns the text unchanged.
        If _collLanguageSpecificParsers.TryGetValue(targetLocale.LanguageCode, parser) Then wt = parser(wt, term, targetLocale, project)
        Return wt
    End Function

    Private Shared Function _cleanupDefinition(ByVal wt As String, ByVal project As WikimediaProjectsEnum) As String
        ' Whole templates are removed, including nested ones, so any template not converted
        ' earlier disappears with its arguments.
        wt = Text.RegularExpressions.Regex.Replace(wt, PelbenorTextUtils.BuildRecursiveMatchingRegex("{{", "}}"), "")
        ' This removes double-underscore magic words and any stray braces or brackets left over.
        wt = Text.RegularExpressions.Regex.Replace(wt, "__[A-Z]+__|{{|}}|\[\[|\]\]", "")
        wt = Text.RegularExpressions.Regex.Replace(wt, "<h5 l=\d><b>(?:<span[^>]*>)?\s*(?:</span>)?</b></h5>\s*", "")
        ' Passes run from the deepest level up, so removing an empty subsection can leave its
        ' parent empty for a later pass. For "<h5 l=1>A</h5><h5 l=2>B</h5>", pass 2 removes B and
        ' pass 1 then removes A.
        For n As Integer = 4 To 1 Step -1
            ' A heading is dropped when only whitespace or <br/> lies between it and the next
            ' heading of the same or a higher level, or the end. Its ".*?" cannot cross a newline.
            wt = Text.RegularExpressions.Regex.Replace(wt, "<h5 l=" & n & ">.*?</h5>(?:\s|<br/>)*(?=<h5 l=[1-" & n & "]>|\z)", "")
        Next
        ' Two or more line breaks between inline text become CRLF, <br/>, CRLF. Breaks next to
        ' block tags are left for the next step.
        wt = Text.RegularExpressions.Regex.Replace(wt, "(?<=[^>\s]|</(?:a|b|i|sup|sub|span)>)[ \t]*(?:\r?\n[ \t]*){2,}(?=[^<\s]|<(?:a|b|i|sup|sub|span)[ >])", vbCrLf & "<br/>" & vbCrLf)
        ' Any run of three or more line breaks collapses to one blank line.
        Return Text.RegularExpressions.Regex.Replace(wt, "(?:\r?\n[ \t]*){3,}", vbCrLf & vbCrLf)
    End Function

    Private Shared Function _cutDefinition(ByVal wt As String, ByVal term As String, ByVal targetLocale As Utils.Locale, ByVal project As WikimediaProjectsEnum) As String
        ' top starts at 9, above any single-digit level, so it ends as the highest level present.
        ' With no headings, nothing is cut.
        Dim hs As Text.RegularExpressions.MatchCollection = Text.RegularExpressions.Regex.Matches(wt, "<h5 l=(\d)>")
        Dim top As Integer = 9, n As Integer = 0
        For Each h As Text.RegularExpressions.Match In hs
            top = Math.Min(top, CInt(h.Groups(1).Value))
        Next
        For Each h As Text.RegularExpressions.Match In hs
            If CInt(h.Groups(1).Value) = top Then n += 1
            ' For levels 2,3,2,2, top is 2 and the text is cut before the fourth heading, keeping
            ' two top-level sections. The link puts the term in the path with underscores for
            ' spaces and URL escaping.
            If n = 3 Then Return wt.Substring(0, h.Index) & "<p class='footnote'><a href='http://" & targetLocale.LanguageCode & "." & _getProjectBaseURL(project) & "/wiki/" & Uri.EscapeDataString(term.Replace(" ", "_")) & "'>Click to read the full article</a></p>"
        Next
        Return wt
    End Function

    Private Shared Function _replaceRussianShortenings(ByVal wt As String) As String
        ' Exact names first, пр before п; then any {{label.}} template is shown as its own name.
        For Each s As String In "прил=прил.;пр=прил.;сущ=сущ.;гл=гл.;нп=неперех.;п=перех.;несов=несов.;сов=сов.;мн=мн. ч.;ед=ед. ч.;м=м.;ж=ж.;с=ср.".Split(";"c)
            ' Each "name=label" pair replaces "{{name}}" or "{{name|...}}" with the italic label.
            ' The name must be followed by "|" or "}}", so a name never matches inside a longer
            ' one.
            wt = Text.RegularExpressions.Regex.Replace(wt, "{{" & s.Split("="c)(0) & "(?:\|[^{}]*)?}}", "<i>" & s.Split("="c)(1) & "</i>")
        Next
        ' Any remaining template whose name is Cyrillic words ending in dots shows that name in
        ' italics and drops its arguments: "{{устар.|ru}}" becomes "<i>устар.</i>".
        Return Text.RegularExpressions.Regex.Replace(wt, "{{([а-яёА-ЯЁ\- ]+\.(?: ?[а-яё]+\.)*)(?:\|[^{}]*)?}}", "<i>$1</i>")
    End Function

    Private Shared Function _flagByLanguageCode(ByVal code As String) As String
        ' This uses the non-lazy lookup (False), unlike the heading code in
        ' _processWikimediaTemplates, which checks for Nothing.
        Return Utils.FlagHTMLByCountryName(Utils.LocaleFromLanguageCode(code.Trim(), False).Country)
    End Function

    Private Shared Function _langEvaluatorBoldWithFlag(ByVal m As Text.RegularExpressions.Match) As String
        Return _flagByLanguageCode(m.Groups(1).Value) & "<b>" & Utils.LocaleFromLanguageCode(m.Groups(1).Value, False).Language & "</b>"
    End Function

    Private Shared Function _langEvaluatorBoldWithFlagLazy(ByVal m As Text.RegularExpressions.Match) As String
        ' Unknown codes keep the original template text rather than producing a name.
        If Utils.LocaleFromLanguageCode(m.Groups(1).Value, True) Is Nothing Then Return m.Value
        Return _langEvaluatorBoldWithFlag(m)
    End Function

    Private Shared Function _characterCodeEvaluator(ByVal m As Text.RegularExpressions.Match) As String
        Dim n As Integer
        ' This returns "" for non-numbers, values beyond U+10FFFF, surrogates and control
        ' characters other than tab and LF. CR, NUL and negative values are therefore dropped.
        If Not Integer.TryParse(m.Groups(1).Value, n) OrElse n > &H10FFFF OrElse (n >= &HD800 AndAlso n <= &HDFFF) OrElse (n < 32 AndAlso n <> 9 AndAlso n <> 10) Then Return ""
        Select Case n
            ' "&", "<" and ">" are re-escaped so a decoded reference cannot create markup. For
            ' example, 233 yields "é" and 60 yields "&lt;".
            Case 38 : Return "&amp;"
            Case 60 : Return "&lt;"
            Case 62 : Return "&gt;"
        End Select
        Return Char.ConvertFromUtf32(n)
    End Function

    ' Positional template arguments (named "x=" ones dropped), trimmed.
    Private Shared Function _templateArgs(ByVal s As String) As List(Of String)
        Dim l As New List(Of String)
        For Each a As String In s.Split("|"c)
            ' Empty positional slots stay as "", so "en|word||gloss=x" yields "en", "word", "".
            If Not Text.RegularExpressions.Regex.IsMatch(a, "^\s*[\w ]+=") Then l.Add(a.Trim())
        Next
        Return l
    End Function

    Private Shared Function _namedArg(ByVal s As String, ByVal name As String) As String
        ' The name is inserted into the pattern unescaped. The value runs up to the next pipe, and
        ' an absent argument yields "".
        Return Text.RegularExpressions.Regex.Match(s, "(?:^|\|)\s*" & name & "\s*=([^|]*)").Groups(1).Value.Trim()
    End Function

    Private Shared Function _termLink(ByVal display As String, ByVal target As String) As String
        target = Net.WebUtility.HtmlDecode(Text.RegularExpressions.Regex.Replace(target, "<[^>]*>", ""))
        display = Net.WebUtility.HtmlDecode(Text.RegularExpressions.Regex.Replace(display, "<[^>]*>", ""))
        ' Tags are stripped and entities decoded on both parts. An empty display falls back to the
        ' target.
        Return PelbenorTextUtils.BuildPelbenorLink(If(display = "", target, display), target)
    End Function

    Private Shared Function _termTemplateEvaluator(ByVal m As Text.RegularExpressions.Match) As String
        Dim a As List(Of String) = _templateArgs(m.Groups(1).Value)
        If a.Count = 0 Then Return ""
        ' The first argument is the link target and the second the display text: "chat|cat" links
        ' "cat" to "chat".
        Dim r As String = "<i>" & _termLink(If(a.Count > 1, a(1), ""), a(0)) & "</i>"
        ' A third positional argument takes precedence over "gloss=", and the gloss is wrapped in
        ' curly quotes.
        Dim g As String = If(a.Count > 2, a(2), _namedArg(m.Groups(1).Value, "gloss"))
        If g <> "" Then r &= " (" & ChrW(8220) & g & ChrW(8221) & ")"
        Return r
    End Function

    Private Shared Function _xxxOfTemplateEvaluator(ByVal m As Text.RegularExpressions.Match) As String
        ' Matched right to left, group 2 may run on past this template's "}}": that rest stays as it was.
        Dim k As Integer = m.Groups(2).Value.IndexOf("}}"), rest As String = If(k < 0, "", m.Groups(2).Value.Substring(k + 2) & "}}")
        Dim a As List(Of String) = _templateArgs(If(k < 0, m.Groups(2).Value, m.Groups(2).Value.Substring(0, k)))
        If a.Count = 0 Then Return "<i>" & m.Groups(1).Value & "</i>" & rest
        Return "<i>" & m.Groups(1).Value & "</i> " & _termLink(If(a.Count > 1, a(1), ""), a(0)) & rest
    End Function

    Private Shared Function _formOfTemplateEvaluator(ByVal m As Text.RegularExpressions.Match) As String
        Dim a As List(Of String) = _templateArgs(m.Groups(1).Value)
        If a.Count = 0 Then Return ""
        ' A single argument is the target. Otherwise the first argument names the form, the second
        ' is the target and the third the display, so "plural|cat" gives "<i>plural of</i>"
        ' followed by a link to "cat".
        If a.Count = 1 Then Return "<i>form of</i> " & _termLink("", a(0))
        Return "<i>" & a(0) & " of</i> " & _termLink(If(a.Count > 2, a(2), ""), a(1))
    End Function

    Private Shared Function _inflectionTemplatesEvaluator(ByVal m As Text.RegularExpressions.Match) As String
        Dim a As List(Of String) = _templateArgs(m.Groups(1).Value)
        ' "sg|pl" becomes "(sg, pl)". With no positional arguments, the template disappears.
        Return If(a.Count = 0, "", "(" & String.Join(", ", a) & ")")
    End Function

    Private Shared Function _etylTemplateEvaluator(ByVal m As Text.RegularExpressions.Match) As String
        Dim a As List(Of String) = _templateArgs(m.Groups(1).Value)
        ' The first positional argument is read as a language code. "la|mot=aqua" gives the name
        ' for "la" followed by "<i>aqua</i>".
        Dim r As String = If(a.Count > 0, Utils.LocaleFromLanguageCode(a(0), False).Language, "")
        Dim w As String = _namedArg(m.Groups(1).Value, "mot")
        Return If(w = "", r, r & " <i>" & w & "</i>")
    End Function

    ' Group 2: the block's gloss (may be empty), group 3: its body, either French lines with {{T|xx}}
    ' or Russian "|xx=words" arguments; empty languages are dropped.
    Private Shared Function _translationTableTemplateEvaluator(ByVal m As Text.RegularExpressions.Match) As String
        ' French "{{T|xx}}" markers become the bold language name.
        Dim body As String = Text.RegularExpressions.Regex.Replace(m.Groups(3).Value, "{{T\|([a-z\-]+)}}", Function(t As Text.RegularExpressions.Match) "<b>" & Utils.LocaleFromLanguageCode(t.Groups(1).Value, False).Language & "</b>")
        ' Russian "|xx=words" arguments each become their own line with a flag, the bold language
        ' name and the trimmed words. Arguments with blank words vanish.
        body = Text.RegularExpressions.Regex.Replace(body, "\|\s*([a-z\-]{2,10})\s*=([^|]*)", Function(t As Text.RegularExpressions.Match) If(t.Groups(2).Value.Trim() = "", "", vbCrLf & _flagByLanguageCode(t.Groups(1).Value) & "<b>" & Utils.LocaleFromLanguageCode(t.Groups(1).Value, False).Language & "</b>: " & t.Groups(2).Value.Trim() & "<br/>"))
        ' The gloss line is added only when the gloss is not blank.
        Return If(m.Groups(2).Value.Trim() = "", "", "<b>" & m.Groups(2).Value.Trim() & "</b><br/>") & body.Trim()
    End Function

End Class
