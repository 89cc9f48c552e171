' Turns regex matches on wiki template and link markup into display text or HTML, and fetches raw
' article wikitext through the Special:Export page. Each evaluator is a MatchEvaluator callback:
' it reads the template body from a match group, splits it on "|", and assembles output, with
' links built by PelbenorTextUtils.BuildPelbenorLink. GetSpecialExportArticle builds an export URL
' from the locale's language code and the project host, parses the XML reply, and follows at most
' two redirects by rewriting its ByRef term. It reads the shared WikiMediaNS field and may update
' it, so a namespace found in one call is used by later calls.
Imports System.Web.HttpUtility
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Net
Imports System.Web
Imports System.IO

Imports System.Runtime.CompilerServices

Partial Public Class WikimediaUtils

    ''' <summary>
    ''' Signature for parsers that rewrite fetched page text for a term into output for a target
    ''' locale and project.
    ''' </summary>
    Protected Delegate Function languageSpecificParser(ByVal text As String, ByVal term As String, ByVal targetLocale As Utils.Locale, ByVal project As WikimediaProjectsEnum) As String

    'templates
    Private Shared Function _tradTemplateEvaluator(ByVal m As System.Text.RegularExpressions.Match) As String
        ' Positional args are language code, comma-separated source words, then pronunciation; any
        ' further args are ignored. E.g. body "en|cat,kitty|kat" gives the _flagByLanguageCode
        ' output for "en", two links joined by ", ", then "(kat)".
        Dim ret As String = ""
        Dim textDirection As String = ""

        Dim val As String = m.Groups(1).Value
        Dim args() As String = val.Split(CChar("|"))
        For i As Integer = 0 To args.Length - 1
            Select Case i
                Case 0
                    'first arg - flag or iso identifier
                    ret += _flagByLanguageCode(args(i))
                    If Utils.LocaleFromLanguageCode(args(i), False).TextDirection = Utils.Locale.EnumTextDirection.LTR Then
                        textDirection = "ltr"
                    Else
                        textDirection = "rtl"
                    End If
                Case 1
                    'word in source language
                    Dim vals() As String = args(i).Split(CChar(","))
                    For ii As Integer = 0 To vals.Length - 1
                        If ii > 0 Then ret += ", "
                        ret += PelbenorTextUtils.BuildPelbenorLink(vals(ii), vals(ii))
                    Next
                Case 2
                    'pronunciation in source language
                    ret += "(" + args(i) + ")"
            End Select
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Piped links are rewritten before the split, so their inner "|" is not taken as an argument
    ''' separator. E.g. "Tokyo|Toukyou|" becomes "Tokyo (Toukyou, , ", and the trailing-comma regex
    ''' turns it into "Tokyo (Toukyou)". A body with no "|" comes back with only its links
    ''' rewritten.
    ''' </summary>
    Private Shared Function _nihongoTemplateEvaluator(ByVal m As System.Text.RegularExpressions.Match) As String
        Dim linkEvaluator As Text.RegularExpressions.MatchEvaluator = _
            New System.Text.RegularExpressions.MatchEvaluator(AddressOf _linkEvaluator)
        Dim val As String = m.Groups(1).ToString()
        val = System.Text.RegularExpressions.Regex.Replace(val, "\[\[([^\|]*?)\|([^\|]*?)\]\]", linkEvaluator, Text.RegularExpressions.RegexOptions.Compiled Or Text.RegularExpressions.RegexOptions.Singleline)
        Dim args() As String = val.Split(CChar("|"))
        If args.Length > 1 Then
            val = args(0) + " ("
            For i As Integer = 1 To args.Length - 1
                val += args(i) + ", "
            Next
            val = System.Text.RegularExpressions.Regex.Replace(val, "(, )+$", ")", System.Text.RegularExpressions.RegexOptions.Compiled)
            val = System.Text.RegularExpressions.Regex.Replace(val, ",,", ",", System.Text.RegularExpressions.RegexOptions.Compiled)
        End If

        Return val

    End Function

    Private Shared Function _flagTemplateEvaluator(ByVal m As System.Text.RegularExpressions.Match) As String
        ' Group 1 is a country name, passed straight to Utils.FlagHTMLByCountryName.
        Dim eng As String = m.Groups(1).ToString()
        Return Utils.FlagHTMLByCountryName(eng)
    End Function
    Private Shared Function _oldStyleDateTemplateEvaluator(ByVal m As System.Text.RegularExpressions.Match) As String
        Dim day As String = ""
        Dim period As String = ""
        Dim suffix As String = ""

        ' Needs at least three args; fewer throw IndexOutOfRangeException. E.g.
        ' "1|January|1700|21" gives "1 (21) January 1700", and adding "|January" as a fifth arg
        ' gives "1 January (21 January) 1700".
        Dim val As String = m.Groups(1).ToString()
        Dim args() As String = val.Split(CChar("|"))
        Dim _day As String = args(0)
        Dim _month As String = args(1)
        Dim _year As String = args(2)
        If args.Length >= 4 Then day = args(3)
        If args.Length >= 5 Then period = args(4)
        If args.Length >= 6 Then suffix = args(5)

        Dim ret As String
        If period = "" Then
            ret = _day + " (" + day + ") " + _month + " " + _year
        ElseIf suffix = "" Then
            ret = _day + " " + _month + " (" + day + " " + period + ") " + _year
        Else
            ret = _day + " " + _month + " " + _year + " (" + day + " " + period + suffix + ") "
        End If
        Return ret
    End Function
    Private Shared Function _citationEvaluator(ByVal m As System.Text.RegularExpressions.Match) As String
        ' Group 0 is the whole match, so args(1) is the first argument, possibly still carrying
        ' the closing braces. E.g. "{{cite|Some words}}" yields "<i>«Some words»</i>" once "}}" is
        ' stripped; a match with no "|" throws.
        Dim val As String = m.Groups(0).ToString()
        Dim args() As String = val.Split(CChar("|"))
        Dim text As String = "<i>«" + args(1) + "»</i>"
        text = text.Replace("}}", "")
        Return text
    End Function
    Private Shared Function _pronTemplateEvaluator(ByVal m As System.Text.RegularExpressions.Match) As String
        ' Args starting with "lang=" are skipped without advancing i2, so they don't shift
        ' positions. E.g. "lang=en|1=kat|cat|cats" gives "kat: cat, cats"; a single arg ends in ":
        ' ".
        Dim ret As String = ""
        Dim pron As String = ""
        Dim args2 As String = ""
        Dim val As String = m.Groups(1).Value
        Dim args() As String = val.Split(CChar("|"))
        Dim i2 As Integer = 1
        For i As Integer = 0 To args.Length - 1
            If args(i).StartsWith("lang=") Then Continue For
            Select Case i2
                Case 1
                    pron = System.Text.RegularExpressions.Regex.Replace(args(i), "\d+=", "")
                Case 2
                    args2 = System.Text.RegularExpressions.Regex.Replace(args(i), "\d+=", "")
                Case Else
                    args2 += ", " + System.Text.RegularExpressions.Regex.Replace(args(i), "\d+=", "")
            End Select
            i2 += 1
        Next

        ret = pron + ": " + args2

        Return ret
    End Function
    Private Shared Function _linkEvaluator(ByVal m As System.Text.RegularExpressions.Match) As String
        ' Any "#section" part of the target is dropped. Group 2 is the piped display text; in a
        ' pattern without it, the group's value is empty, so the target is shown. E.g.
        ' "[[cat#Noun|cats]]" links "cats" to "cat"; "[[#Top]]" has an empty target and yields "".
        Dim val As String = m.Groups(1).ToString()
        val = val.Split(CChar("#"))(0)
        Dim term As String = FormatWikiTerm(val)
        Dim displayText As String
        If m.Groups(2).ToString() <> "" Then
            displayText = m.Groups(2).ToString()
        Else
            displayText = val
        End If
        If displayText.Trim() <> "" And term.Trim() <> "" Then
            Return PelbenorTextUtils.BuildPelbenorLink(displayText, term)
        Else
            Return ""
        End If
    End Function


    '--------------Misc--------------

    Public Shared Function FormatWikiTerm(ByVal s As String) As String
        ' Identity: targets pass through unchanged in case and spacing.
        Return s
    End Function
    ''' <summary>
    ''' term is ByRef: after a redirect it holds the redirect target, even when the call then
    ''' returns "".
    ''' </summary>
    Public Shared Function GetSpecialExportArticle(ByVal sourceLocale As Utils.Locale, ByRef term As String, ByVal Project As WikimediaProjectsEnum) As String
        Try
            Utils.Log("in GetSpecialExportArticle, term = " + term)
            Dim doc As Xml.XPath.XPathDocument
            ' Counts redirects followed; a third redirect aborts.
            Dim iRedir As Integer = 0
            Dim nav As Xml.XPath.XPathNavigator
            Dim sExportURL As String
            Dim res As System.Net.HttpWebResponse
            Dim responseStream As System.IO.Stream

            Dim strOutput As String = ""
            Dim iter As Xml.XPath.XPathNodeIterator
            Do
                ' "%" is escaped first so the escapes added afterwards are not escaped again; e.g.
                ' " What's up? " becomes "What%27s_up%3F".
                sExportURL = "http://" + sourceLocale.LanguageCode + "." + _getProjectBaseURL(Project) + "/wiki/Special:Export/" + term.Trim().Replace("%", "%25").Replace(" ", "_").Replace("'", "%27").Replace("?", "%3F").Replace("&", "%26").Replace("#", "%23")
                res = PelbenorHTTPUtils.GetHTTPResponseObj(sExportURL)
                responseStream = res.GetResponseStream()
                Dim textReader As New Xml.XmlTextReader(responseStream)
                ' The parser fetches no external resources and skips any DTD in the reply.
                textReader.XmlResolver = Nothing
                textReader.DtdProcessing = Xml.DtdProcessing.Ignore
                Try
                    doc = New Xml.XPath.XPathDocument(textReader)
                Finally
                    textReader.Close()
                    res.Close()
                End Try
                nav = doc.CreateNavigator()

                ' Only an element named "text" in the WikiMediaNS namespace is found; with the
                ' wrong namespace nothing matches.
                iter = nav.SelectDescendants("text", WikiMediaNS, False)
                If iter.MoveNext() Then
                    Utils.Log("Got result from " + sExportURL + ": " + iter.Current.InnerXml)
                    ' InnerXml keeps XML escaping, so "&" and "<" in the wikitext come back as
                    ' entities.
                    If iter.Current.InnerXml.ToUpper().StartsWith("#REDIRECT") Then
                        ' Singleline lets ".*" consume later lines; e.g. "#redirect [[Cat]] extra"
                        ' gives term "Cat".
                        term = System.Text.RegularExpressions.Regex.Replace(iter.Current.InnerXml, "(?i:#REDIRECT)\s*\[\[([^\]]*)\]\].*", "$1", System.Text.RegularExpressions.RegexOptions.Singleline).Trim()
                        iRedir += 1
                        If iRedir > 2 Then
                            Utils.Log("returning after 3rd redirect")
                            Return ""
                        Else
                            Continue Do
                        End If
                    Else
                        strOutput = iter.Current.InnerXml
                        Exit Do
                    End If
                End If
                'get the WikiMedia project namespace - different for different export result types!
                Dim matches As System.Text.RegularExpressions.MatchCollection = System.Text.RegularExpressions.Regex.Matches(nav.InnerXml, "xmlns=""(.*?)""", Text.RegularExpressions.RegexOptions.Compiled)
                If matches.Count > 0 Then
                    WikiMediaNS = matches(0).Groups(1).ToString()
                End If
                Exit Do
            Loop While iRedir <= 2
            Return strOutput
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Shared Function _getProjectBaseURL(ByVal project As WikimediaProjectsEnum)
        ' The host is placed after the language code, e.g. Wiktionary with "en" gives
        ' "en.wiktionary.org".
        Select Case project
            Case WikimediaProjectsEnum.Wikipedia
                Return "wikipedia.org"
            Case WikimediaProjectsEnum.Wiktionary
                Return "wiktionary.org"
            Case WikimediaProjectsEnum.Wikiquote
                Return "wikiquote.org"
            Case WikimediaProjectsEnum.Lurkmore
                Return "lurkmore.ru"
            Case Else
                Return ""
        End Select
    End Function
    
    'end of WikimediaUtils partial class
End Class
