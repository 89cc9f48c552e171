Partial Public Class WikimediaUtils

    Private Shared Function _processWikimediaTemplates(ByVal text As String) As String
        text = Regex.Replace(text, "{{(?:trad|t)[+\-]?\|([^{}|]+\|[^{}]*?)}}", AddressOf _tradTemplateEvaluator)
        text = Regex.Replace(text, "{{nihongo\|(.*?)}}", AddressOf _nihongoTemplateEvaluator, RegexOptions.IgnoreCase)
        text = Regex.Replace(text, "{{flagicon\|([^{}|]*)[^{}]*}}", AddressOf _flagTemplateEvaluator, RegexOptions.IgnoreCase)
        text = Regex.Replace(text, "{{flag\|([^{}|]*)[^{}]*}}", Function(m As Match) _flagTemplateEvaluator(m) & m.Groups(1).Value, RegexOptions.IgnoreCase)
        Return Regex.Replace(text, "{{convert\|([^{}|]*)\|([^{}|]*)[^{}]*}}", "$1 $2", RegexOptions.IgnoreCase)
    End Function

    Private Shared Function _processWikimediaLinks(ByVal text As String, ByVal targetLocale As Utils.Locale) As String
        text = Regex.Replace(text, "\A\s*#\p{L}+:?\s*(?=\[\[)", "&rarr; ")
        Dim p As String = "\[\[(?::?(?:w|wikt|wiktionary|wikipedia|" & Regex.Escape(targetLocale.LanguageCode) & "):)?([^\[\]\|:]*?)(?:\|([^\[\]]*?))?\]\]"
        Return Regex.Replace(text, p, Function(m As Match) _linkEvaluator(Regex.Match(WebUtility.HtmlDecode(Regex.Replace(m.Value, "<[^>]*>", "")), p, RegexOptions.IgnoreCase)), RegexOptions.IgnoreCase)
    End Function

    Private Shared Function _performLanguageSpecificPostprocessing(ByVal text As String, ByVal term As String, ByVal targetLocale As Utils.Locale, ByVal project As WikimediaProjectsEnum) As String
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
        If _collLanguageSpecificParsers.TryGetValue(targetLocale.LanguageCode, parser) Then text = parser(text, term, targetLocale, project)
        Return text
    End Function

    Private Shared Function _cleanupDefinition(ByVal text As String, ByVal project As WikimediaProjectsEnum) As String
        text = Regex.Replace(text, PelbenorTextUtils.BuildRecursiveMatchingRegex("{{", "}}"), "")
        text = Regex.Replace(text, "__[A-Z]+__|{{|}}|\[\[|\]\]", "")
        For n As Integer = 4 To 1 Step -1
            text = Regex.Replace(text, "<h5 l=" & n & ">.*?</h5>(?:\s|<br/>)*(?=<h5 l=[1-" & n & "]>|\z)", "")
        Next
        text = Regex.Replace(text, "(?<=[^>\s]|</(?:a|b|i|sup|sub|span)>)[ \t]*(?:\r?\n[ \t]*){2,}(?=[^<\s]|<(?:a|b|i|sup|sub|span)[ >])", vbCrLf & "<br/>" & vbCrLf)
        Return Regex.Replace(text, "(?:\r?\n[ \t]*){3,}", vbCrLf & vbCrLf)
    End Function

    Private Shared Function _cutDefinition(ByVal text As String, ByVal term As String, ByVal targetLocale As Utils.Locale, ByVal project As WikimediaProjectsEnum) As String
        Dim hs As MatchCollection = Regex.Matches(text, "<h5 l=(\d)>")
        Dim top As Integer = 9, n As Integer = 0
        For Each h As Match In hs
            top = Math.Min(top, CInt(h.Groups(1).Value))
        Next
        For Each h As Match In hs
            If CInt(h.Groups(1).Value) = top Then n += 1
            If n = 3 Then Return text.Substring(0, h.Index) & "<p class='footnote'><a href='http://" & targetLocale.LanguageCode & "." & _getProjectBaseURL(project) & "/wiki/" & Uri.EscapeDataString(term.Replace(" ", "_")) & "'>Click to read the full article</a></p>"
        Next
        Return text
    End Function

    Private Shared Function _replaceRussianShortenings(ByVal text As String) As String
        ' Exact names first, пр before п; then any {{label.}} template is shown as its own name.
        For Each s As String In "прил=прил.;пр=прил.;сущ=сущ.;гл=гл.;нп=неперех.;п=перех.;несов=несов.;сов=сов.;мн=мн. ч.;ед=ед. ч.;м=м.;ж=ж.;с=ср.".Split(";"c)
            text = Regex.Replace(text, "{{" & s.Split("="c)(0) & "(?:\|[^{}]*)?}}", "<i>" & s.Split("="c)(1) & "</i>")
        Next
        Return Regex.Replace(text, "{{([а-яёА-ЯЁ\- ]+\.(?: ?[а-яё]+\.)*)(?:\|[^{}]*)?}}", "<i>$1</i>")
    End Function

    Private Shared Function _flagByLanguageCode(ByVal code As String) As String
        Return Utils.FlagHTMLByCountryName(Utils.LocaleFromLanguageCode(code.Trim(), False).Country)
    End Function

    Private Shared Function _langEvaluatorBoldWithFlag(ByVal m As Match) As String
        Return _flagByLanguageCode(m.Groups(1).Value) & "<b>" & Utils.LocaleFromLanguageCode(m.Groups(1).Value, False).Language & "</b>"
    End Function

    Private Shared Function _langEvaluatorBoldWithFlagLazy(ByVal m As Match) As String
        If Utils.LocaleFromLanguageCode(m.Groups(1).Value, True) Is Nothing Then Return m.Value
        Return _langEvaluatorBoldWithFlag(m)
    End Function

    Private Shared Function _characterCodeEvaluator(ByVal m As Match) As String
        Dim n As Integer
        If Not Integer.TryParse(m.Groups(1).Value, n) OrElse n > &H10FFFF OrElse (n >= &HD800 AndAlso n <= &HDFFF) OrElse (n < 32 AndAlso n <> 9 AndAlso n <> 10) Then Return ""
        Select Case n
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
            If Not Regex.IsMatch(a, "^\s*[\w ]+=") Then l.Add(a.Trim())
        Next
        Return l
    End Function

    Private Shared Function _namedArg(ByVal s As String, ByVal name As String) As String
        Return Regex.Match(s, "(?:^|\|)\s*" & name & "\s*=([^|]*)").Groups(1).Value.Trim()
    End Function

    Private Shared Function _termLink(ByVal display As String, ByVal target As String) As String
        target = WebUtility.HtmlDecode(Regex.Replace(target, "<[^>]*>", ""))
        display = WebUtility.HtmlDecode(Regex.Replace(display, "<[^>]*>", ""))
        Return PelbenorTextUtils.BuildPelbenorLink(If(display = "", target, display), target)
    End Function

    Private Shared Function _termTemplateEvaluator(ByVal m As Match) As String
        Dim a As List(Of String) = _templateArgs(m.Groups(1).Value)
        If a.Count = 0 Then Return ""
        Dim r As String = "<i>" & _termLink(If(a.Count > 1, a(1), ""), a(0)) & "</i>"
        Dim g As String = If(a.Count > 2, a(2), _namedArg(m.Groups(1).Value, "gloss"))
        If g <> "" Then r &= " (“" & g & "”)"
        Return r
    End Function

    Private Shared Function _xxxOfTemplateEvaluator(ByVal m As Match) As String
        Dim a As List(Of String) = _templateArgs(m.Groups(2).Value)
        If a.Count = 0 Then Return "<i>" & m.Groups(1).Value & "</i>"
        Return "<i>" & m.Groups(1).Value & "</i> " & _termLink(If(a.Count > 1, a(1), ""), a(0))
    End Function

    Private Shared Function _formOfTemplateEvaluator(ByVal m As Match) As String
        Dim a As List(Of String) = _templateArgs(m.Groups(1).Value)
        If a.Count = 0 Then Return ""
        If a.Count = 1 Then Return "<i>form of</i> " & _termLink("", a(0))
        Return "<i>" & a(0) & " of</i> " & _termLink(If(a.Count > 2, a(2), ""), a(1))
    End Function

    Private Shared Function _inflectionTemplatesEvaluator(ByVal m As Match) As String
        Dim a As List(Of String) = _templateArgs(m.Groups(1).Value)
        Return If(a.Count = 0, "", "(" & String.Join(", ", a) & ")")
    End Function

    Private Shared Function _etylTemplateEvaluator(ByVal m As Match) As String
        Dim a As List(Of String) = _templateArgs(m.Groups(1).Value)
        Dim r As String = If(a.Count > 0, Utils.LocaleFromLanguageCode(a(0), False).Language, "")
        Dim w As String = _namedArg(m.Groups(1).Value, "mot")
        Return If(w = "", r, r & " <i>" & w & "</i>")
    End Function

    ' Group 2: the block's gloss (may be empty), group 3: its body, either French lines with {{T|xx}}
    ' or Russian "|xx=words" arguments; empty languages are dropped.
    Private Shared Function _translationTableTemplateEvaluator(ByVal m As Match) As String
        Dim body As String = Regex.Replace(m.Groups(3).Value, "{{T\|([a-z\-]+)}}", Function(t As Match) "<b>" & Utils.LocaleFromLanguageCode(t.Groups(1).Value, False).Language & "</b>")
        body = Regex.Replace(body, "\|\s*([a-z\-]{2,10})\s*=([^|]*)", Function(t As Match) If(t.Groups(2).Value.Trim() = "", "", vbCrLf & _flagByLanguageCode(t.Groups(1).Value) & "<b>" & Utils.LocaleFromLanguageCode(t.Groups(1).Value, False).Language & "</b>: " & t.Groups(2).Value.Trim() & "<br/>"))
        Return If(m.Groups(2).Value.Trim() = "", "", "<b>" & m.Groups(2).Value.Trim() & "</b><br/>") & body.Trim()
    End Function

End Class
