' Stand-in for Wikipedia/Wiktionary/Wikiquote Special:Export (data/wiki/<project>/<lang>/<Title>.txt holds
' the wikitext), for mobile Wikipedia's pages (from the same files) and for the Yahoo spelling suggestion
' service (nearest word of those files).
Imports <xmlns="http://www.mediawiki.org/xml/export-0.4/">
Imports System.IO
Imports System.Text.RegularExpressions

Partial Module Program
    Function WikiExport(project As String, lang As String, title As String) As Reply
        title = title.Trim().Replace(" ", "_")
        Dim f = Path.Combine(DataDir, "wiki", project, lang, title & ".txt")
        Dim ok = title <> "" AndAlso Not title.Contains("..") AndAlso title.IndexOfAny(Path.GetInvalidFileNameChars()) < 0 AndAlso File.Exists(f)
        ' A found page carries only its title and revision text, while a MediaWiki export also
        ' holds siteinfo, page and revision ids, a timestamp and the contributor. A title that
        ' fails the checks gives the root element with no page.
        Return Xml(<mediawiki version="0.4" xml:lang=<%= lang %>>
                       <%= If(ok, <page><title><%= title.Replace("_", " ") %></title><revision><text xml:space="preserve"><%= File.ReadAllText(f) %></text></revision></page>, Nothing) %>
                   </mediawiki>)
    End Function

    ' Mobile Wikipedia's transcode.php?go=<title>: a redirect as its wikitext; an article as a page holding,
    ' between two "----------<br/>" rules, its first paragraph with the links as transcode.php links.
    Function MobileTranscode(lang As String, go As String) As Reply
        Dim title = go.Trim().Replace(" ", "_")
        If title <> "" Then title = Char.ToUpperInvariant(title(0)) & title.Substring(1)
        Dim f = Path.Combine(DataDir, "wiki", "wikipedia", lang, title & ".txt")
        If title = "" OrElse title.Contains("..") OrElse title.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 OrElse Not File.Exists(f) Then Return Text("<html><body>No such article.</body></html>", "text/html; charset=utf-8")
        Dim wt = File.ReadAllText(f)
        If wt.StartsWith("#REDIRECT", StringComparison.OrdinalIgnoreCase) Then Return Text(wt)
        Dim para = If(wt.Split(ControlChars.Lf).FirstOrDefault(Function(l) Regex.IsMatch(l, "^[^{|}=*\[\s]")), "")
        para = Regex.Replace(para, "\{\{[^{}]*\}\}", "").Replace("&", "&amp;").Replace("<", "&lt;")
        para = Regex.Replace(Regex.Replace(para, "'''(.*?)'''", "<b>$1</b>"), "''(.*?)''", "<i>$1</i>")
        para = Regex.Replace(para, "\[\[([^\]|]*)\|?([^\]]*)\]\]", Function(l) "<a href=""transcode.php?go=" & Uri.EscapeDataString(l.Groups(1).Value.Replace(" ", "_")) & "&amp;PHPSESSID=s1"">" & If(l.Groups(2).Value = "", l.Groups(1).Value, l.Groups(2).Value) & "</a>")
        Return Text("<html><body>Wikipedia<hr />" & vbLf & "----------<br/>" & vbLf & para & vbLf & "----------<br/>" & vbLf & "Home</body></html>", "text/html; charset=utf-8")
    End Function

    Function Spelling(q As String) As Reply
        Dim words As New Dictionary(Of String, Integer)
        Dim root = Path.Combine(DataDir, "wiki"), media = Path.Combine(DataDir, "media")
        Dim texts = If(Directory.Exists(root), Directory.GetFiles(root, "*.txt", SearchOption.AllDirectories), New String() {}).
            Select(Function(f) Path.GetFileNameWithoutExtension(f).Replace("_", " ") & " " & Regex.Replace(File.ReadAllText(f), "\{\{[^{}]*\}\}|\[\[\w+:[^\]]*\]\]|#REDIRECT", " ")).
            Concat(If(Directory.Exists(media), Directory.GetFiles(media, "*.txt"), New String() {}).SelectMany(Function(f) Catalogue(Path.GetFileNameWithoutExtension(f)).Select(Function(c) c(2) & " " & c(3))))
        For Each t In texts
            For Each m As Match In Regex.Matches(t.ToLowerInvariant(), "\p{L}{3,}")
                words(m.Value) = If(words.ContainsKey(m.Value), words(m.Value), 0) + 1
            Next
        Next
        Dim changed = False, outWords As New List(Of String)
        For Each w In q.ToLowerInvariant().Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim best = If(words.ContainsKey(w), Nothing, words.Keys.Select(Function(k) New With {k, .d = Distance(w, k)}).Where(Function(x) x.d <= 2 AndAlso x.d < w.Length).
                OrderBy(Function(x) x.d).ThenByDescending(Function(x) words(x.k)).ThenBy(Function(x) x.k, StringComparer.Ordinal).FirstOrDefault())
            changed = changed OrElse best IsNot Nothing
            outWords.Add(If(best Is Nothing, w, best.k))
        Next
        Return Xml(If(changed, <ResultSet xmlns="urn:yahoo:srch"><Result><%= String.Join(" ", outWords) %></Result></ResultSet>, <ResultSet xmlns="urn:yahoo:srch"/>))
    End Function

    Function Distance(a As String, b As String) As Integer
        Dim d(a.Length, b.Length) As Integer
        For i = 0 To a.Length : d(i, 0) = i : Next
        For j = 0 To b.Length : d(0, j) = j : Next
        For i = 1 To a.Length
            For j = 1 To b.Length
                d(i, j) = Math.Min(Math.Min(d(i - 1, j) + 1, d(i, j - 1) + 1), d(i - 1, j - 1) + If(a(i - 1) = b(j - 1), 0, 1))
                If i > 1 AndAlso j > 1 AndAlso a(i - 1) = b(j - 2) AndAlso a(i - 2) = b(j - 1) Then d(i, j) = Math.Min(d(i, j), d(i - 2, j - 2) + 1)
            Next
        Next
        Return d(a.Length, b.Length)
    End Function
End Module
