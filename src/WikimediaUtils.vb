' Turns raw MediaWiki wikitext for one term into an HTML fragment by passing a single working
' string through a long, fixed sequence of regular-expression replacements. The sequence resolves
' language templates first and may return early for stub pages. It then strips audio and
' pronunciation markup, hands templates, linguistic terms and links to helper methods, and removes
' images, references and tables. After that it decodes entities, builds lists and applies
' language-specific post-processing, cleanup and cutting. Order matters throughout, because many
' patterns only work on text that earlier steps have already rewritten. Tag patterns match the
' escaped "&lt;…&gt;" forms, so the input is expected to arrive HTML-escaped.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Xml

Imports Pelbenor.Utils
Imports Pelbenor.PelbenorTextUtils

Partial Public Class WikimediaUtils

    ''' <summary>
    ''' One table for the whole class, keyed by string and holding a languageSpecificParser per key;
    ''' as a Shared field it is common to every caller of the class.
    ''' </summary>
    Protected Shared _collLanguageSpecificParsers As Dictionary(Of String, languageSpecificParser)

    ''' <summary>
    ''' full URL to the XLM namespace of HTML pages exported by MediaWiki
    ''' </summary>
    Public Shared WikiMediaNS As String = "http://www.mediawiki.org/xml/export-0.4/"


    ''' <summary>
    ''' Returns the trimmed HTML for term, or an empty string for a stub page when stubs are hidden.
    ''' The term feeds the edit link and the {{PAGENAME}}/{{pn}} replacements. The targetLocale
    ''' supplies the language code and the localized Category, Image and File keywords, and project
    ''' is forwarded to the post-processing, cleanup and cut helpers.
    ''' </summary>
    Public Shared Function ParseWikiMediaDefinition(ByVal text As String, ByVal term As String, ByRef results As Collection, ByVal targetLocale As Locale, ByVal project As WikimediaProjectsEnum) As String

        ' Reused by the lang- and rtl-lang loops; it only holds the locale of the current match.
        Dim lang As Locale = Nothing
        Dim img As String = Nothing

        ' Every step rewrites out; text itself is never changed after this.
        Dim out As String = text
        Dim returnText As String
        Dim lines() As String = text.Split(ChrW(13))
        'check for
        '{{lang-nl|En grammaire générative, ...}}
        '<div style="float:right;font-style:italic;">{{lang-nl|Ook geschreven als SAMPA, "SAM Phonetic Alphabet".}}</div>
        'ambiguity: {{lang-fr|[[écrivain]]-[[architecte]] finlandais}}
        'for other language templates see e.g. {{lang-mk}} (=Macedonian)

        For Each m As Match In Regex.Matches(out, "(?i){{lang-(.*?)\|({{polytonic|)?(.*?)}}")
            ' The language code is group 1; group 2 swallows an optional nested "{{polytonic|"
            ' opener, so group 3 holds the visible text.
            lang = LocaleFromLanguageCode(m.Groups(1).ToString, False)
            ' A template whose code yields a locale with a Country becomes "Language: text"; any
            ' other is dropped entirely. For example, "{{lang-nl|Ook geschreven}}" becomes the nl
            ' locale's Language, then ": Ook geschreven".
            If lang.Country IsNot Nothing Then
                returnText = lang.Language & ": " & m.Groups(3).ToString
            Else
                returnText = ""
            End If
            ' String.Replace swaps every copy of the matched text at once, so later duplicates
            ' find nothing left. The loop keeps enumerating matches over the string captured when
            ' Matches was called.
            out = out.Replace(m.Value, returnText)
        Next

        ' Stub pages are recognized by either the {{stub}} template or the French "ébauche|"
        ' template; Or runs both regexes regardless.
        If Regex.Match(out _
        , "{{stub}}" _
        , RegexOptions.Compiled).Success _
        Or Regex.Match(out _
        , "ébauche\|" _
        , RegexOptions.Compiled).Success _
            Then
            ' When stubs are shown, only {{stub}} is turned into a footnote; the ébauche marker is
            ' left for later steps.
            If Settings.Instance.ShowStubs Then
                Dim sEditLink As String = ""
                sEditLink = "http://" & targetLocale.LanguageCode & ".wiktionary.org/w/index.php?title=" & Uri.EscapeDataString(term) & "&action=edit"
                out = Regex.Replace(out _
                  , "{{stub}}" _
                  , "<p class='footnote'><a href='" & sEditLink & "'>" & GetResourceManager.GetString("lblStub.Text") & "</a></p>" _
                  , RegexOptions.Multiline Or RegexOptions.Compiled)
            Else
                ' Early exit: none of the later processing runs, and callers receive an empty
                ' string.
                Return ""
            End If
        End If

        'clean up comments
        out = Regex.Replace(out _
            , "^\s*&lt;!--.*?--&gt;\s*\n" _
            , "" _
            , RegexOptions.Multiline)

        ' Keeps only the text argument of an rtl-lang template when its language code resolves to
        ' a locale with a Country, otherwise removes it, mirroring the lang- loop above.
        For Each m As Match In Regex.Matches(out, "(?i){{rtl-lang\|(.*?)\|(.*?)}}")
            lang = LocaleFromLanguageCode(m.Groups(1).ToString(), False)
            If (lang.Country IsNot Nothing) Then
                returnText = m.Groups(2).ToString()
            Else
                returnText = ""
            End If
            out = out.Replace(m.Value, returnText)
        Next


        ' Keeps the second argument, so "{{transl|ru|Moskva}}" becomes "Moskva"; same whole-string
        ' Replace as above.
        For Each m As Match In Regex.Matches(out, "{{transl\|(.*?)\|(.*?)}}")
            Dim s As String = m.Groups(2).ToString()
            out = out.Replace(m.Value, s)
        Next


        ' Drops audio templates using the pattern built by BuildRecursiveMatchingRegex from the
        ' braces, an optional trailing comma and the audio keyword.
        out = Regex.Replace(out _
            , BuildRecursiveMatchingRegex("{{", "}},?", "[A|a]udio\|") _
            , "" _
            , RegexOptions.IgnoreCase)
        ' Removes an "|audio=….ogg" parameter from a template that is otherwise kept.
        out = Regex.Replace(out _
            , "\|audio=.*?\.ogg" _
            , "" _
            , RegexOptions.Compiled)
        ' An ogg file name between pipes collapses to one pipe so the surrounding template keeps
        ' its separators: "{{x|a|Foo.ogg|b}}" becomes "{{x|a|b}}".
        out = Regex.Replace(out _
            , "\|\S*.ogg\|" _
            , "|" _
            , RegexOptions.Compiled)
        out = Regex.Replace(out _
            , "{{sound}}:?" _
            , "" _
            , RegexOptions.IgnoreCase Or RegexOptions.Compiled)


        ' Accent/qualifier template to parentheses: "{{a|UK}}" becomes "(UK)".
        out = Regex.Replace(out _
            , "{{a\|(.*?)}}" _
            , "($1)" _
            , RegexOptions.Compiled Or RegexOptions.IgnoreCase Or RegexOptions.Multiline)

        ' IPA (optionally with one more non-space character), enPR, SAMPA and X-SAMPA templates,
        ' plus any square brackets around them, go to _pronTemplateEvaluator with the name and
        ' arguments in group 1.
        Dim pronTemplateEvaluatorDelegate As New MatchEvaluator(AddressOf _pronTemplateEvaluator)
        out = Regex.Replace(out _
            , "\[?{{(((IPA[\S]?)|(enPR)|(SAMPA)|(X-SAMPA))\|[^}]*?)}}\]?" _
            , pronTemplateEvaluatorDelegate _
            , RegexOptions.Compiled Or RegexOptions.IgnoreCase)
        ' Language-suffixed IPA such as "{{IPA-fr|bɔ̃ʒuʁ}}" is not matched by the previous
        ' pattern, because "IPA-" must be followed by "|" there; here only the transcription is
        ' kept.
        out = Regex.Replace(out, "{{IPA[\S]?\-[a-z]{2}\|(.*?)}}", "$1", RegexOptions.Compiled)

        'moved templates from line-based processing to full page processing

        out = _processWikimediaTemplates(out)

        'process templates for grammatical, stylistic and syntactic markup, including translated
        'forms for adjectives, superlative and comparative
        out = _processLinguisticTerms(out)

        ' These substitutions run after the helper template passes, so only page-name placeholders
        ' left by them are replaced with the term.
        out = Regex.Replace(out _
            , "{{PAGENAME}}" _
            , term _
            , RegexOptions.Compiled)
        ' Any template beginning with "pn" up to the first closing braces, such as "{{pn}}", is
        ' replaced by the term.
        out = Regex.Replace(out _
            , "{{pn.*?}}" _
            , term _
            , RegexOptions.Compiled)

        out = Regex.Replace(out _
            , "__NOEDITSECTION__" _
            , "" _
            , RegexOptions.Compiled Or RegexOptions.IgnoreCase)

        'replace unicode tags
        out = Regex.Replace(out _
            , "(?i){{unicode\|(.*?)}}" _
            , "$1" _
            , RegexOptions.Compiled Or RegexOptions.Singleline)


        'common Wikibooks wiki links
        out = Regex.Replace(out _
            , "\[\[wikisaurus:(.*?)\]\]" _
            , "$1" _
            , RegexOptions.Compiled Or RegexOptions.IgnoreCase)

        ' Unwraps non-breaking groups, keeping their content up to the first closing braces.
        out = Regex.Replace(out _
            , "{{nowrap\|(.*?)}}" _
            , "$1" _
            , RegexOptions.Compiled)

        out = Regex.Replace(out _
            , "{{[W|w]ikipedia}}" _
            , "" _
            , RegexOptions.Compiled Or RegexOptions.IgnoreCase)

        out = Regex.Replace(out _
            , "{{[W|w]ikisource1911.*?}}" _
            , "" _
            , RegexOptions.Compiled)

        out = Regex.Replace(out _
            , "\[\[Appendix:" _
            , "" _
            , RegexOptions.Compiled Or RegexOptions.IgnoreCase)

        'remove reference links to other sites
        out = Regex.Replace(out _
            , "{{[W|w]ikipedia\|(.*?)}}" _
            , "" _
            , RegexOptions.Compiled Or RegexOptions.IgnoreCase)

        ' Wikisource links keep only their label: "[[wikisource:Page|Label]]" becomes "Label".
        out = Regex.Replace(out _
            , "\[\[wikisource:.*?\|(.*?)\]\]" _
            , "$1" _
            , RegexOptions.Compiled)


        'remove embedded references to categories for the current language
        out = Regex.Replace(out _
            , "\[\[" & targetLocale.WikiKeywords.Category & ":.*?\]\]" _
            , "" _
            , RegexOptions.Compiled Or RegexOptions.IgnoreCase)
        ' Simple-language interwiki links are removed with their text.
        out = Regex.Replace(out _
            , "\[\[simple:.*?\]\]" _
            , "" _
            , RegexOptions.Compiled Or RegexOptions.IgnoreCase)

        'nix larger fonts
        out = Regex.Replace(out _
            , "&lt;/?big&gt;" _
            , "" _
            , RegexOptions.Compiled)

        'nix redirects to other article variants
        out = Regex.Replace(out _
            , "{{otheruses.*?}}" _
            , "" _
            , RegexOptions.Multiline Or RegexOptions.Compiled)

        'remove infoboxes...
        out = Regex.Replace(out _
                            , BuildRecursiveMatchingRegex("{{", "}}", "Infobox") _
                            , "", RegexOptions.Singleline)

        'be coarse...remove ALL boxes
        out = Regex.Replace(out _
                            , BuildRecursiveMatchingRegex("{{", "}}", "[A-Z,a-z ]+box") _
                            , "", RegexOptions.Singleline)

        'remove any citations
        out = Regex.Replace(out _
            , "{{cite.*?}}" _
            , "" _
            , RegexOptions.Multiline Or RegexOptions.Compiled)

        'remove references to other definitions
        out = Regex.Replace(out _
            , "&lt;ref [N|n]ame.*?/&gt;" _
            , "" _
            , RegexOptions.Compiled)

        'remove divs
        out = Regex.Replace(out _
            , "&lt;\/?(?:(?:div)|(?:br)).*?&gt;" _
            , "" _
            , RegexOptions.Compiled)
        ' Span tags are dropped but their content stays.
        out = Regex.Replace(out _
            , "&lt;\/?span.*?&gt;" _
            , "" _
            , RegexOptions.Compiled Or RegexOptions.IgnoreCase)
        ' Removes superscripts together with their content, only where opening and closing tags
        ' sit on the same line.
        out = Regex.Replace(out _
            , "&lt;sup.*?&lt;/sup&gt;" _
            , "" _
            , RegexOptions.Compiled)


        ' Level-1 headings; "==x==" cannot match here because the first "=" must be followed by a
        ' non-"=" character.
        out = Regex.Replace(out _
            , "^=([^=]*?)=\s*$" _
            , "<h5 l=1><b><span class='header1'>$1</span></b></h5>" _
            , RegexOptions.Multiline)
        ' Level-2 headings get their own class; deeper levels follow with plain bold and no end
        ' anchor.
        out = Regex.Replace(out _
            , "^==([^=]*?)==\s*$" _
            , "<h5 l=2><b><span class='header2'>$1</span></b></h5>" _
            , RegexOptions.Multiline)
        'For now, show ALL section headers to ensure navigation dosn't get lost inside!
        out = Regex.Replace(out _
            , "^={3,5}([^=]*?)==+" _
            , "<h5 l=3><b>$1</b></h5>" _
            , RegexOptions.Multiline)
        'convert ' strings for Bold Italicized text
        out = Regex.Replace(out _
            , "'''(.*?)'''" _
            , "<b>$1</b>" _
            , RegexOptions.Multiline Or RegexOptions.Compiled)
        'convert ' strings for Italicized text
        out = Regex.Replace(out _
            , "''(.*?)''" _
            , "<i>$1</i>" _
            , RegexOptions.Multiline Or RegexOptions.Compiled)

        'remove embedded images
        out = Regex.Replace(out _
                            , BuildRecursiveMatchingRegex("\[\[", "\]\]", _
                                "((" & targetLocale.WikiKeywords.Image _
                                & ")|(Image)):") _
                            , "" _
                            , RegexOptions.IgnoreCase Or RegexOptions.Compiled _
                                        Or RegexOptions.IgnorePatternWhitespace)

        ' Same as the image step, for the localized and English File keywords.
        out = Regex.Replace(out _
                            , BuildRecursiveMatchingRegex("\[\[", "\]\]", _
                                "((" & targetLocale.WikiKeywords.File _
                                & ")|(File)):") _
                            , "" _
                            , RegexOptions.IgnoreCase Or RegexOptions.Compiled _
                                        Or RegexOptions.IgnorePatternWhitespace)

        ' Thumbnail links of any namespace are removed.
        out = Regex.Replace(out _
            , "\[\[.*?\|thumb\|.*?\]\]" _
            , "" _
            , RegexOptions.IgnoreCase Or RegexOptions.Compiled)

        ' Links with a pixel width of three or four digits, e.g. "[[x|y|250px]]", are also treated
        ' as images and removed.
        out = Regex.Replace(out _
            , "\[\[.*?\|.*?\|[0-9]{3,4}px.*?\]\]" _
            , "" _
            , RegexOptions.Compiled)

        'process hyperlinks
        out = _processWikimediaLinks(out, targetLocale)


        '..and the customized images
        out = Regex.Replace(out _
          , BuildRecursiveMatchingRegex("\[\[", "\]\]", targetLocale.WikiKeywords.Image) _
          , "" _
          , RegexOptions.Compiled)


        ' Images and files are removed above, before the links reach _processWikimediaLinks, and
        ' these leftovers are removed after it.
        out = Regex.Replace(out _
            , "{{global}}" _
            , "" _
            , RegexOptions.None)

        out = Regex.Replace(out _
            , "{{wiktionary}}" _
            , "" _
            , RegexOptions.None)

        ' Any bracketed link still starting with a word and colon, i.e. a namespace or interwiki
        ' link, is removed after link processing.
        out = Regex.Replace(out _
            , BuildRecursiveMatchingRegex("\[\[", "\]\]", "\w+:") _
            , "" _
            , RegexOptions.Compiled Or RegexOptions.IgnorePatternWhitespace _
                        Or RegexOptions.IgnoreCase)


        ' Without Singleline, this spans from the first opening to the last closing small tag on
        ' the same line, and optional surrounding parentheses go with it.
        out = Regex.Replace(out _
            , "\(?&lt;small&gt;.*&lt;/small&gt;\)?" _
            , "" _
            , RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        ' Galleries are removed only when they sit on one line, with the same greedy reach as the
        ' small tags.
        out = Regex.Replace(out _
            , "&lt;gallery&gt;.*&lt;/gallery&gt;" _
            , "" _
            , RegexOptions.IgnoreCase Or RegexOptions.Compiled)

        ' Trims the intermediate text, so leading whitespace before a first line marker is gone
        ' for the later line-anchored patterns.
        out = Regex.Replace(out _
             , "\[\[[I|i]mage:.*?\]\]" _
             , "" _
             , RegexOptions.Multiline Or RegexOptions.Compiled _
            ).Trim()

        ' Matches literal div markup within one line, not the escaped form removed earlier.
        out = Regex.Replace(out _
                , "<div(.*?)</div>" _
                , "" _
                , RegexOptions.Multiline Or RegexOptions.Compiled _
            )

        'handle references
        ' A footnote looks like Lorem Ipsum <ref name"abc">$1<ref/>, and then you'd look at the bottom of the article for the corresponding <ref name="abc">blah blah</ref>
        out = Regex.Replace(out _
            , "&lt;ref(.*?)&lt;/ref&gt;" _
            , "" _
            , RegexOptions.IgnoreCase Or RegexOptions.Compiled _
              Or RegexOptions.Singleline _
        )
        ' Self-closing references, e.g. "&lt;ref name=a /&gt;", are removed; paired ones were
        ' removed just before, even across lines.
        out = Regex.Replace(out _
            , "&lt;ref[^/]*?/&gt;" _
            , "" _
            , RegexOptions.IgnoreCase Or RegexOptions.Multiline _
              Or RegexOptions.Compiled _
        )

        'remove colon prefix (;) to bold term
        out = Regex.Replace(out _
            , "^;(.*)$" _
            , "<b>$1</b>" _
            , RegexOptions.IgnoreCase Or RegexOptions.Multiline _
              Or RegexOptions.Compiled _
        )

        'handle styles
        'convert bold headers
        out = Regex.Replace(out _
            , "&lt;([b|i|u])&gt;(.*?)&lt;/([b|i|u])&gt;" _
            , "<$1>$2</$1>" _
            , RegexOptions.IgnoreCase Or RegexOptions.Multiline _
              Or RegexOptions.Compiled _
        )

        'convert characters
        'handle numeric references &#xyz[abc];
        Dim charCodeEvaluatorDelegate As New MatchEvaluator(AddressOf _characterCodeEvaluator)
        ' Numeric references arrive double-escaped, e.g. "&amp;#233;", and are handed to the
        ' evaluator.
        out = Regex.Replace(out _
            , "&amp;#([0-9]+);" _
            , charCodeEvaluatorDelegate _
            , RegexOptions.IgnoreCase Or RegexOptions.Compiled _
        )
        ' Named entities are unescaped one level, e.g. "&amp;eacute;" becomes "&eacute;".
        out = Regex.Replace(out _
            , "&amp;([A-Za-z]+);" _
            , "&$1;" _
            , RegexOptions.IgnoreCase Or RegexOptions.Compiled _
        )

        'handle indented text
        out = Regex.Replace(out _
            , "^:(?!;[0-9]+:|;:\*)(.*)$" _
            , "&nbsp;$1" _
            , RegexOptions.Multiline Or RegexOptions.Compiled _
        )
        'now consider comments again (not removed before lists to keep line breaks...'?


        out = Regex.Replace(out _
        , "&lt;!--[\s\S]*?--&gt;" _
        , "" _
        , RegexOptions.Multiline Or RegexOptions.Compiled _
    )

        ' Wiki tables from "{|" to a line-start "|}" are removed, using the pattern built by
        ' BuildRecursiveMatchingRegex with no keyword.
        out = Regex.Replace(out _
            , BuildRecursiveMatchingRegex("{\|", "^\|}", "") _
            , "", RegexOptions.Multiline)

        ' Whole medal tables are dropped, across lines, from the top template to the bottom one.
        out = Regex.Replace(out _
        , "{{MedalTableTop}}.*?{{MedalBottom}}" _
        , "" _
        , RegexOptions.IgnoreCase Or RegexOptions.Compiled Or RegexOptions.Singleline _
    )

        ' Lines holding only "{{2x}}", "{{2x-}}", "{{2x--}}" and so on are blanked.
        out = Regex.Replace(out _
        , "^\s*{{2x\-*}}\s*$" _
        , "" _
        , RegexOptions.Multiline _
        )


        ' Runs of three or four hyphens are removed wherever they occur, with or without
        ' surrounding braces, e.g. "----" or "{{----}}".
        out = Regex.Replace(out _
        , "({{)?\-\-\-\-?(}})?" _
        , "" _
        , RegexOptions.Compiled _
    )

        'will have to do a second pass now to be sure
        'we will place new lines right after start and end marker
        'NOTE this could become a real performance issue!!!!!!!

        out = Regex.Replace(out + vbCrLf _
        , "(?m)((^#.*?\n)+)" _
        , "<ol>" & vbCrLf & "$1" & vbCrLf & "</ol>" & vbCrLf _
        , RegexOptions.Singleline _
    )


        ' Bullets with no content, such as "*" or "* :", become empty lines.
        out = Regex.Replace(out _
                    , "^\*\s*:?\s*$" _
                    , "" _
                    , RegexOptions.Multiline Or RegexOptions.Compiled _
                )


        'this is not a nice solution, variable lookbehind would be better
        out = Regex.Replace(out _
                    , "^:;([0-9]+):(.*)$" _
                    , "<dl><dt>$1</dt><dd>$2</dd></dl>" _
                    , RegexOptions.IgnoreCase Or RegexOptions.Multiline _
                              Or RegexOptions.Compiled _
                )


        ' Lines starting ":;:*" were also excluded from the indent step, and each becomes a plain
        ' list item.
        out = Regex.Replace(out _
                , "^:;:\*(.*)$" _
                , "<li>$1</li>" _
                , RegexOptions.IgnoreCase Or RegexOptions.Multiline _
                          Or RegexOptions.Compiled _
            )

        'quote labels seem to consist only of :'''label''' pattern!!

        'convert definition lists
        out = Regex.Replace(out _
                , "^#?:(.*)$" _
                , "<dl><dd>$1</dd></dl>" _
                , RegexOptions.IgnoreCase Or RegexOptions.Multiline _
                          Or RegexOptions.Compiled _
            )

        ''.. with multiline content (:*)
        out = Regex.Replace(out _
                    , "^\*:(.*)$" _
                , "&nbsp;$1" _
                        , RegexOptions.IgnoreCase Or RegexOptions.Multiline _
                                  Or RegexOptions.Compiled _
                    )

        'convert numbered lists
        out = Regex.Replace(out _
                    , "^#[\*:]?(.*)$" _
                    , "<li>$1</li>" _
                    , RegexOptions.IgnoreCase Or RegexOptions.Multiline _
                              Or RegexOptions.Compiled _
                )

        'convert unnumbered lists
        'convert lists with multiline content
        out = Regex.Replace(out _
                    , "^:\*?:?(.*)$" _
                    , "<li>$1</li>" _
                    , RegexOptions.IgnoreCase Or RegexOptions.Multiline _
                              Or RegexOptions.Compiled _
                )

        'handle indented/double indented text
        out = Regex.Replace(out _
            , "^\*\*:?(.*)$" _
            , "<dl><dt></dt><dd>$1</dd></dl>" _
            , RegexOptions.IgnoreCase Or RegexOptions.Multiline _
              Or RegexOptions.Compiled _
        )

        ' Remaining single bullets, with an optional colon, become list items.
        out = Regex.Replace(out _
        , "^\*:?(.*)$" _
        , "<li>$1</li>" _
        , RegexOptions.IgnoreCase Or RegexOptions.Multiline _
        Or RegexOptions.Compiled _
    )

        'handle list items
        out = Regex.Replace(out _
            , "\[[0-9]+\]\s*(</li>)?$" _
            , "$1" _
            , RegexOptions.IgnoreCase Or RegexOptions.Multiline _
              Or RegexOptions.Compiled _
        )

        'remove remaining colons
        out = Regex.Replace(out _
            , "^;" _
            , "" _
            , RegexOptions.IgnoreCase Or RegexOptions.Multiline _
              Or RegexOptions.Compiled _
        )

        'handle code tags (further look/feels?)
        out = Regex.Replace(out _
            , "&lt;code&gt;(.*?)&lt;\/code&gt;" _
            , "<span class='code'>$1</span>" _
            , RegexOptions.IgnoreCase Or RegexOptions.Compiled Or RegexOptions.Singleline _
        )
        ' Source blocks may carry attributes on the opening tag, and they may span lines.
        out = Regex.Replace(out _
                    , "&lt;source.*?&gt;(.*?)&lt;\/source&gt;" _
                    , "<span class='code'>$1</span>" _
                    , RegexOptions.IgnoreCase Or RegexOptions.Compiled Or RegexOptions.Singleline _
                )
        ' Teletype text is only converted when opening and closing tags are on the same line.
        out = Regex.Replace(out _
            , "&lt;tt&gt;(.*?)&lt;\/tt&gt;" _
            , "<span class='code'>$1</span>" _
            , RegexOptions.IgnoreCase Or RegexOptions.Multiline _
              Or RegexOptions.Compiled _
        )

        'clean up
        out = Regex.Replace(out _
                    , "&lt;(\/?blockquote)&gt;" _
                    , "<$1>" _
                    , RegexOptions.Compiled _
                )

        ' Each quote template, up to its first closing braces, is rewritten by _citationEvaluator.
        Dim citationEvaluatorDelegate As New MatchEvaluator(AddressOf _citationEvaluator)
        out = Regex.Replace(out _
                    , "{{quote\|.*?}}" _
                    , citationEvaluatorDelegate _
                    , RegexOptions.Multiline Or RegexOptions.Compiled _
                )

        'handle cquote tags...German version appears broken
        out = Regex.Replace(out _
                    , "{{Cquote\|(.*?)}}" _
                    , "$1" _
                    , RegexOptions.IgnoreCase Or RegexOptions.Compiled _
                )

        'handle line breaks
        out = Regex.Replace(out _
            , "&lt;br\s*\/?&gt;" _
            , "<br/>" _
            , RegexOptions.IgnoreCase Or RegexOptions.Compiled _
        )

        'handle simple links (=[http:...]))
        out = Regex.Replace(out _
            , "\[(http:[^\s]*)\s*(.*?)\]" _
            , Function(m As Match) "<a href='" & m.Groups(1).Value.Replace("'", "&#39;").Replace("""", "&quot;").Replace("<", "&lt;").Replace(">", "&gt;") & "'>" & m.Groups(2).Value & "</a>" _
            , RegexOptions.IgnoreCase Or RegexOptions.Multiline _
              Or RegexOptions.Compiled _
        )


        ' LANGUAGE-GENERIC XML/HTML Entities and Tags
        out = Regex.Replace(out _
            , "&laquo;(.*?)&raquo;" _
            , "«$1»" _
            , RegexOptions.IgnoreCase Or RegexOptions.Compiled _
        )
        ' Single guillemets, matching the double ones above.
        out = Regex.Replace(out _
                    , "&lsaquo;(.*?)&rsaquo;" _
                    , "‹$1›" _
                    , RegexOptions.IgnoreCase Or RegexOptions.Compiled _
                )
        ' Dash entities still escaped one level at this point are replaced with the character
        ' itself.
        out = Regex.Replace(out _
                    , "&amp;ndash;" _
                    , "–" _
                    , RegexOptions.IgnoreCase Or RegexOptions.Compiled _
                )
        ' For example "&amp;x41;" becomes "&x41;". The digits keep these out of the
        ' named-entity step above.
        out = Regex.Replace(out _
                    , "&amp;(x[0-9]+;)" _
                    , "&$1" _
                    , RegexOptions.Compiled _
                )
        ' The ndash template yields the same character.
        out = Regex.Replace(out _
                    , "{{ndash}}" _
                    , "–" _
                    , RegexOptions.IgnoreCase Or RegexOptions.Compiled _
                )
        ' Superscripts on one line were already removed at the earlier sup step; with Singleline,
        ' this catches pairs spanning lines.
        out = Regex.Replace(out _
            , "&lt;sup&gt;(.*?)&lt;/sup&gt;" _
            , "<sup>$1</sup>" _
            , RegexOptions.IgnoreCase Or RegexOptions.Compiled _
              Or RegexOptions.Singleline _
        )
        ' Subscripts are unescaped to real tags, across lines.
        out = Regex.Replace(out _
        , "&lt;sub&gt;(.*?)&lt;/sub&gt;" _
        , "<sub>$1</sub>" _
        , RegexOptions.IgnoreCase Or RegexOptions.Compiled _
  Or RegexOptions.Singleline _
)
        ' By this point the enclosed text has already passed through every earlier replacement;
        ' only the wrapper is removed.
        out = Regex.Replace(out _
        , "&lt;nowiki&gt;(.*?)&lt;/nowiki&gt;" _
        , "$1" _
        , RegexOptions.IgnoreCase Or RegexOptions.Compiled _
  Or RegexOptions.Singleline _
)


        ' Math markup is shown as italics, with its content unchanged.
        out = Regex.Replace(out _
        , "&lt;math&gt;(.*?)&lt;/math&gt;" _
        , "<i>$1</i>" _
        , RegexOptions.IgnoreCase Or RegexOptions.Compiled _
                 Or RegexOptions.Singleline _
           )

        ' Keeps the text between "\mathbf" and the next "\,".
        out = Regex.Replace(out _
        , "\\mathbf(.*?)\\," _
        , "$1" _
        , RegexOptions.IgnoreCase Or RegexOptions.Compiled _
           )

        'remove language links
        out = Regex.Replace(out _
                , "{{langi?\|(rtl\|)?([a-z\-]{2,10})\|(.*?)}}" _
                , "$3" _
                , RegexOptions.IgnoreCase Or RegexOptions.Compiled _
            )

        ' Disambiguation templates such as "{{disamb}}" or "{{desamb…}}" are removed.
        out = Regex.Replace(out _
                , "{{d[i|e]samb.*?}}" _
                , "" _
                , RegexOptions.IgnoreCase Or RegexOptions.Compiled _
            )


        ' Language- and project-specific rules run after the generic conversion and before the
        ' section-marker handling below.
        out = _performLanguageSpecificPostprocessing(out, term, targetLocale, project)


        ' Definition for languages group:
        '  {{-cy-}}
        '  {{-cs-}}
        '  {{-en-}}
        '  etc
        'is the start point from which extends the definition of the content for this sub-language

        Dim langEvaluatorBoldWithFlagLazyDelegate As New MatchEvaluator(AddressOf _langEvaluatorBoldWithFlagLazy)
        ' Section markers like "{{-en-}}" or "{{-cy-|x}}" are given to the evaluator with the code
        ' in group 1 and the optional argument in group 2; the rest of that line is discarded.
        out = Regex.Replace(out _
        , "^{{-([a-z\-]{2,10})-\|?(.*?)?}}.*$" _
        , langEvaluatorBoldWithFlagLazyDelegate _
        , RegexOptions.Multiline _
    )


        ' Greedy, so everything from the first "{{WikiW|" to the last closing braces on the line
        ' is removed.
        out = Regex.Replace(out _
        , "{{WikiW\|.*}}:?" _
        , "" _
        , RegexOptions.IgnoreCase Or RegexOptions.Compiled _
    )
        ' Removes the word wherever it appears, in any case and not only inside templates;
        ' "{{wikify}}" becomes "{{}}".
        out = Regex.Replace(out _
        , "wikify" _
        , "" _
        , RegexOptions.IgnoreCase Or RegexOptions.Compiled _
    )
        out = Regex.Replace(out _
        , "{{update}}" _
        , "" _
        , RegexOptions.IgnoreCase Or RegexOptions.Compiled _
    )
        out = Regex.Replace(out _
        , "{{about}}" _
        , "" _
        , RegexOptions.IgnoreCase Or RegexOptions.Compiled _
    )
        ' Like "wikify", this word is removed anywhere in the text.
        out = Regex.Replace(out _
        , "nocat" _
        , "" _
        , RegexOptions.IgnoreCase Or RegexOptions.Compiled _
    )
        ' Source templates become a plain "Source: …" label, across lines if needed.
        out = Regex.Replace(out _
        , "{{source\|(.*?)}}" _
        , "Source: $1" _
        , RegexOptions.IgnoreCase Or RegexOptions.Compiled _
                  Or RegexOptions.Singleline _
            )
        ' "{{suffix|kind|ness}}" becomes "<i>kind + ness</i>".
        out = Regex.Replace(out _
        , "{{suffix\|(.*?)\|(.*?)}}" _
        , "<i>$1 + $2</i>" _
        , RegexOptions.IgnoreCase Or RegexOptions.Compiled _
    )
        ' Stock ticker templates keep the exchange name as written: "{{nyse|IBM}}" becomes
        ' "<b>nyse:IBM</b>".
        out = Regex.Replace(out _
        , "{{((?:nyse)|(?:nasdaq)|(?:hke)|(?:dax)|(?:ftse)|(?:tsx))\|(.*?)}}" _
        , "<b>$1:$2</b>" _
        , RegexOptions.IgnoreCase Or RegexOptions.Compiled _
    )


        ' Final project-dependent cleanup runs before the cut, so the cut sees the finished HTML.
        out = _cleanupDefinition(out, project)

        'try to limit entry to max 2 heading sections to shorten definitions
        out = _cutDefinition(out, term, targetLocale, project)

        ' Leading and trailing whitespace left by removed markup is dropped from the returned
        ' fragment.
        Return out.Trim()


    End Function

End Class
