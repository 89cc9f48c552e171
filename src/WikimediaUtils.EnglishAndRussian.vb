' Converts English and Russian wiki article text into readable text and HTML by chaining
' Regex.Replace calls, each pass working on the previous pass's output, so the order of passes
' decides which templates a later pattern still sees. The linguistic-terms pass swaps fixed
' section templates for labels and inline markers, then hands form-of templates to MatchEvaluator
' delegates. The English parser drops a Wiktionary language heading and expands term templates.
' The Russian parser handles category links, emphasis, shortenings, language headings, translation
' blocks, cleanup templates, examples, dates and citations, the complex cases again through
' evaluators. The Linq import is compiled only when LANG_VER is 9 or higher.
#If LANG_VER >= 9 Then
Imports System.Linq
#End If

Imports System.Text
Imports System.Text.RegularExpressions

Imports Pelbenor.Utils
Imports Pelbenor.XhtmlUtils

Partial Public Class WikimediaUtils

#Region "Article parsing & conversion"

    ''' <summary>
    ''' The parameter has no As clause, so it arrives as Object and is turned into text on the next
    ''' line before any pattern runs.
    ''' </summary>
    Private Shared Function _processLinguisticTerms(ByVal sWKArticle) As String

        ' CStr turns a non-string argument into its string form and throws InvalidCastException
        ' when it cannot.
        Dim wikArticle As String = CStr(sWKArticle)

        '<------------>
        '   Nouns
        '<------------>

        wikArticle = Regex.Replace(wikArticle, "{{-form-}}", "Form", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        ' "{{" is not a valid quantifier in .NET regex, so the braces match literally. These
        ' section templates must match exactly, hyphens included; IgnoreCase only relaxes letter
        ' case, so "{{-ORTH-}}" also becomes "Orthographic Form".
        wikArticle = Regex.Replace(wikArticle, "{{-orth-}}", "Orthographic Form", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        ' Unlike the other section labels, pronunciation becomes an HTML heading rather than plain
        ' text.
        wikArticle = Regex.Replace(wikArticle, "{{-pron-}}", "<h5 l=4><b>Pronunciation</b></h5>", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{-noun-}}", "Noun", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{-hyph-}}", "Hyphenation", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{-syll-}}", "Syllabification", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{-stress-}}", "Stress Pattern", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{-lbl-}}", "Label", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{-gram-}}", "Grammatical Information", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{-gen-}}", "Gender", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{-number-}}", "Number", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{-case-}}", "Case", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{-per-}}", "Person", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{-tns-}}", "Tense", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{-mood-}}", "Mood", RegexOptions.IgnoreCase Or RegexOptions.Compiled)

        '<------------------->
        '   Inflection types
        '<------------------->

        wikArticle = Regex.Replace(wikArticle, "{{-iType-}}", "Inflectional Class", RegexOptions.IgnoreCase Or RegexOptions.Compiled)


        '<------------>
        '   Syns
        '<------------>
        wikArticle = Regex.Replace(wikArticle, "{{-syn-}}", "Synonyms", RegexOptions.IgnoreCase Or RegexOptions.Compiled)


        '<------------>
        '   Verbs
        '<------------>

        wikArticle = Regex.Replace(wikArticle, "{{-verb form-}}", "Verb Form", RegexOptions.IgnoreCase Or RegexOptions.Compiled)


        wikArticle = Regex.Replace(wikArticle, "{{-variant-}}", "Variant", RegexOptions.IgnoreCase Or RegexOptions.Compiled)

        '<------------------>
        '   Translations
        '<------------------>

        wikArticle = Regex.Replace(wikArticle, "{{-trans-}}", "Translation", RegexOptions.IgnoreCase Or RegexOptions.Compiled)


        '<------------------------->
        '   Useful templates
        '<------------------------->
        'pron
        '<------------------------->


        '{{pron|XXX|lang=ru}} or {{pron-lang|XXX}}
        wikArticle = Regex.Replace(wikArticle, "{{pron(?:\-[a-z]{2})?\|([^}^\|]+)(.*?)}}", "[$1]", RegexOptions.IgnoreCase Or RegexOptions.Compiled)


        '<-------------------->
        '   form-of template
        '<-------------------->

        'finding and replacing the expanded form-of gender
        wikArticle = Regex.Replace(wikArticle, "{{f}}", "feminine", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        ' "{{m}}" needs the closing braces right after the m, so it leaves "{{m|f}}" alone for the
        ' next line; there the pipe is escaped, so it matches a literal bar rather than acting as
        ' alternation.
        wikArticle = Regex.Replace(wikArticle, "{{m}}", "masculine", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{m\|f}}", "masculine and feminine", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{n}}", "neuter", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{c}}", "common", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{s}}", "singular", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{p}}", "plural", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        ' From here on each replacement ends with a space so the label reads as a prefix to the
        ' word that follows, e.g. "{{rare}}word" becomes "rare word".
        wikArticle = Regex.Replace(wikArticle, "{{archaic}}", "archaic ", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{colloquial}}", "colloquial ", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{obsolete}}", "obsolete ", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{rare}}", "rare ", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{slang}}", "slang ", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        ' This line and the next send two different templates to the same output text.
        wikArticle = Regex.Replace(wikArticle, "{{vulgar}}", "vulgarities ", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{vulgarslang}}", "vulgarities ", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{euphemism}}", "euphemeism ", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{idiom}}", "idiom ", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{impersonal}}", "impersonal ", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{uncountable}}", "uncountable ", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        wikArticle = Regex.Replace(wikArticle, "{{-vep-}}", "Veps language", RegexOptions.IgnoreCase Or RegexOptions.Compiled)

        'form of lookup and replacment with expanded definition

        '  Diminutive form of {{form of|someuterm}}
        '  Alternative spelling of {{alt sp|name=somename}}
        '------------------------------------------------

        Dim _formOfParserExEvaluator As New System.Text.RegularExpressions.MatchEvaluator(AddressOf _inflectionTemplatesEvaluator)


        ' The evaluator receives each match of the pattern below, with group 1 holding everything
        ' between "form of|" and the first "}}".
        Dim _formOfTemplateEvaluatorD As New MatchEvaluator(AddressOf _formOfTemplateEvaluator)
        ' No IgnoreCase here, so "{{Form of|...}}" is not matched by this pass and is left for the
        ' generic "of" pass below.
        wikArticle = Regex.Replace(wikArticle, "{{form of\|(.*?)}}", _formOfTemplateEvaluatorD, RegexOptions.Compiled)


        ' This delegate serves the catch-all pass that picks up any template whose name ends in "
        ' of".
        Dim _xxxOfTemplateEvaluatorD As New System.Text.RegularExpressions.MatchEvaluator(AddressOf _xxxOfTemplateEvaluator)


        ' This pass runs after the "form of" pass, so templates already expanded there are gone by
        ' now. Group 1 is the template name ending in " of" and group 2 its arguments. RightToLeft
        ' makes the engine scan from the end of the text, so the last template on the text is
        ' matched first. Without Singleline the dot stops at line breaks, so only single-line
        ' templates match.
        wikArticle = Regex.Replace(wikArticle, "{{(.*? of)\|(.*?)}}", _xxxOfTemplateEvaluatorD, RegexOptions.RightToLeft Or RegexOptions.Compiled)


        ' The result has had every pass above applied, in order.
        Return wikArticle
    End Function

    ''' <summary>
    ''' Only text and project are read here; term and targetLocale are accepted but not used in the
    ''' body.
    ''' </summary>
    Private Shared Function englishParser(ByVal text As String, ByVal term As String, ByVal targetLocale As Utils.Locale, ByVal project As WikimediaProjectsEnum) As String
        Dim englishText As String = text

        '<------------------------>
        '   Wikionary to Pelbenor
        '<------------------------>

        If project = WikimediaProjectsEnum.Wiktionary Then
            ' No options are passed, so only the exact case "<b>English</b>" is removed, and only
            ' for Wiktionary articles.
            englishText = Regex.Replace(englishText, "<b>English</b>", "")
        End If

        '<---->
        'term
        '<---->

        Dim _termTemplateEvaluatorD As System.Text.RegularExpressions.MatchEvaluator = New System.Text.RegularExpressions.MatchEvaluator(AddressOf _termTemplateEvaluator)
        ' Group 1 runs lazily to the first "}}", so a template nested inside a term argument ends
        ' the match early at its own closing braces.
        englishText = Regex.Replace(englishText, "{{term\|(.*?)}}", _termTemplateEvaluatorD)
        Return englishText
    End Function

    ''' <summary>
    ''' Passes run in a fixed order: later patterns depend on earlier ones having already removed or
    ''' rewritten overlapping templates, such as the two citation passes at the end.
    ''' </summary>
    Private Shared Function russianParser(ByVal text As String, ByVal term As String, ByVal targetLocale As Utils.Locale, ByVal project As WikimediaProjectsEnum) As String

        Dim russianText As String = text

        ' The pattern needs a literal "/" right after "]]". Example: "[[Категория:a/b]]/" becomes
        ' "a/b", losing the brackets, the prefix and the trailing slash. IgnoreCase lets the
        ' capitalised prefix match the lowercase pattern.
        russianText = Regex.Replace(russianText, "\[\[категория:(.*?)/(.*?)\]\]/", "$1/$2", RegexOptions.IgnoreCase Or RegexOptions.Compiled)

        '<-------------------------->
        '   Custom templates
        '<-------------------------->

        '<---->
        'выдел
        '<---->

        russianText = Regex.Replace(russianText, "{{выдел\|(.*?)}}", "<em>$1</em>", RegexOptions.Compiled)

        '<------------------------>
        '   Common shortenings
        '<------------------------>

        'IMPORTANT!!! Usually the ordering is not important in Regx, but for shortenings is very important.
        ' sh:п. должно быть после sh:пр., чтобы не затирать сокращение прилагательного

        russianText = _replaceRussianShortenings(russianText)

        'remove everything before first {{этимология. This content is always translated from foreign language wikpedia and is spam for our project
        russianText = Regex.Replace(russianText, "^.*?{{этимология(:.*?)?\|(.*?)}}", "", RegexOptions.Multiline)


        '{{-}}
        russianText = Regex.Replace(russianText, "{{-}}", " - ", RegexOptions.IgnoreCase Or RegexOptions.Compiled)


        '{{заголовок|en} needed by other parsers
        Dim _langEvaluatorBoldWithFlagD As System.Text.RegularExpressions.MatchEvaluator = New _
        System.Text.RegularExpressions.MatchEvaluator(AddressOf _langEvaluatorBoldWithFlag)
        ' Group 1 takes 2 to 10 lowercase Latin letters or hyphens as the language code and the
        ' evaluator receives it; anything after the code up to "}}" is dropped. Without IgnoreCase
        ' an uppercase code does not match.
        russianText = Regex.Replace(russianText, "{{заголовок\|([a-z\-]{2,10}).*?}}", _langEvaluatorBoldWithFlagD, RegexOptions.Compiled)


        '<----------------------------->
        'outdated {{перев-блок|en=...}}
        '<----------------------------->

        '{{перев-блок|lang='|en}}
        Dim _translationTableTemplateEvaluatorD As System.Text.RegularExpressions.MatchEvaluator = New System.Text.RegularExpressions.MatchEvaluator(AddressOf _translationTableTemplateEvaluator)
        ' The helper builds a pattern from the "{{" and "}}" delimiters and the inner expression,
        ' where the lookahead stops group 1 at the next pipe so it holds only the first argument.
        ' Singleline lets the dot cross line breaks, since translation blocks span several lines.
        russianText = Regex.Replace(russianText, PelbenorTextUtils.BuildRecursiveMatchingRegex("{{", "}}", "перев-блок\|(.*?)(?=\|)"), _translationTableTemplateEvaluatorD, RegexOptions.Singleline)


        '<--------------------------------->
        '   Remove Wiki Category Links
        '<--------------------------------->

        russianText = Regex.Replace(russianText, "{{(?:(?:викисловарь)|(?:интервики)|(?:нет интервики)|(?:сирота)|(?:викифицировать)|(?:стиль)" & _
        "|(?:нет источников)|(?:примечания)|(?:портал)|(?:значения)|(?:уточнить))}}", "", RegexOptions.IgnoreCase Or RegexOptions.Compiled)


        '<------------------------>
        '   Definitions samples
        '<------------------------>

        russianText = Regex.Replace(russianText, "{{пример\|([^}|]+)(\|)?([^}]*?)}}", "<i>• $1 </i><cite>$3</cite>", RegexOptions.Compiled)

        ' The marker is removed with no replacement text.
        russianText = Regex.Replace(russianText, "{{чистить}}", "", RegexOptions.IgnoreCase Or RegexOptions.Compiled)


        '<------------------------>
        '   Domain specific terms
        '<------------------------>

        '{{помета|XXX}}
        russianText = Regex.Replace(russianText, "{{помета\|(.*?)}}", "<i>$1</i>", RegexOptions.IgnoreCase)


        '{{СС|date format}}
        Dim _oldStyleDateTemplateD As System.Text.RegularExpressions.MatchEvaluator = New System.Text.RegularExpressions.MatchEvaluator(AddressOf _oldStyleDateTemplateEvaluator)
        ' Group 1 holds the text between "СС|" and the first "}}", which the evaluator rewrites;
        ' the match is case-sensitive.
        russianText = Regex.Replace(russianText, "{{СС\|(.*?)}}", _oldStyleDateTemplateD, RegexOptions.Compiled)


        '<----------------------------------------------->
        '   {{SC}} and {{цитата}} sense expanded template
        '<----------------------------------------------->

        ' {{SC|auth=A|sec=Б|text=В|note=Г}}

        ' to

        'A, <i>B</i>, pp. D-E.

        ' or

        'A, <i>B</i>, p. D.

        Dim _citationEvaluatorD As MatchEvaluator = New MatchEvaluator(AddressOf _citationEvaluator)
        ' This runs before the simple цитата replacement below, so that replacement only receives
        ' цитата templates the evaluator did not already turn into italics. Multiline
        ' changes only how ^ and $ behave, not whether the dot crosses line breaks.
        russianText = Regex.Replace(russianText, PelbenorTextUtils.BuildRecursiveMatchingRegex("{{", "}}", "цитата\|"), _citationEvaluatorD, RegexOptions.Multiline Or RegexOptions.Compiled)

        '{{цитата|date, author name, remark, link}}
        russianText = Regex.Replace(russianText, "{{цитата\|(.*?)}}", "<i>«$1»</i>", RegexOptions.Compiled)

        ' The text returned here has been through the shortenings helper, the heading,
        ' translation, citation and date evaluators, and the removal passes above.
        Return russianText
    End Function

#End Region

End Class
